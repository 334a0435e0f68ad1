Namespace Help
Partial Class HelpTopic
    Inherits SolbeLio.CommTeaching.Docking.DockChild

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(HelpTopic))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.HTMLPage = New SolbeLio.CommTeaching.GUIExtensions.Browser.HTMLControl()
        Me.ToolBar1 = New System.Windows.Forms.ToolBar()
        Me.BackBut = New System.Windows.Forms.ToolBarButton()
        Me.NextBut = New System.Windows.Forms.ToolBarButton()
        Me.RefreshBut = New System.Windows.Forms.ToolBarButton()
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.MainForm.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.HTMLPage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainForm
        '
        Me.MainForm.Controls.Add(Me.Panel1)
        Me.MainForm.Controls.Add(Me.ToolBar1)
        Me.MainForm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainForm.Name = "MainForm"
        Me.MainForm.Size = New System.Drawing.Size(403, 470)
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.HTMLPage)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.DockPadding.All = -2
        Me.Panel1.Location = New System.Drawing.Point(0, 26)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(403, 444)
        Me.Panel1.TabIndex = 1
        '
        'HTMLPage
        '
        Me.HTMLPage.ContainingControl = Me
        Me.HTMLPage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HTMLPage.Enabled = True
        Me.HTMLPage.Location = New System.Drawing.Point(-2, -2)
        Me.HTMLPage.OcxState = CType(resources.GetObject("HTMLPage.OcxState"), System.Windows.Forms.AxHost.State)
        Me.HTMLPage.Size = New System.Drawing.Size(407, 448)
        Me.HTMLPage.TabIndex = 0
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.BackBut, Me.NextBut, Me.RefreshBut})
        Me.ToolBar1.ButtonSize = New System.Drawing.Size(23, 22)
        Me.ToolBar1.Divider = False
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.ImageList2
        Me.ToolBar1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(403, 26)
        Me.ToolBar1.TabIndex = 0
        '
        'BackBut
        '
        Me.BackBut.ImageIndex = 2
        '
        'NextBut
        '
        Me.NextBut.ImageIndex = 1
        '
        'RefreshBut
        '
        Me.RefreshBut.ImageIndex = 0
        '
        'ImageList2
        '
        Me.ImageList2.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList2.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        '
        'HelpTopic
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(403, 470)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.MinimumSize = New System.Drawing.Size(100, 100)
        Me.Name = "HelpTopic"
        Me.Text = "Hilfethema"
        Me.MainForm.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.HTMLPage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents BackBut As System.Windows.Forms.ToolBarButton
    Friend WithEvents NextBut As System.Windows.Forms.ToolBarButton
    Friend WithEvents RefreshBut As System.Windows.Forms.ToolBarButton
    Friend WithEvents HTMLPage As SolbeLio.CommTeaching.GUIExtensions.Browser.HTMLControl
#End Region

End Class
End Namespace
