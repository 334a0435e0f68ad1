Partial Class HelpTopic
    Inherits SolbeLio.CommTeaching.Docking.DockChild

#Region " Windows Form Designer generated code "

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Das Windows Form Designer erfordert diese Benötigte Methode
    Private components As System.ComponentModel.IContainer
    Friend WithEvents HTMLPage As SolbeLio.CommTeaching.GUIExtensions.Browser.HTMLControl
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents CommFrame1 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents BackBut As System.Windows.Forms.ToolBarButton
    Friend WithEvents NextBut As System.Windows.Forms.ToolBarButton
    Friend WithEvents RefreshBut As System.Windows.Forms.ToolBarButton
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(HelpTopic))
        Me.HTMLPage = New SolbeLio.CommTeaching.GUIExtensions.Browser.HTMLControl()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.CommFrame1 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame()
        Me.ToolBar1 = New System.Windows.Forms.ToolBar()
        Me.BackBut = New System.Windows.Forms.ToolBarButton()
        Me.NextBut = New System.Windows.Forms.ToolBarButton()
        Me.RefreshBut = New System.Windows.Forms.ToolBarButton()
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.MainForm.SuspendLayout()
        CType(Me.HTMLPage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.CommFrame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainForm
        '
        Me.MainForm.Controls.Add(Me.CommFrame1)
        Me.MainForm.Controls.Add(Me.ToolBar1)
        Me.MainForm.Name = "MainForm"
        Me.MainForm.Size = New System.Drawing.Size(472, 448)
        '
        'HTMLPage
        '
        Me.HTMLPage.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom _
                    Or System.Windows.Forms.AnchorStyles.Left _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HTMLPage.ContainingControl = Me
        Me.HTMLPage.Enabled = True
        Me.HTMLPage.Location = New System.Drawing.Point(-2, -2)
        Me.HTMLPage.OcxState = CType(resources.GetObject("HTMLPage.OcxState"), System.Windows.Forms.AxHost.State)
        Me.HTMLPage.RightToLeft = False
        Me.HTMLPage.Size = New System.Drawing.Size(473, 422)
        Me.HTMLPage.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom _
                    Or System.Windows.Forms.AnchorStyles.Left _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.HTMLPage)
        Me.Panel1.Location = New System.Drawing.Point(1, 1)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(470, 419)
        Me.Panel1.TabIndex = 0
        '
        'CommFrame1
        '
        Me.CommFrame1.Controls.Add(Me.Panel1)
        Me.CommFrame1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CommFrame1.DockPadding.All = 1
        Me.CommFrame1.Location = New System.Drawing.Point(0, 26)
        Me.CommFrame1.Name = "CommFrame1"
        Me.CommFrame1.Size = New System.Drawing.Size(472, 422)
        Me.CommFrame1.TabIndex = 1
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
        Me.ToolBar1.Size = New System.Drawing.Size(472, 26)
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
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(472, 448)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = True
        Me.MinimumSize = New System.Drawing.Size(100, 100)
        Me.Name = "HelpTopic"
        Me.Text = "Browser"
        Me.TopMost = True
        Me.MainForm.ResumeLayout(False)
        CType(Me.HTMLPage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.CommFrame1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
