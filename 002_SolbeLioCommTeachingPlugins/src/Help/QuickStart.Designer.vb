Namespace Help
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QuickStart
    Inherits SolbeLio.CommTeaching.Docking.DockChild

    'Control overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents PlayPic As System.Windows.Forms.PictureBox
    Friend WithEvents BackPic As System.Windows.Forms.PictureBox
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents QuickHelpPanel As SolbeLio.CommTeaching.Plugins.CommandList.CollapsiblePanel
    Friend WithEvents SearchPanel As SolbeLio.CommTeaching.Plugins.CommandList.CollapsiblePanel
    Friend WithEvents IndexPanel As SolbeLio.CommTeaching.Plugins.CommandList.CollapsiblePanel
    Friend WithEvents QuickStartContainer As System.Windows.Forms.Panel
    Friend WithEvents lnkBack As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkOnline As System.Windows.Forms.LinkLabel
    Friend WithEvents cmdSearch As System.Windows.Forms.Button
    Friend WithEvents tvContents As System.Windows.Forms.TreeView
    Friend WithEvents lvResults As System.Windows.Forms.ListView
    Friend WithEvents ResultsFrame As SolbeLio.CommTeaching.GUIExtensions.CommFrame
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(QuickStart))
        Me.PlayPic = New System.Windows.Forms.PictureBox
        Me.BackPic = New System.Windows.Forms.PictureBox
        Me.QuickHelpPanel = New SolbeLio.CommTeaching.Plugins.CommandList.CollapsiblePanel
        Me.lnkBack = New System.Windows.Forms.LinkLabel
        Me.QuickStartContainer = New System.Windows.Forms.Panel
        Me.lnkOnline = New System.Windows.Forms.LinkLabel
        Me.SearchPanel = New SolbeLio.CommTeaching.Plugins.CommandList.CollapsiblePanel
        Me.ResultsFrame = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
        Me.lvResults = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdSearch = New System.Windows.Forms.Button
        Me.txtSearch = New System.Windows.Forms.TextBox
        Me.IndexPanel = New SolbeLio.CommTeaching.Plugins.CommandList.CollapsiblePanel
        Me.tvContents = New System.Windows.Forms.TreeView
        Me.MainForm.SuspendLayout()
        Me.QuickHelpPanel.SuspendLayout()
        Me.SearchPanel.SuspendLayout()
        Me.ResultsFrame.SuspendLayout()
        Me.IndexPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainForm
        '
        Me.MainForm.Controls.Add(Me.IndexPanel)
        Me.MainForm.Controls.Add(Me.SearchPanel)
        Me.MainForm.Controls.Add(Me.QuickHelpPanel)
        Me.MainForm.Name = "MainForm"
        Me.MainForm.Size = New System.Drawing.Size(240, 445)
        '
        'PlayPic
        '
        Me.PlayPic.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PlayPic.Image = CType(resources.GetObject("PlayPic.Image"), System.Drawing.Image)
        Me.PlayPic.Location = New System.Drawing.Point(8, 150)
        Me.PlayPic.Name = "PlayPic"
        Me.PlayPic.Size = New System.Drawing.Size(16, 16)
        Me.PlayPic.TabIndex = 0
        Me.PlayPic.TabStop = False
        '
        'BackPic
        '
        Me.BackPic.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BackPic.Image = CType(resources.GetObject("BackPic.Image"), System.Drawing.Image)
        Me.BackPic.Location = New System.Drawing.Point(8, 172)
        Me.BackPic.Name = "BackPic"
        Me.BackPic.Size = New System.Drawing.Size(16, 16)
        Me.BackPic.TabIndex = 0
        Me.BackPic.TabStop = False
        '
        'QuickHelpPanel
        '
        Me.QuickHelpPanel.Controls.Add(Me.lnkBack)
        Me.QuickHelpPanel.Controls.Add(Me.QuickStartContainer)
        Me.QuickHelpPanel.Controls.Add(Me.PlayPic)
        Me.QuickHelpPanel.Controls.Add(Me.BackPic)
        Me.QuickHelpPanel.Controls.Add(Me.lnkOnline)
        Me.QuickHelpPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.QuickHelpPanel.EndColour = System.Drawing.SystemColors.Control
        Me.QuickHelpPanel.Image = CType(resources.GetObject("QuickHelpPanel.Image"), System.Drawing.Image)
        Me.QuickHelpPanel.Location = New System.Drawing.Point(0, 0)
        Me.QuickHelpPanel.Name = "QuickHelpPanel"
        Me.QuickHelpPanel.PanelState = SolbeLio.CommTeaching.Plugins.CommandList.PanelState.Minimised
        Me.QuickHelpPanel.Size = New System.Drawing.Size(240, 196)
        Me.QuickHelpPanel.StartColour = System.Drawing.SystemColors.Control
        Me.QuickHelpPanel.StoredPanelHeight = 100
        Me.QuickHelpPanel.TabIndex = 0
        Me.QuickHelpPanel.TitleFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QuickHelpPanel.TitleFontColour = System.Drawing.SystemColors.ControlText
        Me.QuickHelpPanel.TitleText = "Anwendungsgebiet"
        '
        'lnkBack
        '
        Me.lnkBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lnkBack.Location = New System.Drawing.Point(32, 172)
        Me.lnkBack.Name = "lnkBack"
        Me.lnkBack.Size = New System.Drawing.Size(64, 16)
        Me.lnkBack.TabIndex = 2
        Me.lnkBack.TabStop = True
        Me.lnkBack.Text = "Zurück"
        Me.lnkBack.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'QuickStartContainer
        '
        Me.QuickStartContainer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.QuickStartContainer.Location = New System.Drawing.Point(8, 44)
        Me.QuickStartContainer.Name = "QuickStartContainer"
        Me.QuickStartContainer.Size = New System.Drawing.Size(224, 100)
        Me.QuickStartContainer.TabIndex = 0
        '
        'lnkOnline
        '
        Me.lnkOnline.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lnkOnline.Location = New System.Drawing.Point(32, 150)
        Me.lnkOnline.Name = "lnkOnline"
        Me.lnkOnline.Size = New System.Drawing.Size(80, 16)
        Me.lnkOnline.TabIndex = 1
        Me.lnkOnline.TabStop = True
        Me.lnkOnline.Text = "Online- Hilfe"
        Me.lnkOnline.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SearchPanel
        '
        Me.SearchPanel.Controls.Add(Me.ResultsFrame)
        Me.SearchPanel.Controls.Add(Me.cmdSearch)
        Me.SearchPanel.Controls.Add(Me.txtSearch)
        Me.SearchPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SearchPanel.EndColour = System.Drawing.SystemColors.Control
        Me.SearchPanel.Image = CType(resources.GetObject("SearchPanel.Image"), System.Drawing.Image)
        Me.SearchPanel.Location = New System.Drawing.Point(0, 333)
        Me.SearchPanel.Name = "SearchPanel"
        Me.SearchPanel.PanelState = SolbeLio.CommTeaching.Plugins.CommandList.PanelState.Minimised
        Me.SearchPanel.Size = New System.Drawing.Size(240, 112)
        Me.SearchPanel.StartColour = System.Drawing.SystemColors.Control
        Me.SearchPanel.StoredPanelHeight = 100
        Me.SearchPanel.TabIndex = 2
        Me.SearchPanel.TitleFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SearchPanel.TitleFontColour = System.Drawing.SystemColors.ControlText
        Me.SearchPanel.TitlePadding = 8
        Me.SearchPanel.TitleText = "Suchen"
        '
        'ResultsFrame
        '
        Me.ResultsFrame.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ResultsFrame.Controls.Add(Me.lvResults)
        Me.ResultsFrame.DockPadding.All = 1
        Me.ResultsFrame.Location = New System.Drawing.Point(8, 112)
        Me.ResultsFrame.Name = "ResultsFrame"
        Me.ResultsFrame.Size = New System.Drawing.Size(224, 100)
        Me.ResultsFrame.TabIndex = 2
        '
        'lvResults
        '
        Me.lvResults.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvResults.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lvResults.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvResults.Location = New System.Drawing.Point(1, 1)
        Me.lvResults.Name = "lvResults"
        Me.lvResults.Size = New System.Drawing.Size(222, 98)
        Me.lvResults.SmallImageList = Me.ImageList1
        Me.lvResults.TabIndex = 0
        Me.lvResults.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Titel"
        Me.ColumnHeader1.Width = 165
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Treffer"
        Me.ColumnHeader2.Width = 56
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'cmdSearch
        '
        Me.cmdSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSearch.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdSearch.Location = New System.Drawing.Point(152, 80)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.Size = New System.Drawing.Size(80, 24)
        Me.cmdSearch.TabIndex = 1
        Me.cmdSearch.Text = "Suchen..."
        '
        'txtSearch
        '
        Me.txtSearch.AcceptsReturn = True
        Me.txtSearch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearch.Location = New System.Drawing.Point(8, 52)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(224, 20)
        Me.txtSearch.TabIndex = 0
        Me.txtSearch.Text = ""
        '
        'IndexPanel
        '
        Me.IndexPanel.Controls.Add(Me.tvContents)
        Me.IndexPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.IndexPanel.EndColour = System.Drawing.SystemColors.Control
        Me.IndexPanel.Image = CType(resources.GetObject("IndexPanel.Image"), System.Drawing.Image)
        Me.IndexPanel.Location = New System.Drawing.Point(0, 196)
        Me.IndexPanel.Name = "IndexPanel"
        Me.IndexPanel.PanelState = SolbeLio.CommTeaching.Plugins.CommandList.PanelState.Minimised
        Me.IndexPanel.Size = New System.Drawing.Size(240, 137)
        Me.IndexPanel.StartColour = System.Drawing.SystemColors.Control
        Me.IndexPanel.StoredPanelHeight = 100
        Me.IndexPanel.TabIndex = 1
        Me.IndexPanel.TitleFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IndexPanel.TitleFontColour = System.Drawing.SystemColors.ControlText
        Me.IndexPanel.TitlePadding = 8
        Me.IndexPanel.TitleText = "Index"
        '
        'tvContents
        '
        Me.tvContents.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvContents.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tvContents.HideSelection = False
        Me.tvContents.ImageList = Me.ImageList1
        Me.tvContents.Location = New System.Drawing.Point(8, 52)
        Me.tvContents.Name = "tvContents"
        Me.tvContents.Size = New System.Drawing.Size(224, 76)
        Me.tvContents.TabIndex = 0
        '
        'QuickStart
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(240, 445)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "QuickStart"
        Me.Text = "Hilfe"
        Me.MainForm.ResumeLayout(False)
        Me.QuickHelpPanel.ResumeLayout(False)
        Me.SearchPanel.ResumeLayout(False)
        Me.ResultsFrame.ResumeLayout(False)
        Me.IndexPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
