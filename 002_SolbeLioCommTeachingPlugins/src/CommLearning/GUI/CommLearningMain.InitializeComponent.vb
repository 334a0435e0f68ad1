#Region " Imports "
Imports System.Data.SqlClient
Imports SolbeLio.CommTeaching.GUIExtensions
Imports Printing
Imports System.Timers
Imports Microsoft.Win32
Imports SolbeLio.CommTeaching.GUIExtensions.ShiftTreeView
Imports System.ComponentModel
Imports WMI
Imports SolbeLio.CommTeaching.Plugins.CommLearning.XML
Imports SolbeLio.CommTeaching.CommLib
Imports SolbeLio.CommTeaching.CommLib.Logger
Imports SolbeLio.CommTeaching.Resources
Imports SolbeLio.CommTeaching.Docking
Imports SolbeLio.CommTeaching.Plugins.CommLearning.GUI.Forms
Imports SolbeLio.CommTeaching.Plugins.CommLearning.CommServer
#End Region

Namespace CommLearning.GUI
    Partial Public NotInheritable Class CommLearningMain
        Inherits DockChild
        Implements ICLConnection

#Region " Component Designer generated code "

        'NOTE: The following procedure is required by the Win Form Designer
        'It can be modified using the Win Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CommLearningMain))
            Me.TabControl1 = New Crownwood.Magic.Controls.TabControl()
            Me.TabPage1 = New Crownwood.Magic.Controls.TabPage()
            Me.TabbedGroups1 = New Crownwood.Magic.Controls.TabbedGroups()
            Me.Splitter1 = New SolbeLio.CommTeaching.GUIExtensions.CoolSplitter()
            Me.Panel3 = New System.Windows.Forms.Panel()
            Me.CommFrame1 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame()
            Me.UnitEditorTreeview = New SolbeLio.CommTeaching.GUIExtensions.ShiftTreeView()
            Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
            Me.cmdEditorShiftDown = New System.Windows.Forms.Button()
            Me.cmdEditorShiftUp = New System.Windows.Forms.Button()
            Me.helpControl1 = New SolbeLio.CommTeaching.GUIExtensions.HelpControl()
            Me.cmdAddUnit = New System.Windows.Forms.Button()
            Me.cmdEditUnit = New System.Windows.Forms.Button()
            Me.cmdExtraFunc = New System.Windows.Forms.Button()
            Me.cmdDeleteUnit = New System.Windows.Forms.Button()
            Me.label1 = New System.Windows.Forms.Label()
            Me.TabPage2 = New Crownwood.Magic.Controls.TabPage()
            Me.CommFrame3 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame()
            Me.UnitsToStart = New SolbeLio.CommTeaching.GUIExtensions.ShiftTreeView()
            Me.CommLine1 = New SolbeLio.CommTeaching.GUIExtensions.CommLine()
            Me.CommFrame2 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame()
            Me.ComputerListView = New System.Windows.Forms.ListView()
            Me.ColumnHeader29 = New System.Windows.Forms.ColumnHeader()
            Me.ColumnHeader30 = New System.Windows.Forms.ColumnHeader()
            Me.ColumnHeader31 = New System.Windows.Forms.ColumnHeader()
            Me.cmdStartUnit = New System.Windows.Forms.Button()
            Me.helpControl2 = New SolbeLio.CommTeaching.GUIExtensions.HelpControl()
            Me.label2 = New System.Windows.Forms.Label()
            Me.label4 = New System.Windows.Forms.Label()
            Me.chkUnitsChosable = New System.Windows.Forms.CheckBox()
            Me.chkForbidExit = New System.Windows.Forms.CheckBox()
            Me.chkForbidLeave = New System.Windows.Forms.CheckBox()
            Me.chkEnableFAQCenter = New System.Windows.Forms.CheckBox()
            Me.Label5 = New System.Windows.Forms.Label()
            Me.TabPage3 = New Crownwood.Magic.Controls.TabPage()
            Me.Button1 = New System.Windows.Forms.Button()
            Me.helpControl3 = New SolbeLio.CommTeaching.GUIExtensions.HelpControl()
            Me.label3 = New System.Windows.Forms.Label()
            Me.cmdPrint = New System.Windows.Forms.Button()
            Me.commFrame5 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame()
            Me.StatList = New SolbeLio.CommTeaching.GUIExtensions.SortedListView()
            Me.ColumnHeader32 = New System.Windows.Forms.ColumnHeader()
            Me.ColumnHeader15 = New System.Windows.Forms.ColumnHeader()
            Me.ColumnHeader16 = New System.Windows.Forms.ColumnHeader()
            Me.ColumnHeader18 = New System.Windows.Forms.ColumnHeader()
            Me.ColumnHeader19 = New System.Windows.Forms.ColumnHeader()
            Me.ColumnHeader20 = New System.Windows.Forms.ColumnHeader()
            Me.ColumnHeader23 = New System.Windows.Forms.ColumnHeader()
            Me.ColumnHeader25 = New System.Windows.Forms.ColumnHeader()
            Me.ColumnHeader26 = New System.Windows.Forms.ColumnHeader()
            Me.cmdLog = New System.Windows.Forms.Button()
            Me.cmdUnitstats = New System.Windows.Forms.Button()
            Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
            Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
            Me.MainForm.SuspendLayout()
            Me.TabControl1.SuspendLayout()
            Me.TabPage1.SuspendLayout()
            CType(Me.TabbedGroups1, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.Panel3.SuspendLayout()
            Me.CommFrame1.SuspendLayout()
            Me.TabPage2.SuspendLayout()
            Me.CommFrame3.SuspendLayout()
            Me.CommFrame2.SuspendLayout()
            Me.TabPage3.SuspendLayout()
            Me.commFrame5.SuspendLayout()
            Me.SuspendLayout()
            '
            'MainForm
            '
            Me.MainForm.Controls.Add(Me.TabControl1)
            Me.MainForm.Name = "MainForm"
            Me.MainForm.Size = New System.Drawing.Size(568, 419)
            '
            'TabControl1
            '
            Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
            Me.TabControl1.HideTabsMode = Crownwood.Magic.Controls.TabControl.HideTabsModes.HideAlways
            Me.TabControl1.IDEPixelArea = True
            Me.TabControl1.Location = New System.Drawing.Point(0, 0)
            Me.TabControl1.Name = "TabControl1"
            Me.TabControl1.SelectedIndex = 0
            Me.TabControl1.SelectedTab = Me.TabPage1
            Me.TabControl1.Size = New System.Drawing.Size(568, 419)
            Me.TabControl1.TabIndex = 0
            Me.TabControl1.TabPages.AddRange(New Crownwood.Magic.Controls.TabPage() {Me.TabPage1, Me.TabPage2, Me.TabPage3})
            '
            'TabPage1
            '
            Me.TabPage1.Controls.Add(Me.TabbedGroups1)
            Me.TabPage1.Controls.Add(Me.Splitter1)
            Me.TabPage1.Controls.Add(Me.Panel3)
            Me.TabPage1.Location = New System.Drawing.Point(0, 0)
            Me.TabPage1.Name = "TabPage1"
            Me.TabPage1.Size = New System.Drawing.Size(568, 419)
            Me.TabPage1.TabIndex = 0
            Me.TabPage1.Title = "Vorbereiten"
            '
            'TabbedGroups1
            '
            Me.TabbedGroups1.AllowDrop = True
            Me.TabbedGroups1.AtLeastOneLeaf = True
            Me.TabbedGroups1.CloseMenuText = "&Schließen"
            Me.TabbedGroups1.CloseShortcut = System.Windows.Forms.Shortcut.CtrlShiftF4
            Me.TabbedGroups1.Dock = System.Windows.Forms.DockStyle.Fill
            Me.TabbedGroups1.Location = New System.Drawing.Point(292, 0)
            Me.TabbedGroups1.MoveNextMenuText = "Zur nächsten Gruppe bewegen"
            Me.TabbedGroups1.MovePreviousMenuText = "Zur vorherigen Gruppe bewegen"
            Me.TabbedGroups1.Name = "TabbedGroups1"
            Me.TabbedGroups1.NewHorizontalMenuText = "Neue horizontale Gruppe"
            Me.TabbedGroups1.NewVerticalMenuText = "Neue vertikale Gruppe"
            Me.TabbedGroups1.ProminentLeaf = Nothing
            Me.TabbedGroups1.ProminentMenuText = "Maximieren"
            Me.TabbedGroups1.RebalanceMenuText = "Neu verteilen"
            Me.TabbedGroups1.ResizeBarColor = System.Drawing.SystemColors.Control
            Me.TabbedGroups1.ResizeBarVector = 4
            Me.TabbedGroups1.SaveControls = False
            Me.TabbedGroups1.Size = New System.Drawing.Size(276, 419)
            Me.TabbedGroups1.TabIndex = 2
            '
            'Splitter1
            '
            Me.Splitter1.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(240, Byte), Integer))
            Me.Splitter1.Location = New System.Drawing.Point(288, 0)
            Me.Splitter1.Name = "Splitter1"
            Me.Splitter1.Size = New System.Drawing.Size(4, 419)
            Me.Splitter1.TabIndex = 1
            Me.Splitter1.TabStop = False
            '
            'Panel3
            '
            Me.Panel3.Controls.Add(Me.CommFrame1)
            Me.Panel3.Controls.Add(Me.cmdEditorShiftDown)
            Me.Panel3.Controls.Add(Me.cmdEditorShiftUp)
            Me.Panel3.Controls.Add(Me.helpControl1)
            Me.Panel3.Controls.Add(Me.cmdAddUnit)
            Me.Panel3.Controls.Add(Me.cmdEditUnit)
            Me.Panel3.Controls.Add(Me.cmdExtraFunc)
            Me.Panel3.Controls.Add(Me.cmdDeleteUnit)
            Me.Panel3.Controls.Add(Me.label1)
            Me.Panel3.Dock = System.Windows.Forms.DockStyle.Left
            Me.Panel3.Location = New System.Drawing.Point(0, 0)
            Me.Panel3.Name = "Panel3"
            Me.Panel3.Size = New System.Drawing.Size(288, 419)
            Me.Panel3.TabIndex = 0
            '
            'CommFrame1
            '
            Me.CommFrame1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.CommFrame1.Controls.Add(Me.UnitEditorTreeview)
            Me.CommFrame1.DockPadding.All = 1
            Me.CommFrame1.Location = New System.Drawing.Point(0, 16)
            Me.CommFrame1.Name = "CommFrame1"
            Me.CommFrame1.Size = New System.Drawing.Size(256, 371)
            Me.CommFrame1.TabIndex = 1
            Me.CommFrame1.Text = "CommFrame1"
            '
            'UnitEditorTreeview
            '
            Me.UnitEditorTreeview.AllowLabelEdit = True
            Me.UnitEditorTreeview.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me.UnitEditorTreeview.Dock = System.Windows.Forms.DockStyle.Fill
            Me.UnitEditorTreeview.ImageList = Me.ImageList1
            Me.UnitEditorTreeview.LabelEdit = True
            Me.UnitEditorTreeview.Location = New System.Drawing.Point(1, 1)
            Me.UnitEditorTreeview.Name = "UnitEditorTreeview"
            Me.UnitEditorTreeview.Size = New System.Drawing.Size(254, 369)
            Me.UnitEditorTreeview.TabIndex = 0
            '
            'ImageList1
            '
            Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
            Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
            Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
            Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
            '
            'cmdEditorShiftDown
            '
            Me.cmdEditorShiftDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.cmdEditorShiftDown.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.cmdEditorShiftDown.Image = CType(resources.GetObject("cmdEditorShiftDown.Image"), System.Drawing.Image)
            Me.cmdEditorShiftDown.Location = New System.Drawing.Point(264, 48)
            Me.cmdEditorShiftDown.Name = "cmdEditorShiftDown"
            Me.cmdEditorShiftDown.Size = New System.Drawing.Size(24, 24)
            Me.cmdEditorShiftDown.TabIndex = 3
            '
            'cmdEditorShiftUp
            '
            Me.cmdEditorShiftUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.cmdEditorShiftUp.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.cmdEditorShiftUp.Image = CType(resources.GetObject("cmdEditorShiftUp.Image"), System.Drawing.Image)
            Me.cmdEditorShiftUp.Location = New System.Drawing.Point(264, 16)
            Me.cmdEditorShiftUp.Name = "cmdEditorShiftUp"
            Me.cmdEditorShiftUp.Size = New System.Drawing.Size(24, 24)
            Me.cmdEditorShiftUp.TabIndex = 2
            '
            'helpControl1
            '
            Me.helpControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.helpControl1.Location = New System.Drawing.Point(0, 395)
            Me.helpControl1.Name = "helpControl1"
            Me.helpControl1.Size = New System.Drawing.Size(24, 24)
            Me.helpControl1.TabIndex = 8
            Me.helpControl1.Text = "helpControl1"
            '
            'cmdAddUnit
            '
            Me.cmdAddUnit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.cmdAddUnit.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.cmdAddUnit.Location = New System.Drawing.Point(32, 395)
            Me.cmdAddUnit.Name = "cmdAddUnit"
            Me.cmdAddUnit.Size = New System.Drawing.Size(48, 24)
            Me.cmdAddUnit.TabIndex = 4
            Me.cmdAddUnit.Text = "Neu >>"
            '
            'cmdEditUnit
            '
            Me.cmdEditUnit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.cmdEditUnit.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.cmdEditUnit.Location = New System.Drawing.Point(88, 395)
            Me.cmdEditUnit.Name = "cmdEditUnit"
            Me.cmdEditUnit.Size = New System.Drawing.Size(72, 24)
            Me.cmdEditUnit.TabIndex = 5
            Me.cmdEditUnit.Text = "Bearbeiten"
            '
            'cmdExtraFunc
            '
            Me.cmdExtraFunc.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.cmdExtraFunc.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.cmdExtraFunc.Location = New System.Drawing.Point(232, 395)
            Me.cmdExtraFunc.Name = "cmdExtraFunc"
            Me.cmdExtraFunc.Size = New System.Drawing.Size(56, 24)
            Me.cmdExtraFunc.TabIndex = 7
            Me.cmdExtraFunc.Text = "Mehr >>"
            '
            'cmdDeleteUnit
            '
            Me.cmdDeleteUnit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.cmdDeleteUnit.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.cmdDeleteUnit.Location = New System.Drawing.Point(168, 395)
            Me.cmdDeleteUnit.Name = "cmdDeleteUnit"
            Me.cmdDeleteUnit.Size = New System.Drawing.Size(56, 24)
            Me.cmdDeleteUnit.TabIndex = 6
            Me.cmdDeleteUnit.Text = "Löschen"
            '
            'label1
            '
            Me.label1.Location = New System.Drawing.Point(0, 0)
            Me.label1.Name = "label1"
            Me.label1.Size = New System.Drawing.Size(96, 16)
            Me.label1.TabIndex = 0
            Me.label1.Text = "Lektionen:"
            Me.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'TabPage2
            '
            Me.TabPage2.Controls.Add(Me.CommFrame3)
            Me.TabPage2.Controls.Add(Me.CommLine1)
            Me.TabPage2.Controls.Add(Me.CommFrame2)
            Me.TabPage2.Controls.Add(Me.cmdStartUnit)
            Me.TabPage2.Controls.Add(Me.helpControl2)
            Me.TabPage2.Controls.Add(Me.label2)
            Me.TabPage2.Controls.Add(Me.label4)
            Me.TabPage2.Controls.Add(Me.chkUnitsChosable)
            Me.TabPage2.Controls.Add(Me.chkForbidExit)
            Me.TabPage2.Controls.Add(Me.chkForbidLeave)
            Me.TabPage2.Controls.Add(Me.chkEnableFAQCenter)
            Me.TabPage2.Controls.Add(Me.Label5)
            Me.TabPage2.Location = New System.Drawing.Point(0, 0)
            Me.TabPage2.Name = "TabPage2"
            Me.TabPage2.Selected = False
            Me.TabPage2.Size = New System.Drawing.Size(568, 419)
            Me.TabPage2.TabIndex = 0
            Me.TabPage2.Title = "Durchführen"
            '
            'CommFrame3
            '
            Me.CommFrame3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.CommFrame3.Controls.Add(Me.UnitsToStart)
            Me.CommFrame3.DockPadding.All = 1
            Me.CommFrame3.Location = New System.Drawing.Point(0, 136)
            Me.CommFrame3.Name = "CommFrame3"
            Me.CommFrame3.Size = New System.Drawing.Size(568, 187)
            Me.CommFrame3.TabIndex = 3
            Me.CommFrame3.Text = "CommFrame3"
            '
            'UnitsToStart
            '
            Me.UnitsToStart.AllowLabelEdit = True
            Me.UnitsToStart.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me.UnitsToStart.CheckBoxes = True
            Me.UnitsToStart.Dock = System.Windows.Forms.DockStyle.Fill
            Me.UnitsToStart.ImageList = Me.ImageList1
            Me.UnitsToStart.LabelEdit = True
            Me.UnitsToStart.Location = New System.Drawing.Point(1, 1)
            Me.UnitsToStart.Name = "UnitsToStart"
            Me.UnitsToStart.Size = New System.Drawing.Size(566, 185)
            Me.UnitsToStart.TabIndex = 0
            '
            'CommLine1
            '
            Me.CommLine1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.CommLine1.LinePosition = SolbeLio.CommTeaching.GUIExtensions.CommLine.LinePositionConstants.BottomLine
            Me.CommLine1.Location = New System.Drawing.Point(56, 331)
            Me.CommLine1.Name = "CommLine1"
            Me.CommLine1.Size = New System.Drawing.Size(512, 16)
            Me.CommLine1.TabIndex = 11
            Me.CommLine1.TabStop = False
            '
            'CommFrame2
            '
            Me.CommFrame2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.CommFrame2.Controls.Add(Me.ComputerListView)
            Me.CommFrame2.DockPadding.All = 1
            Me.CommFrame2.Location = New System.Drawing.Point(0, 16)
            Me.CommFrame2.Name = "CommFrame2"
            Me.CommFrame2.Size = New System.Drawing.Size(568, 96)
            Me.CommFrame2.TabIndex = 1
            '
            'ComputerListView
            '
            Me.ComputerListView.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me.ComputerListView.CheckBoxes = True
            Me.ComputerListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader29, Me.ColumnHeader30, Me.ColumnHeader31})
            Me.ComputerListView.Dock = System.Windows.Forms.DockStyle.Fill
            Me.ComputerListView.Location = New System.Drawing.Point(1, 1)
            Me.ComputerListView.Name = "ComputerListView"
            Me.ComputerListView.Size = New System.Drawing.Size(566, 94)
            Me.ComputerListView.TabIndex = 0
            Me.ComputerListView.View = System.Windows.Forms.View.Details
            '
            'ColumnHeader29
            '
            Me.ColumnHeader29.Text = "Computer"
            Me.ColumnHeader29.Width = 180
            '
            'ColumnHeader30
            '
            Me.ColumnHeader30.Text = "Benutzer"
            Me.ColumnHeader30.Width = 150
            '
            'ColumnHeader31
            '
            Me.ColumnHeader31.Text = "Status"
            Me.ColumnHeader31.Width = 230
            '
            'cmdStartUnit
            '
            Me.cmdStartUnit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.cmdStartUnit.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.cmdStartUnit.Location = New System.Drawing.Point(480, 395)
            Me.cmdStartUnit.Name = "cmdStartUnit"
            Me.cmdStartUnit.Size = New System.Drawing.Size(88, 24)
            Me.cmdStartUnit.TabIndex = 10
            Me.cmdStartUnit.Text = "Starten"
            '
            'helpControl2
            '
            Me.helpControl2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.helpControl2.Location = New System.Drawing.Point(0, 395)
            Me.helpControl2.Name = "helpControl2"
            Me.helpControl2.Size = New System.Drawing.Size(24, 24)
            Me.helpControl2.TabIndex = 9
            Me.helpControl2.Text = "helpControl2"
            '
            'label2
            '
            Me.label2.Location = New System.Drawing.Point(0, 120)
            Me.label2.Name = "label2"
            Me.label2.Size = New System.Drawing.Size(160, 16)
            Me.label2.TabIndex = 2
            Me.label2.Text = "Zu bearbeitende Lektionen:"
            Me.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'label4
            '
            Me.label4.Location = New System.Drawing.Point(0, 0)
            Me.label4.Name = "label4"
            Me.label4.Size = New System.Drawing.Size(450, 16)
            Me.label4.TabIndex = 0
            Me.label4.Text = "In der Raumansicht markierte Computer, auf denen das E-Learning gestartet wird:"
            Me.label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'chkUnitsChosable
            '
            Me.chkUnitsChosable.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.chkUnitsChosable.Checked = True
            Me.chkUnitsChosable.CheckState = System.Windows.Forms.CheckState.Checked
            Me.chkUnitsChosable.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.chkUnitsChosable.Location = New System.Drawing.Point(0, 347)
            Me.chkUnitsChosable.Name = "chkUnitsChosable"
            Me.chkUnitsChosable.Size = New System.Drawing.Size(136, 16)
            Me.chkUnitsChosable.TabIndex = 5
            Me.chkUnitsChosable.Text = "Lektionen frei wählbar"
            '
            'chkForbidExit
            '
            Me.chkForbidExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.chkForbidExit.Checked = True
            Me.chkForbidExit.CheckState = System.Windows.Forms.CheckState.Checked
            Me.chkForbidExit.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.chkForbidExit.Location = New System.Drawing.Point(160, 371)
            Me.chkForbidExit.Name = "chkForbidExit"
            Me.chkForbidExit.Size = New System.Drawing.Size(272, 16)
            Me.chkForbidExit.TabIndex = 8
            Me.chkForbidExit.Text = "Benutzer kann E-Learning nicht beenden"
            '
            'chkForbidLeave
            '
            Me.chkForbidLeave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.chkForbidLeave.Checked = True
            Me.chkForbidLeave.CheckState = System.Windows.Forms.CheckState.Checked
            Me.chkForbidLeave.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.chkForbidLeave.Location = New System.Drawing.Point(160, 347)
            Me.chkForbidLeave.Name = "chkForbidLeave"
            Me.chkForbidLeave.Size = New System.Drawing.Size(248, 16)
            Me.chkForbidLeave.TabIndex = 7
            Me.chkForbidLeave.Text = "Benutzer darf E-Learning nicht verlassen"
            '
            'chkEnableFAQCenter
            '
            Me.chkEnableFAQCenter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.chkEnableFAQCenter.Checked = True
            Me.chkEnableFAQCenter.CheckState = System.Windows.Forms.CheckState.Checked
            Me.chkEnableFAQCenter.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.chkEnableFAQCenter.Location = New System.Drawing.Point(0, 371)
            Me.chkEnableFAQCenter.Name = "chkEnableFAQCenter"
            Me.chkEnableFAQCenter.Size = New System.Drawing.Size(152, 16)
            Me.chkEnableFAQCenter.TabIndex = 6
            Me.chkEnableFAQCenter.Text = "Problemzentrale freigeben"
            '
            'Label5
            '
            Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.Label5.Location = New System.Drawing.Point(0, 331)
            Me.Label5.Name = "Label5"
            Me.Label5.Size = New System.Drawing.Size(64, 16)
            Me.Label5.TabIndex = 4
            Me.Label5.Text = "Optionen:"
            Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'TabPage3
            '
            Me.TabPage3.Controls.Add(Me.Button1)
            Me.TabPage3.Controls.Add(Me.helpControl3)
            Me.TabPage3.Controls.Add(Me.label3)
            Me.TabPage3.Controls.Add(Me.cmdPrint)
            Me.TabPage3.Controls.Add(Me.commFrame5)
            Me.TabPage3.Controls.Add(Me.cmdLog)
            Me.TabPage3.Controls.Add(Me.cmdUnitstats)
            Me.TabPage3.Location = New System.Drawing.Point(0, 0)
            Me.TabPage3.Name = "TabPage3"
            Me.TabPage3.Selected = False
            Me.TabPage3.Size = New System.Drawing.Size(568, 419)
            Me.TabPage3.TabIndex = 0
            Me.TabPage3.Title = "Nachbereiten"
            '
            'Button1
            '
            Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.Button1.Location = New System.Drawing.Point(128, 395)
            Me.Button1.Name = "Button1"
            Me.Button1.Size = New System.Drawing.Size(120, 24)
            Me.Button1.TabIndex = 3
            Me.Button1.Text = "Statistik neu abrufen"
            '
            'helpControl3
            '
            Me.helpControl3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.helpControl3.Location = New System.Drawing.Point(0, 395)
            Me.helpControl3.Name = "helpControl3"
            Me.helpControl3.Size = New System.Drawing.Size(24, 24)
            Me.helpControl3.TabIndex = 2
            Me.helpControl3.Text = "helpControl3"
            '
            'label3
            '
            Me.label3.Location = New System.Drawing.Point(0, 0)
            Me.label3.Name = "label3"
            Me.label3.Size = New System.Drawing.Size(256, 16)
            Me.label3.TabIndex = 0
            Me.label3.Text = "Statistik:"
            Me.label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'cmdPrint
            '
            Me.cmdPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.cmdPrint.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.cmdPrint.Location = New System.Drawing.Point(480, 395)
            Me.cmdPrint.Name = "cmdPrint"
            Me.cmdPrint.Size = New System.Drawing.Size(88, 24)
            Me.cmdPrint.TabIndex = 6
            Me.cmdPrint.Text = "Drucken..."
            '
            'commFrame5
            '
            Me.commFrame5.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.commFrame5.Controls.Add(Me.StatList)
            Me.commFrame5.DockPadding.All = 1
            Me.commFrame5.Location = New System.Drawing.Point(0, 16)
            Me.commFrame5.Name = "commFrame5"
            Me.commFrame5.Size = New System.Drawing.Size(568, 372)
            Me.commFrame5.TabIndex = 1
            '
            'StatList
            '
            Me.StatList.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me.StatList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader32, Me.ColumnHeader15, Me.ColumnHeader16, Me.ColumnHeader18, Me.ColumnHeader19, Me.ColumnHeader20, Me.ColumnHeader23, Me.ColumnHeader25, Me.ColumnHeader26})
            Me.StatList.Dock = System.Windows.Forms.DockStyle.Fill
            Me.StatList.Location = New System.Drawing.Point(1, 1)
            Me.StatList.Name = "StatList"
            Me.StatList.Size = New System.Drawing.Size(566, 370)
            Me.StatList.TabIndex = 0
            Me.StatList.View = System.Windows.Forms.View.Details
            '
            'ColumnHeader32
            '
            Me.ColumnHeader32.Text = "Gruppe"
            Me.ColumnHeader32.Width = 88
            '
            'ColumnHeader15
            '
            Me.ColumnHeader15.Text = "Mitglied"
            Me.ColumnHeader15.Width = 91
            '
            'ColumnHeader16
            '
            Me.ColumnHeader16.Text = "Computer"
            Me.ColumnHeader16.Width = 75
            '
            'ColumnHeader18
            '
            Me.ColumnHeader18.Text = "Ø Nutzungen/Seite"
            Me.ColumnHeader18.Width = 108
            '
            'ColumnHeader19
            '
            Me.ColumnHeader19.Text = "haufigst genutzte Seite"
            Me.ColumnHeader19.Width = 128
            '
            'ColumnHeader20
            '
            Me.ColumnHeader20.Text = "Ø min/Lektion"
            Me.ColumnHeader20.Width = 80
            '
            'ColumnHeader23
            '
            Me.ColumnHeader23.Text = "Anzahl genutzter Seiten"
            Me.ColumnHeader23.Width = 130
            '
            'ColumnHeader25
            '
            Me.ColumnHeader25.Text = "Zeit gesamt (min)"
            Me.ColumnHeader25.Width = 101
            '
            'ColumnHeader26
            '
            Me.ColumnHeader26.Text = "Zeit gesamt ohne Wiederholungen (min)"
            Me.ColumnHeader26.Width = 88
            '
            'cmdLog
            '
            Me.cmdLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.cmdLog.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.cmdLog.Location = New System.Drawing.Point(384, 395)
            Me.cmdLog.Name = "cmdLog"
            Me.cmdLog.Size = New System.Drawing.Size(88, 24)
            Me.cmdLog.TabIndex = 5
            Me.cmdLog.Text = "Protokoll..."
            '
            'cmdUnitstats
            '
            Me.cmdUnitstats.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.cmdUnitstats.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.cmdUnitstats.Location = New System.Drawing.Point(256, 395)
            Me.cmdUnitstats.Name = "cmdUnitstats"
            Me.cmdUnitstats.Size = New System.Drawing.Size(120, 24)
            Me.cmdUnitstats.TabIndex = 4
            Me.cmdUnitstats.Text = "Lektionenstatistik..."
            '
            'SaveFileDialog1
            '
            Me.SaveFileDialog1.FileName = "doc1"
            '
            'CommLearningMain
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(568, 419)
            Me.Name = "CommLearningMain"
            Me.Text = "E-Learning"
            Me.MainForm.ResumeLayout(False)
            Me.TabControl1.ResumeLayout(False)
            Me.TabPage1.ResumeLayout(False)
            CType(Me.TabbedGroups1, System.ComponentModel.ISupportInitialize).EndInit()
            Me.Panel3.ResumeLayout(False)
            Me.CommFrame1.ResumeLayout(False)
            Me.TabPage2.ResumeLayout(False)
            Me.CommFrame3.ResumeLayout(False)
            Me.CommFrame2.ResumeLayout(False)
            Me.TabPage3.ResumeLayout(False)
            Me.commFrame5.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

#End Region

    End Class
End Namespace
