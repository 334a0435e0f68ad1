Imports SolbeLio.CommTeaching.Docking

Namespace CommLearning.ExamWriter
    Partial Friend NotInheritable Class ResultsForm
        Inherits DockChild

        'Form overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                Me.Connection = Nothing
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        Friend WithEvents Label5 As Label
        Friend WithEvents Button4 As Button
        Friend WithEvents CommFrame5 As GUIExtensions.CommFrame
        Friend WithEvents Results As TreeView
        Friend WithEvents HelpControl1 As GUIExtensions.HelpControl
        Friend WithEvents ImageList1 As ImageList
        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ResultsForm))
            Me.Label5 = New System.Windows.Forms.Label()
            Me.Button4 = New System.Windows.Forms.Button()
            Me.CommFrame5 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame()
            Me.Results = New System.Windows.Forms.TreeView()
            Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
            Me.HelpControl1 = New SolbeLio.CommTeaching.GUIExtensions.HelpControl()
            Me.MainForm.SuspendLayout()
            Me.CommFrame5.SuspendLayout()
            Me.SuspendLayout()
            '
            'MainForm
            '
            Me.MainForm.Controls.Add(Me.HelpControl1)
            Me.MainForm.Controls.Add(Me.Label5)
            Me.MainForm.Controls.Add(Me.Button4)
            Me.MainForm.Controls.Add(Me.CommFrame5)
            Me.MainForm.Name = "MainForm"
            '
            'Label5
            '
            Me.Label5.Location = New System.Drawing.Point(0, 0)
            Me.Label5.Name = "Label5"
            Me.Label5.Size = New System.Drawing.Size(88, 16)
            Me.Label5.TabIndex = 27
            Me.Label5.Text = "Ergebnisse:"
            Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'Button4
            '
            Me.Button4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.Button4.Location = New System.Drawing.Point(336, 328)
            Me.Button4.Name = "Button4"
            Me.Button4.Size = New System.Drawing.Size(112, 24)
            Me.Button4.TabIndex = 26
            Me.Button4.Text = "Ergebnis ansehen"
            '
            'CommFrame5
            '
            Me.CommFrame5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
            Me.CommFrame5.Controls.Add(Me.Results)
            Me.CommFrame5.DockPadding.All = 1
            Me.CommFrame5.Location = New System.Drawing.Point(0, 16)
            Me.CommFrame5.Name = "CommFrame5"
            Me.CommFrame5.Size = New System.Drawing.Size(448, 304)
            Me.CommFrame5.TabIndex = 25
            '
            'Results
            '
            Me.Results.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me.Results.Dock = System.Windows.Forms.DockStyle.Fill
            Me.Results.ImageList = Me.ImageList1
            Me.Results.Location = New System.Drawing.Point(1, 1)
            Me.Results.Name = "Results"
            Me.Results.Size = New System.Drawing.Size(446, 302)
            Me.Results.TabIndex = 0
            '
            'ImageList1
            '
            Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
            Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
            Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
            Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
            '
            'HelpControl1
            '
            Me.HelpControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.HelpControl1.Location = New System.Drawing.Point(0, 328)
            Me.HelpControl1.Name = "HelpControl1"
            Me.HelpControl1.Size = New System.Drawing.Size(24, 24)
            Me.HelpControl1.TabIndex = 28
            Me.HelpControl1.Text = "HelpControl1"
            '
            'ResultsForm
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(466, 368)
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.Name = "ResultsForm"
            Me.Text = "Resultate"
            Me.MainForm.ResumeLayout(False)
            Me.CommFrame5.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub
    End Class
End Namespace
