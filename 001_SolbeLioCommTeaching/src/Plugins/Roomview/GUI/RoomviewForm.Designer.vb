Namespace Plugins.Roomview.GUI
Partial Friend Class RoomviewForm
    Inherits SolbeLio.CommTeaching.Docking.DockChild

    'Die Form überschreibt den Löschvorgang der Basisklasse, um Komponenten zu bereinigen.
    ''' <summary>
    ''' Entfernt den Verweis zum RoomviewPlugin
    ''' </summary>
    ''' <param name="disposing"></param>
    ''' <remarks></remarks>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            Me.Roomview = Nothing
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Erforderlich für den Windows Form-Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tcMain_tbGraphical As Crownwood.Magic.Controls.TabPage
    Friend WithEvents pnlGraphical As SolbeLio.CommTeaching.GUIExtensions.CommFrame
    Friend WithEvents pnlCont As System.Windows.Forms.Panel
    Friend WithEvents lvChildren As SolbeLio.CommTeaching.GUIExtensions.SortedListView
    Friend WithEvents cAlias As System.Windows.Forms.ColumnHeader
    Friend WithEvents cNet As System.Windows.Forms.ColumnHeader
    Friend WithEvents tvConts As System.Windows.Forms.TreeView
    Friend WithEvents tcMain As Crownwood.Magic.Controls.TabControl
    Friend WithEvents cfTree As SolbeLio.CommTeaching.GUIExtensions.CommFrame
    Friend WithEvents cfList As SolbeLio.CommTeaching.GUIExtensions.CommFrame
    Friend WithEvents Splitter1 As SolbeLio.CommTeaching.GUIExtensions.CoolSplitter
    Friend WithEvents cIP As System.Windows.Forms.ColumnHeader
    Friend WithEvents cStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents cUser As System.Windows.Forms.ColumnHeader
    Friend WithEvents CommFrame1 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents pnlList As System.Windows.Forms.Panel
    Friend WithEvents TabPage1 As Crownwood.Magic.Controls.TabPage
    Friend WithEvents TabPage2 As Crownwood.Magic.Controls.TabPage
    Friend WithEvents TabPage3 As Crownwood.Magic.Controls.TabPage
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents tcMain_tbList As Crownwood.Magic.Controls.TabPage
    Friend WithEvents tcToolbar As Crownwood.Magic.Controls.TabControl
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents BasecontDown As Crownwood.Magic.Controls.InertButton

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(RoomviewForm))
        Me.tcMain_tbGraphical = New Crownwood.Magic.Controls.TabPage
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.CommFrame1 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
        Me.pnlGraphical = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
        Me.pnlCont = New System.Windows.Forms.Panel
        Me.pnlList = New System.Windows.Forms.Panel
        Me.cfList = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
        Me.lvChildren = New SolbeLio.CommTeaching.GUIExtensions.SortedListView
        Me.cAlias = New System.Windows.Forms.ColumnHeader
        Me.cNet = New System.Windows.Forms.ColumnHeader
        Me.cStatus = New System.Windows.Forms.ColumnHeader
        Me.cUser = New System.Windows.Forms.ColumnHeader
        Me.cIP = New System.Windows.Forms.ColumnHeader
        Me.Splitter1 = New SolbeLio.CommTeaching.GUIExtensions.CoolSplitter
        Me.cfTree = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
        Me.tvConts = New System.Windows.Forms.TreeView
        Me.tcMain = New Crownwood.Magic.Controls.TabControl
        Me.tcMain_tbList = New Crownwood.Magic.Controls.TabPage
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.tcToolbar = New Crownwood.Magic.Controls.TabControl
        Me.TabPage1 = New Crownwood.Magic.Controls.TabPage
        Me.TabPage2 = New Crownwood.Magic.Controls.TabPage
        Me.TabPage3 = New Crownwood.Magic.Controls.TabPage
        Me.BasecontDown = New Crownwood.Magic.Controls.InertButton
        Me.Button3 = New System.Windows.Forms.Button
        Me.MainForm.SuspendLayout()
        Me.pnlGraphical.SuspendLayout()
        Me.pnlList.SuspendLayout()
        Me.cfList.SuspendLayout()
        Me.cfTree.SuspendLayout()
        Me.tcMain.SuspendLayout()
        Me.tcToolbar.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainForm
        '
        Me.MainForm.Controls.Add(Me.tcMain)
        Me.MainForm.Controls.Add(Me.tcToolbar)
        Me.MainForm.Controls.Add(Me.BasecontDown)
        Me.MainForm.Controls.Add(Me.pnlGraphical)
        Me.MainForm.Controls.Add(Me.pnlList)
        Me.MainForm.Name = "MainForm"
        Me.MainForm.Size = New System.Drawing.Size(776, 632)
        '
        'tcMain_tbGraphical
        '
        Me.tcMain_tbGraphical.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.tcMain_tbGraphical.ImageIndex = 2
        Me.tcMain_tbGraphical.ImageList = Me.ImageList1
        Me.tcMain_tbGraphical.Location = New System.Drawing.Point(0, 30)
        Me.tcMain_tbGraphical.Name = "tcMain_tbGraphical"
        Me.tcMain_tbGraphical.Size = New System.Drawing.Size(774, 0)
        Me.tcMain_tbGraphical.TabIndex = 3
        Me.tcMain_tbGraphical.Title = "Grafische Ansicht"
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'CommFrame1
        '
        Me.CommFrame1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CommFrame1.DockPadding.All = 1
        Me.CommFrame1.Location = New System.Drawing.Point(0, 0)
        Me.CommFrame1.Name = "CommFrame1"
        Me.CommFrame1.Size = New System.Drawing.Size(770, 0)
        Me.CommFrame1.TabIndex = 14
        '
        'pnlGraphical
        '
        Me.pnlGraphical.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlGraphical.Controls.Add(Me.pnlCont)
        Me.pnlGraphical.DockPadding.All = 1
        Me.pnlGraphical.Location = New System.Drawing.Point(0, 29)
        Me.pnlGraphical.Name = "pnlGraphical"
        Me.pnlGraphical.Size = New System.Drawing.Size(776, 575)
        Me.pnlGraphical.TabIndex = 2
        '
        'pnlCont
        '
        Me.pnlCont.AutoScroll = True
        Me.pnlCont.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCont.Location = New System.Drawing.Point(1, 1)
        Me.pnlCont.Name = "pnlCont"
        Me.pnlCont.Size = New System.Drawing.Size(774, 573)
        Me.pnlCont.TabIndex = 0
        '
        'pnlList
        '
        Me.pnlList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlList.Controls.Add(Me.cfList)
        Me.pnlList.Controls.Add(Me.Splitter1)
        Me.pnlList.Controls.Add(Me.cfTree)
        Me.pnlList.Location = New System.Drawing.Point(0, 29)
        Me.pnlList.Name = "pnlList"
        Me.pnlList.Size = New System.Drawing.Size(776, 575)
        Me.pnlList.TabIndex = 3
        '
        'cfList
        '
        Me.cfList.Controls.Add(Me.lvChildren)
        Me.cfList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfList.DockPadding.All = 1
        Me.cfList.Location = New System.Drawing.Point(232, 0)
        Me.cfList.Name = "cfList"
        Me.cfList.Size = New System.Drawing.Size(544, 575)
        Me.cfList.TabIndex = 2
        '
        'lvChildren
        '
        Me.lvChildren.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvChildren.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvChildren.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.cAlias, Me.cNet, Me.cStatus, Me.cUser, Me.cIP})
        Me.lvChildren.FullRowSelect = True
        Me.lvChildren.GridLines = True
        Me.lvChildren.Location = New System.Drawing.Point(1, 1)
        Me.lvChildren.Name = "lvChildren"
        Me.lvChildren.Size = New System.Drawing.Size(541, 573)
        Me.lvChildren.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvChildren.TabIndex = 0
        Me.lvChildren.View = System.Windows.Forms.View.Details
        '
        'cAlias
        '
        Me.cAlias.Text = "Alias"
        Me.cAlias.Width = 74
        '
        'cNet
        '
        Me.cNet.Text = "Netzwerkname"
        Me.cNet.Width = 94
        '
        'cStatus
        '
        Me.cStatus.Text = "Status"
        Me.cStatus.Width = 90
        '
        'cUser
        '
        Me.cUser.Text = "Benutzer"
        Me.cUser.Width = 92
        '
        'cIP
        '
        Me.cIP.Text = "IP-Addresse"
        Me.cIP.Width = 90
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Splitter1.Location = New System.Drawing.Point(228, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(4, 575)
        Me.Splitter1.TabIndex = 1
        Me.Splitter1.TabStop = False
        '
        'cfTree
        '
        Me.cfTree.Controls.Add(Me.tvConts)
        Me.cfTree.Dock = System.Windows.Forms.DockStyle.Left
        Me.cfTree.DockPadding.All = 1
        Me.cfTree.Location = New System.Drawing.Point(0, 0)
        Me.cfTree.Name = "cfTree"
        Me.cfTree.Size = New System.Drawing.Size(228, 575)
        Me.cfTree.TabIndex = 0
        '
        'tvConts
        '
        Me.tvConts.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tvConts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvConts.HideSelection = False
        Me.tvConts.ImageIndex = -1
        Me.tvConts.ItemHeight = 16
        Me.tvConts.LabelEdit = True
        Me.tvConts.Location = New System.Drawing.Point(1, 1)
        Me.tvConts.Name = "tvConts"
        Me.tvConts.SelectedImageIndex = -1
        Me.tvConts.Size = New System.Drawing.Size(226, 573)
        Me.tvConts.TabIndex = 0
        '
        'tcMain
        '
        Me.tcMain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tcMain.Appearance = Crownwood.Magic.Controls.TabControl.VisualAppearance.MultiBox
        Me.tcMain.IDEPixelArea = True
        Me.tcMain.ImageList = Me.ImageList1
        Me.tcMain.Location = New System.Drawing.Point(-5, 609)
        Me.tcMain.Name = "tcMain"
        Me.tcMain.PositionTop = True
        Me.tcMain.SelectedIndex = 0
        Me.tcMain.SelectedTab = Me.tcMain_tbGraphical
        Me.tcMain.Size = New System.Drawing.Size(774, 24)
        Me.tcMain.TabIndex = 3
        Me.tcMain.TabPages.AddRange(New Crownwood.Magic.Controls.TabPage() {Me.tcMain_tbGraphical, Me.tcMain_tbList})
        Me.tcMain.TextInactiveColor = System.Drawing.Color.Black
        '
        'tcMain_tbList
        '
        Me.tcMain_tbList.ImageIndex = 3
        Me.tcMain_tbList.ImageList = Me.ImageList1
        Me.tcMain_tbList.Location = New System.Drawing.Point(0, 30)
        Me.tcMain_tbList.Name = "tcMain_tbList"
        Me.tcMain_tbList.Selected = False
        Me.tcMain_tbList.Size = New System.Drawing.Size(774, -6)
        Me.tcMain_tbList.TabIndex = 0
        Me.tcMain_tbList.Title = "Listenansicht"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(672, 528)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(72, 32)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Button1"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(656, 528)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(104, 32)
        Me.Button2.TabIndex = 0
        Me.Button2.Text = "Button2"
        '
        'tcToolbar
        '
        Me.tcToolbar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tcToolbar.Appearance = Crownwood.Magic.Controls.TabControl.VisualAppearance.MultiBox
        Me.tcToolbar.ButtonActiveColor = System.Drawing.Color.Black
        Me.tcToolbar.ButtonInactiveColor = System.Drawing.Color.Black
        Me.tcToolbar.IDEPixelArea = True
        Me.tcToolbar.ImageList = Me.ImageList1
        Me.tcToolbar.Location = New System.Drawing.Point(-5, 0)
        Me.tcToolbar.Name = "tcToolbar"
        Me.tcToolbar.PositionTop = True
        Me.tcToolbar.SelectedIndex = 0
        Me.tcToolbar.SelectedTab = Me.TabPage1
        Me.tcToolbar.Size = New System.Drawing.Size(755, 24)
        Me.tcToolbar.TabIndex = 0
        Me.tcToolbar.TabPages.AddRange(New Crownwood.Magic.Controls.TabPage() {Me.TabPage1, Me.TabPage2, Me.TabPage3})
        Me.tcToolbar.TextInactiveColor = System.Drawing.Color.Black
        '
        'TabPage1
        '
        Me.TabPage1.ImageIndex = 0
        Me.TabPage1.ImageList = Me.ImageList1
        Me.TabPage1.Location = New System.Drawing.Point(0, 30)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(755, 0)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Title = "Markieren"
        '
        'TabPage2
        '
        Me.TabPage2.ImageIndex = 1
        Me.TabPage2.ImageList = Me.ImageList1
        Me.TabPage2.Location = New System.Drawing.Point(0, 30)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Selected = False
        Me.TabPage2.Size = New System.Drawing.Size(755, -6)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Title = "Computer zeichnen"
        '
        'TabPage3
        '
        Me.TabPage3.ImageIndex = 2
        Me.TabPage3.ImageList = Me.ImageList1
        Me.TabPage3.Location = New System.Drawing.Point(0, 30)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Selected = False
        Me.TabPage3.Size = New System.Drawing.Size(755, -6)
        Me.TabPage3.TabIndex = 0
        Me.TabPage3.Title = "Raum zeichnen"
        '
        'BasecontDown
        '
        Me.BasecontDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BasecontDown.BorderWidth = 1
        Me.BasecontDown.ImageIndexDisabled = 4
        Me.BasecontDown.ImageIndexEnabled = 4
        Me.BasecontDown.ImageList = Me.ImageList1
        Me.BasecontDown.Location = New System.Drawing.Point(760, 8)
        Me.BasecontDown.Name = "BasecontDown"
        Me.BasecontDown.Size = New System.Drawing.Size(16, 16)
        Me.BasecontDown.TabIndex = 1
        Me.BasecontDown.Text = "InertButton1"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(384, -8)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(56, 48)
        Me.Button3.TabIndex = 0
        Me.Button3.Text = "Button3"
        '
        'RoomviewForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(776, 632)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "RoomviewForm"
        Me.Text = "Raumansicht"
        Me.MainForm.ResumeLayout(False)
        Me.pnlGraphical.ResumeLayout(False)
        Me.pnlList.ResumeLayout(False)
        Me.cfList.ResumeLayout(False)
        Me.cfTree.ResumeLayout(False)
        Me.tcMain.ResumeLayout(False)
        Me.tcToolbar.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
