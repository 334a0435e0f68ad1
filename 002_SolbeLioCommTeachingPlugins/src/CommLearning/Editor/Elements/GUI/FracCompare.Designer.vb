Namespace CommLearning.Editor.Elements.GUI

    Partial Public Class FracCompare
        Inherits ScrollableControl

        Friend WithEvents FracDisp1 As PartDisplay
        Friend WithEvents FracDisp2 As PartDisplay
        Friend WithEvents CompDisp As AutoSizeTextBox

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.FracDisp1 = New PartDisplay(_ShowSteps)
            Me.FracDisp2 = New PartDisplay(_ShowSteps)
            Me.CompDisp = New AutoSizeTextBox
            Me.SuspendLayout()
            '
            'FracDisp1
            '
            Me.FracDisp1.BackColor = System.Drawing.Color.White
            Me.FracDisp1.DisplayType = PartDisplay.DisplayTypeConstants.Beam
            Me.FracDisp1.Location = New System.Drawing.Point(8, 8)
            Me.FracDisp1.Name = "FracDisp1"
            Me.FracDisp1.Size = New System.Drawing.Size(208, 248)
            Me.FracDisp1.TabIndex = 0
            Me.FracDisp1.Text = "Label1"
            '
            'FracDisp2
            '
            Me.FracDisp2.BackColor = System.Drawing.Color.White
            Me.FracDisp2.DisplayType = PartDisplay.DisplayTypeConstants.Beam
            Me.FracDisp2.Location = New System.Drawing.Point(312, 8)
            Me.FracDisp2.Name = "FracDisp2"
            Me.FracDisp2.Size = New System.Drawing.Size(208, 248)
            Me.FracDisp2.TabIndex = 1
            Me.FracDisp2.Text = "Label2"
            '
            'CompDisp
            '
            Me.CompDisp.BackColor = System.Drawing.Color.White
            Me.CompDisp.Location = New System.Drawing.Point(224, 88)
            Me.CompDisp.Name = "CompDisp"
            Me.CompDisp.Size = New System.Drawing.Size(80, 80)
            Me.CompDisp.TabIndex = 2
            Me.CompDisp.Text = "?"
            '
            'FracCompare
            '
            Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.CompDisp, Me.FracDisp2, Me.FracDisp1})
            Me.DockPadding.All = 8
            Me.Name = "FracCompare"
            Me.Size = New System.Drawing.Size(528, 264)
            Me.ResumeLayout(False)
        End Sub

    End Class

End Namespace
