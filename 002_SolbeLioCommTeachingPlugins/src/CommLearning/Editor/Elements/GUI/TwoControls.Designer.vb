Namespace CommLearning.Editor.Elements.GUI
Partial Class TwoControls
    Inherits ScrollableControl

#Region "Interne Controls"
    Friend Control1 As Control
    Friend Control2 As Control
    Friend CompDisp As AutoSizeTextBox
#End Region

    '==================================================================================================
    ''' <summary>
    ''' Intitialisiert die Controls
    ''' </summary>
    '==================================================================================================
    Private Sub InitializeComponent()
        Me.CompDisp = New AutoSizeTextBox
        Me.SuspendLayout()
        '
        'FracDisp1
        '
        Me.Control1.BackColor = System.Drawing.Color.White
        Me.Control1.Location = New System.Drawing.Point(8, 8)
        Me.Control1.Name = "FracDisp1"
        Me.Control1.Size = New System.Drawing.Size(208, 248)
        Me.Control1.TabIndex = 0
        '
        'FracDisp2
        '
        Me.Control2.BackColor = System.Drawing.Color.White
        Me.Control2.Location = New System.Drawing.Point(312, 8)
        Me.Control2.Name = "FracDisp2"
        Me.Control2.Size = New System.Drawing.Size(208, 248)
        Me.Control2.TabIndex = 1
        '
        'CompDisp
        '
        Me.CompDisp.BackColor = System.Drawing.Color.White
        Me.CompDisp.Location = New System.Drawing.Point(224, 88)
        Me.CompDisp.Name = "CompDisp"
        Me.CompDisp.Size = New System.Drawing.Size(80, 80)
        Me.CompDisp.TabIndex = 2
        Me.CompDisp.Text = "="
        '
        'FracCompare
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.CompDisp, Me.Control2, Me.Control1})
        Me.DockPadding.All = 8
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "FracCompare"
        Me.Size = New System.Drawing.Size(528, 264)
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
