Imports SolbeLio.CommTeaching.Docking

Namespace CommLearning.Editor.Elements.GUI

	Partial Friend Class Quest
		Inherits DockChild

		#Region "Windows Form Designer generated code "
		<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
			Me.components = New System.ComponentModel.Container()
			Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Quest))
			Me.tlbFmt = New System.Windows.Forms.ToolBar()
			Me.tlbFmt_Templates = New System.Windows.Forms.ToolBarButton()
			Me.tlbFmt_btnB = New System.Windows.Forms.ToolBarButton()
			Me.tlbFmt_btnI = New System.Windows.Forms.ToolBarButton()
			Me.tlbFmt_btnU = New System.Windows.Forms.ToolBarButton()
			Me.Sep1 = New System.Windows.Forms.ToolBarButton()
			Me.tlbFmt_btnFnt = New System.Windows.Forms.ToolBarButton()
			Me.tlbFmt_btnC = New System.Windows.Forms.ToolBarButton()
			Me.Sep2 = New System.Windows.Forms.ToolBarButton()
			Me.tlbFmt_btnAL = New System.Windows.Forms.ToolBarButton()
			Me.tlbFmt_btnAC = New System.Windows.Forms.ToolBarButton()
			Me.tlbFmt_btnAR = New System.Windows.Forms.ToolBarButton()
			Me.Sep3 = New System.Windows.Forms.ToolBarButton()
			Me.tlbFmt_cut = New System.Windows.Forms.ToolBarButton()
			Me.tlbFmt_copy = New System.Windows.Forms.ToolBarButton()
			Me.tlbFmt_paste = New System.Windows.Forms.ToolBarButton()
			Me.Sep4 = New System.Windows.Forms.ToolBarButton()
			Me.tlbFmt_Check = New System.Windows.Forms.ToolBarButton()
			Me.tlbFmt_Radio = New System.Windows.Forms.ToolBarButton()
			Me.tlbFmt_Text = New System.Windows.Forms.ToolBarButton()
			Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
			Me.mnH1 = New Crownwood.Magic.Menus.MenuCommand()
			Me.mnH2 = New Crownwood.Magic.Menus.MenuCommand()
			Me.mnH3 = New Crownwood.Magic.Menus.MenuCommand()
			Me.MenuItem1 = New Crownwood.Magic.Menus.MenuCommand()
			Me.mnText = New Crownwood.Magic.Menus.MenuCommand()
			Me.MenuItem3 = New Crownwood.Magic.Menus.MenuCommand()
			Me.mnStrong = New Crownwood.Magic.Menus.MenuCommand()
			Me.mnCode = New Crownwood.Magic.Menus.MenuCommand()
			Me.mnQuote = New Crownwood.Magic.Menus.MenuCommand()
			Me.mnBullets = New Crownwood.Magic.Menus.MenuCommand()
			Me.tlbFmtPan = New System.Windows.Forms.Panel()
			Me.rtfB = New System.Windows.Forms.RichTextBox()
			Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
			Me.FontDialog1 = New System.Windows.Forms.FontDialog()
			Me.lblNoSel = New System.Windows.Forms.Label()
			Me.pnlCheck = New System.Windows.Forms.Panel()
			Me.Label17 = New System.Windows.Forms.Label()
			Me.cbAns1 = New System.Windows.Forms.CheckBox()
			Me.cbChMix = New System.Windows.Forms.CheckBox()
			Me.txtChAns1 = New System.Windows.Forms.TextBox()
			Me.Label9 = New System.Windows.Forms.Label()
			Me.Label10 = New System.Windows.Forms.Label()
			Me.Label11 = New System.Windows.Forms.Label()
			Me.txtChAns2 = New System.Windows.Forms.TextBox()
			Me.txtChAns3 = New System.Windows.Forms.TextBox()
			Me.Label12 = New System.Windows.Forms.Label()
			Me.txtChAns6 = New System.Windows.Forms.TextBox()
			Me.Label13 = New System.Windows.Forms.Label()
			Me.Label14 = New System.Windows.Forms.Label()
			Me.txtChAns4 = New System.Windows.Forms.TextBox()
			Me.txtChAns5 = New System.Windows.Forms.TextBox()
			Me.Label15 = New System.Windows.Forms.Label()
			Me.cbAns2 = New System.Windows.Forms.CheckBox()
			Me.cbAns3 = New System.Windows.Forms.CheckBox()
			Me.cbAns4 = New System.Windows.Forms.CheckBox()
			Me.cbAns5 = New System.Windows.Forms.CheckBox()
			Me.cbAns6 = New System.Windows.Forms.CheckBox()
			Me.pnlText = New System.Windows.Forms.Panel()
			Me.cbCase = New System.Windows.Forms.CheckBox()
			Me.txtAns = New System.Windows.Forms.TextBox()
			Me.Label18 = New System.Windows.Forms.Label()
			Me.cmdApply = New System.Windows.Forms.Button()
			Me.pnlProp = New System.Windows.Forms.Panel()
			Me.pnlRadio = New System.Windows.Forms.Panel()
			Me.Label1 = New System.Windows.Forms.Label()
			Me.Label3 = New System.Windows.Forms.Label()
			Me.Label4 = New System.Windows.Forms.Label()
			Me.Label5 = New System.Windows.Forms.Label()
			Me.Label6 = New System.Windows.Forms.Label()
			Me.Label7 = New System.Windows.Forms.Label()
			Me.cbMultiLine = New System.Windows.Forms.CheckBox()
			Me.Label16 = New System.Windows.Forms.Label()
			Me.cbRbMix = New System.Windows.Forms.CheckBox()
			Me.rbRdAns1 = New System.Windows.Forms.RadioButton()
			Me.txtRdCh1 = New System.Windows.Forms.TextBox()
			Me.Label2 = New System.Windows.Forms.Label()
			Me.txtRdCh2 = New System.Windows.Forms.TextBox()
			Me.txtRdCh3 = New System.Windows.Forms.TextBox()
			Me.txtRdCh6 = New System.Windows.Forms.TextBox()
			Me.txtRdCh4 = New System.Windows.Forms.TextBox()
			Me.txtRdCh5 = New System.Windows.Forms.TextBox()
			Me.rbRdAns2 = New System.Windows.Forms.RadioButton()
			Me.rbRdAns3 = New System.Windows.Forms.RadioButton()
			Me.rbRdAns4 = New System.Windows.Forms.RadioButton()
			Me.rbRdAns5 = New System.Windows.Forms.RadioButton()
			Me.rbRdAns6 = New System.Windows.Forms.RadioButton()
			Me.CommFrame1 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame()
			Me.Panel3 = New System.Windows.Forms.Panel()
			Me.chkIncludeResults = New System.Windows.Forms.CheckBox()
			Me.pnlRadioEvl = New System.Windows.Forms.Panel()
			Me.Label8 = New System.Windows.Forms.Label()
			Me.Label19 = New System.Windows.Forms.Label()
			Me.Label20 = New System.Windows.Forms.Label()
			Me.Label21 = New System.Windows.Forms.Label()
			Me.Label22 = New System.Windows.Forms.Label()
			Me.Label23 = New System.Windows.Forms.Label()
			Me.cbMultiLineEvl = New System.Windows.Forms.CheckBox()
			Me.txtRdChEvl1 = New System.Windows.Forms.TextBox()
			Me.Label25 = New System.Windows.Forms.Label()
			Me.txtRdChEvl2 = New System.Windows.Forms.TextBox()
			Me.txtRdChEvl3 = New System.Windows.Forms.TextBox()
			Me.txtRdChEvl6 = New System.Windows.Forms.TextBox()
			Me.txtRdChEvl4 = New System.Windows.Forms.TextBox()
			Me.txtRdChEvl5 = New System.Windows.Forms.TextBox()
			Me.pnlCheckEvl = New System.Windows.Forms.Panel()
			Me.txtChAnsEvl1 = New System.Windows.Forms.TextBox()
			Me.Label26 = New System.Windows.Forms.Label()
			Me.Label27 = New System.Windows.Forms.Label()
			Me.Label28 = New System.Windows.Forms.Label()
			Me.txtChAnsEvl2 = New System.Windows.Forms.TextBox()
			Me.txtChAnsEvl3 = New System.Windows.Forms.TextBox()
			Me.Label29 = New System.Windows.Forms.Label()
			Me.txtChAnsEvl6 = New System.Windows.Forms.TextBox()
			Me.Label30 = New System.Windows.Forms.Label()
			Me.Label31 = New System.Windows.Forms.Label()
			Me.txtChAnsEvl4 = New System.Windows.Forms.TextBox()
			Me.txtChAnsEvl5 = New System.Windows.Forms.TextBox()
			Me.Label32 = New System.Windows.Forms.Label()
			Me.pnlTextEvl = New System.Windows.Forms.Panel()
			Me.Label24 = New System.Windows.Forms.Label()
			Me.Label33 = New System.Windows.Forms.Label()
			Me.CommLine1 = New SolbeLio.CommTeaching.GUIExtensions.CommLine()
			Me.MainForm.SuspendLayout()
			Me.tlbFmtPan.SuspendLayout()
			Me.pnlCheck.SuspendLayout()
			Me.pnlText.SuspendLayout()
			Me.pnlProp.SuspendLayout()
			Me.pnlRadio.SuspendLayout()
			Me.CommFrame1.SuspendLayout()
			Me.Panel3.SuspendLayout()
			Me.pnlRadioEvl.SuspendLayout()
			Me.pnlCheckEvl.SuspendLayout()
			Me.pnlTextEvl.SuspendLayout()
			Me.SuspendLayout()
			'
			'MainForm
			'
			Me.MainForm.Controls.Add(Me.CommLine1)
			Me.MainForm.Controls.Add(Me.Label33)
			Me.MainForm.Controls.Add(Me.Panel3)
			Me.MainForm.Controls.Add(Me.pnlProp)
			Me.MainForm.Controls.Add(Me.cmdApply)
			Me.MainForm.Controls.Add(Me.chkIncludeResults)
			' Below its designed width the editor scrolls, so the question's panel keeps its room.
			Me.MainForm.AutoScroll = True
			Me.MainForm.AutoScrollMinSize = New System.Drawing.Size(504, 0)
			Me.MainForm.Name = "MainForm"
			Me.MainForm.Size = New System.Drawing.Size(504, 376)
			Me.MainForm.TabIndex = 5
			'
			'tlbFmt
			'
			Me.tlbFmt.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
			Me.tlbFmt.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tlbFmt_Templates, Me.tlbFmt_btnB, Me.tlbFmt_btnI, Me.tlbFmt_btnU, Me.Sep1, Me.tlbFmt_btnFnt, Me.tlbFmt_btnC, Me.Sep2, Me.tlbFmt_btnAL, Me.tlbFmt_btnAC, Me.tlbFmt_btnAR, Me.Sep3, Me.tlbFmt_cut, Me.tlbFmt_copy, Me.tlbFmt_paste, Me.Sep4, Me.tlbFmt_Check, Me.tlbFmt_Radio, Me.tlbFmt_Text})
			Me.tlbFmt.Divider = False
			Me.tlbFmt.DropDownArrows = True
			Me.tlbFmt.ImageList = Me.ImageList1
			Me.tlbFmt.Location = New System.Drawing.Point(0, 0)
			Me.tlbFmt.Name = "tlbFmt"
			Me.tlbFmt.ShowToolTips = True
			Me.tlbFmt.Size = New System.Drawing.Size(270, 70)
			Me.tlbFmt.TabIndex = 0
			Me.tlbFmt.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
			'
			'tlbFmt_Templates
			'
			Me.tlbFmt_Templates.ImageIndex = 7
			Me.tlbFmt_Templates.Text = "Vorlagen"
			Me.tlbFmt_Templates.ToolTipText = "Bietet Vorlagen zur Auswahl."
			'
			'tlbFmt_btnB
			'
			Me.tlbFmt_btnB.ImageIndex = 0
			Me.tlbFmt_btnB.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
			Me.tlbFmt_btnB.Tag = "B"
			Me.tlbFmt_btnB.ToolTipText = "Fett"
			'
			'tlbFmt_btnI
			'
			Me.tlbFmt_btnI.ImageIndex = 4
			Me.tlbFmt_btnI.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
			Me.tlbFmt_btnI.Tag = "I"
			Me.tlbFmt_btnI.ToolTipText = "Kursiv"
			'
			'tlbFmt_btnU
			'
			Me.tlbFmt_btnU.ImageIndex = 8
			Me.tlbFmt_btnU.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
			Me.tlbFmt_btnU.Tag = "U"
			Me.tlbFmt_btnU.ToolTipText = "Unterstrichen"
			'
			'Sep1
			'
			Me.Sep1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
			'
			'tlbFmt_btnFnt
			'
			Me.tlbFmt_btnFnt.ImageIndex = 3
			Me.tlbFmt_btnFnt.Tag = "Fnt"
			Me.tlbFmt_btnFnt.ToolTipText = "Schriftart wählen..."
			'
			'tlbFmt_btnC
			'
			Me.tlbFmt_btnC.ImageIndex = 2
			Me.tlbFmt_btnC.Tag = "C"
			Me.tlbFmt_btnC.ToolTipText = "Schriftfarbe wählen..."
			'
			'Sep2
			'
			Me.Sep2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
			'
			'tlbFmt_btnAL
			'
			Me.tlbFmt_btnAL.ImageIndex = 5
			Me.tlbFmt_btnAL.Tag = "AL"
			Me.tlbFmt_btnAL.ToolTipText = "Linksbündig"
			'
			'tlbFmt_btnAC
			'
			Me.tlbFmt_btnAC.ImageIndex = 1
			Me.tlbFmt_btnAC.Tag = "AC"
			Me.tlbFmt_btnAC.ToolTipText = "Zentriert"
			'
			'tlbFmt_btnAR
			'
			Me.tlbFmt_btnAR.ImageIndex = 6
			Me.tlbFmt_btnAR.Tag = "AR"
			Me.tlbFmt_btnAR.ToolTipText = "Rechtsbündig"
			'
			'Sep3
			'
			Me.Sep3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
			'
			'tlbFmt_cut
			'
			Me.tlbFmt_cut.ImageIndex = 9
			Me.tlbFmt_cut.ToolTipText = "Ausschneiden"
			'
			'tlbFmt_copy
			'
			Me.tlbFmt_copy.ImageIndex = 10
			Me.tlbFmt_copy.ToolTipText = "Kopieren"
			'
			'tlbFmt_paste
			'
			Me.tlbFmt_paste.ImageIndex = 11
			Me.tlbFmt_paste.ToolTipText = "Einfügen"
			'
			'Sep4
			'
			Me.Sep4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
			'
			'tlbFmt_Check
			'
			Me.tlbFmt_Check.ImageIndex = 14
			Me.tlbFmt_Check.Tag = "Check"
			Me.tlbFmt_Check.ToolTipText = "Multiple Choice (Merfach Antwort)"
			'
			'tlbFmt_Radio
			'
			Me.tlbFmt_Radio.ImageIndex = 13
			Me.tlbFmt_Radio.Tag = "Radio"
			Me.tlbFmt_Radio.ToolTipText = "Multiple Choice (Eine Antwort)"
			'
			'tlbFmt_Text
			'
			Me.tlbFmt_Text.ImageIndex = 12
			Me.tlbFmt_Text.Tag = "Text"
			Me.tlbFmt_Text.ToolTipText = "Text"
			'
			'ImageList1
			'
			Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
			Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
			Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
			Me.ImageList1.TransparentColor = System.Drawing.Color.White
			'
			'mnH1
			'
			Me.mnH1.Description = "MenuItem"
			Me.mnH1.Text = "Überschrift 1"
			'
			'mnH2
			'
			Me.mnH2.Description = "MenuItem"
			Me.mnH2.Text = "Überschrift 2"
			'
			'mnH3
			'
			Me.mnH3.Description = "MenuItem"
			Me.mnH3.Text = "Überschrift 3"
			'
			'MenuItem1
			'
			Me.MenuItem1.Description = "MenuItem"
			Me.MenuItem1.Text = "-"
			'
			'mnText
			'
			Me.mnText.Description = "MenuItem"
			Me.mnText.Text = "Text"
			'
			'MenuItem3
			'
			Me.MenuItem3.Description = "MenuItem"
			Me.MenuItem3.Text = "-"
			'
			'mnStrong
			'
			Me.mnStrong.Description = "MenuItem"
			Me.mnStrong.Text = "Hervorhebung"
			'
			'mnCode
			'
			Me.mnCode.Description = "MenuItem"
			Me.mnCode.Text = "Quelltext"
			'
			'mnQuote
			'
			Me.mnQuote.Description = "MenuItem"
			Me.mnQuote.Text = "Zitat"
			'
			'mnBullets
			'
			Me.mnBullets.Description = "MenuItem"
			Me.mnBullets.Text = "Aufzählung"
			'
			'tlbFmtPan
			'
			Me.tlbFmtPan.Controls.Add(Me.rtfB)
			Me.tlbFmtPan.Controls.Add(Me.tlbFmt)
			Me.tlbFmtPan.Dock = System.Windows.Forms.DockStyle.Fill
			Me.tlbFmtPan.Location = New System.Drawing.Point(1, 1)
			Me.tlbFmtPan.Name = "tlbFmtPan"
			Me.tlbFmtPan.Size = New System.Drawing.Size(270, 374)
			Me.tlbFmtPan.TabIndex = 1
			'
			'rtfB
			'
			Me.rtfB.AcceptsTab = True
			Me.rtfB.BorderStyle = System.Windows.Forms.BorderStyle.None
			Me.rtfB.DetectUrls = False
			Me.rtfB.Dock = System.Windows.Forms.DockStyle.Fill
			Me.rtfB.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
			Me.rtfB.HideSelection = False
			Me.rtfB.Location = New System.Drawing.Point(0, 70)
			Me.rtfB.Name = "rtfB"
			Me.rtfB.Size = New System.Drawing.Size(270, 304)
			Me.rtfB.TabIndex = 1
			Me.rtfB.Text = ""
			'
			'lblNoSel
			'
			Me.lblNoSel.Dock = System.Windows.Forms.DockStyle.Fill
			Me.lblNoSel.Location = New System.Drawing.Point(0, 0)
			Me.lblNoSel.Name = "lblNoSel"
			Me.lblNoSel.Size = New System.Drawing.Size(224, 296)
			Me.lblNoSel.TabIndex = 0
			Me.lblNoSel.Text = "Kein Objekt markiert."
			Me.lblNoSel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
			'
			'pnlCheck
			'
			Me.pnlCheck.Controls.Add(Me.Label17)
			Me.pnlCheck.Controls.Add(Me.cbAns1)
			Me.pnlCheck.Controls.Add(Me.cbChMix)
			Me.pnlCheck.Controls.Add(Me.txtChAns1)
			Me.pnlCheck.Controls.Add(Me.Label9)
			Me.pnlCheck.Controls.Add(Me.Label10)
			Me.pnlCheck.Controls.Add(Me.Label11)
			Me.pnlCheck.Controls.Add(Me.txtChAns2)
			Me.pnlCheck.Controls.Add(Me.txtChAns3)
			Me.pnlCheck.Controls.Add(Me.Label12)
			Me.pnlCheck.Controls.Add(Me.txtChAns6)
			Me.pnlCheck.Controls.Add(Me.Label13)
			Me.pnlCheck.Controls.Add(Me.Label14)
			Me.pnlCheck.Controls.Add(Me.txtChAns4)
			Me.pnlCheck.Controls.Add(Me.txtChAns5)
			Me.pnlCheck.Controls.Add(Me.Label15)
			Me.pnlCheck.Controls.Add(Me.cbAns2)
			Me.pnlCheck.Controls.Add(Me.cbAns3)
			Me.pnlCheck.Controls.Add(Me.cbAns4)
			Me.pnlCheck.Controls.Add(Me.cbAns5)
			Me.pnlCheck.Controls.Add(Me.cbAns6)
			Me.pnlCheck.Location = New System.Drawing.Point(1016, 0)
			Me.pnlCheck.Name = "pnlCheck"
			Me.pnlCheck.Size = New System.Drawing.Size(152, 217)
			Me.pnlCheck.TabIndex = 3
			'
			'Label17
			'
			Me.Label17.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
			Me.Label17.Location = New System.Drawing.Point(136, 0)
			Me.Label17.Name = "Label17"
			Me.Label17.Size = New System.Drawing.Size(16, 16)
			Me.Label17.TabIndex = 8
			Me.Label17.Text = "R"
			Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
			'
			'cbAns1
			'
			Me.cbAns1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.cbAns1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
			Me.cbAns1.Location = New System.Drawing.Point(136, 32)
			Me.cbAns1.Name = "cbAns1"
			Me.cbAns1.Size = New System.Drawing.Size(16, 21)
			Me.cbAns1.TabIndex = 9
			'
			'cbChMix
			'
			Me.cbChMix.FlatStyle = System.Windows.Forms.FlatStyle.Flat
			Me.cbChMix.Location = New System.Drawing.Point(0, 200)
			Me.cbChMix.Name = "cbChMix"
			Me.cbChMix.Size = New System.Drawing.Size(128, 16)
			Me.cbChMix.TabIndex = 7
			Me.cbChMix.Text = "Zufällige Reihenfolge"
			'
			'txtChAns1
			'
			Me.txtChAns1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
							Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.txtChAns1.Location = New System.Drawing.Point(16, 32)
			Me.txtChAns1.Name = "txtChAns1"
			Me.txtChAns1.Size = New System.Drawing.Size(112, 21)
			Me.txtChAns1.TabIndex = 1
			Me.txtChAns1.Text = ""
			'
			'Label9
			'
			Me.Label9.Location = New System.Drawing.Point(0, 32)
			Me.Label9.Name = "Label9"
			Me.Label9.Size = New System.Drawing.Size(16, 21)
			Me.Label9.TabIndex = 15
			Me.Label9.Text = "1:"
			Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
			'
			'Label10
			'
			Me.Label10.Location = New System.Drawing.Point(0, 0)
			Me.Label10.Name = "Label10"
			Me.Label10.Size = New System.Drawing.Size(64, 16)
			Me.Label10.TabIndex = 0
			Me.Label10.Text = "Antworten:"
			'
			'Label11
			'
			Me.Label11.Location = New System.Drawing.Point(0, 60)
			Me.Label11.Name = "Label11"
			Me.Label11.Size = New System.Drawing.Size(16, 21)
			Me.Label11.TabIndex = 16
			Me.Label11.Text = "2:"
			Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
			'
			'txtChAns2
			'
			Me.txtChAns2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
							Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.txtChAns2.Location = New System.Drawing.Point(16, 60)
			Me.txtChAns2.Name = "txtChAns2"
			Me.txtChAns2.Size = New System.Drawing.Size(112, 21)
			Me.txtChAns2.TabIndex = 2
			Me.txtChAns2.Text = ""
			'
			'txtChAns3
			'
			Me.txtChAns3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
							Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.txtChAns3.Location = New System.Drawing.Point(16, 88)
			Me.txtChAns3.Name = "txtChAns3"
			Me.txtChAns3.Size = New System.Drawing.Size(112, 21)
			Me.txtChAns3.TabIndex = 3
			Me.txtChAns3.Text = ""
			'
			'Label12
			'
			Me.Label12.Location = New System.Drawing.Point(0, 88)
			Me.Label12.Name = "Label12"
			Me.Label12.Size = New System.Drawing.Size(16, 21)
			Me.Label12.TabIndex = 17
			Me.Label12.Text = "3:"
			Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
			'
			'txtChAns6
			'
			Me.txtChAns6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
							Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.txtChAns6.Location = New System.Drawing.Point(16, 172)
			Me.txtChAns6.Name = "txtChAns6"
			Me.txtChAns6.Size = New System.Drawing.Size(112, 21)
			Me.txtChAns6.TabIndex = 6
			Me.txtChAns6.Text = ""
			'
			'Label13
			'
			Me.Label13.Location = New System.Drawing.Point(0, 172)
			Me.Label13.Name = "Label13"
			Me.Label13.Size = New System.Drawing.Size(16, 21)
			Me.Label13.TabIndex = 20
			Me.Label13.Text = "6:"
			Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
			'
			'Label14
			'
			Me.Label14.Location = New System.Drawing.Point(0, 116)
			Me.Label14.Name = "Label14"
			Me.Label14.Size = New System.Drawing.Size(16, 21)
			Me.Label14.TabIndex = 18
			Me.Label14.Text = "4:"
			Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
			'
			'txtChAns4
			'
			Me.txtChAns4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
							Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.txtChAns4.Location = New System.Drawing.Point(16, 116)
			Me.txtChAns4.Name = "txtChAns4"
			Me.txtChAns4.Size = New System.Drawing.Size(112, 21)
			Me.txtChAns4.TabIndex = 4
			Me.txtChAns4.Text = ""
			'
			'txtChAns5
			'
			Me.txtChAns5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
							Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.txtChAns5.Location = New System.Drawing.Point(16, 144)
			Me.txtChAns5.Name = "txtChAns5"
			Me.txtChAns5.Size = New System.Drawing.Size(112, 21)
			Me.txtChAns5.TabIndex = 5
			Me.txtChAns5.Text = ""
			'
			'Label15
			'
			Me.Label15.Location = New System.Drawing.Point(0, 144)
			Me.Label15.Name = "Label15"
			Me.Label15.Size = New System.Drawing.Size(16, 21)
			Me.Label15.TabIndex = 19
			Me.Label15.Text = "5:"
			Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
			'
			'cbAns2
			'
			Me.cbAns2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.cbAns2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
			Me.cbAns2.Location = New System.Drawing.Point(136, 60)
			Me.cbAns2.Name = "cbAns2"
			Me.cbAns2.Size = New System.Drawing.Size(16, 21)
			Me.cbAns2.TabIndex = 10
			'
			'cbAns3
			'
			Me.cbAns3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.cbAns3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
			Me.cbAns3.Location = New System.Drawing.Point(136, 88)
			Me.cbAns3.Name = "cbAns3"
			Me.cbAns3.Size = New System.Drawing.Size(16, 21)
			Me.cbAns3.TabIndex = 11
			'
			'cbAns4
			'
			Me.cbAns4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.cbAns4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
			Me.cbAns4.Location = New System.Drawing.Point(136, 116)
			Me.cbAns4.Name = "cbAns4"
			Me.cbAns4.Size = New System.Drawing.Size(16, 21)
			Me.cbAns4.TabIndex = 12
			'
			'cbAns5
			'
			Me.cbAns5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.cbAns5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
			Me.cbAns5.Location = New System.Drawing.Point(136, 144)
			Me.cbAns5.Name = "cbAns5"
			Me.cbAns5.Size = New System.Drawing.Size(16, 21)
			Me.cbAns5.TabIndex = 13
			'
			'cbAns6
			'
			Me.cbAns6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.cbAns6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
			Me.cbAns6.Location = New System.Drawing.Point(136, 172)
			Me.cbAns6.Name = "cbAns6"
			Me.cbAns6.Size = New System.Drawing.Size(16, 21)
			Me.cbAns6.TabIndex = 14
			'
			'pnlText
			'
			Me.pnlText.Controls.Add(Me.cbCase)
			Me.pnlText.Controls.Add(Me.txtAns)
			Me.pnlText.Controls.Add(Me.Label18)
			Me.pnlText.Location = New System.Drawing.Point(816, 288)
			Me.pnlText.Name = "pnlText"
			Me.pnlText.Size = New System.Drawing.Size(240, 64)
			Me.pnlText.TabIndex = 4
			'
			'cbCase
			'
			Me.cbCase.FlatStyle = System.Windows.Forms.FlatStyle.Flat
			Me.cbCase.Location = New System.Drawing.Point(0, 44)
			Me.cbCase.Name = "cbCase"
			Me.cbCase.Size = New System.Drawing.Size(208, 16)
			Me.cbCase.TabIndex = 2
			Me.cbCase.Text = "Groß- und Kleinschreibung beachten"
			'
			'txtAns
			'
			Me.txtAns.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
							Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.txtAns.Location = New System.Drawing.Point(0, 16)
			Me.txtAns.Name = "txtAns"
			Me.txtAns.Size = New System.Drawing.Size(240, 21)
			Me.txtAns.TabIndex = 1
			Me.txtAns.Text = ""
			'
			'Label18
			'
			Me.Label18.Location = New System.Drawing.Point(0, 0)
			Me.Label18.Name = "Label18"
			Me.Label18.Size = New System.Drawing.Size(56, 16)
			Me.Label18.TabIndex = 0
			Me.Label18.Text = "Antwort:"
			'
			'cmdApply
			'
			Me.cmdApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.cmdApply.FlatStyle = System.Windows.Forms.FlatStyle.Flat
			Me.cmdApply.Location = New System.Drawing.Point(416, 320)
			Me.cmdApply.Name = "cmdApply"
			Me.cmdApply.Size = New System.Drawing.Size(88, 24)
			Me.cmdApply.TabIndex = 0
			Me.cmdApply.Text = "Übernehmen"
			'
			'pnlProp
			'
			Me.pnlProp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.pnlProp.Controls.Add(Me.lblNoSel)
			Me.pnlProp.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
			Me.pnlProp.Location = New System.Drawing.Point(280, 16)
			Me.pnlProp.Name = "pnlProp"
			Me.pnlProp.Size = New System.Drawing.Size(224, 296)
			Me.pnlProp.TabIndex = 0
			'
			'pnlRadio
			'
			Me.pnlRadio.Controls.Add(Me.Label1)
			Me.pnlRadio.Controls.Add(Me.Label3)
			Me.pnlRadio.Controls.Add(Me.Label4)
			Me.pnlRadio.Controls.Add(Me.Label5)
			Me.pnlRadio.Controls.Add(Me.Label6)
			Me.pnlRadio.Controls.Add(Me.Label7)
			Me.pnlRadio.Controls.Add(Me.cbMultiLine)
			Me.pnlRadio.Controls.Add(Me.Label16)
			Me.pnlRadio.Controls.Add(Me.cbRbMix)
			Me.pnlRadio.Controls.Add(Me.rbRdAns1)
			Me.pnlRadio.Controls.Add(Me.txtRdCh1)
			Me.pnlRadio.Controls.Add(Me.Label2)
			Me.pnlRadio.Controls.Add(Me.txtRdCh2)
			Me.pnlRadio.Controls.Add(Me.txtRdCh3)
			Me.pnlRadio.Controls.Add(Me.txtRdCh6)
			Me.pnlRadio.Controls.Add(Me.txtRdCh4)
			Me.pnlRadio.Controls.Add(Me.txtRdCh5)
			Me.pnlRadio.Controls.Add(Me.rbRdAns2)
			Me.pnlRadio.Controls.Add(Me.rbRdAns3)
			Me.pnlRadio.Controls.Add(Me.rbRdAns4)
			Me.pnlRadio.Controls.Add(Me.rbRdAns5)
			Me.pnlRadio.Controls.Add(Me.rbRdAns6)
			Me.pnlRadio.Location = New System.Drawing.Point(688, 0)
			Me.pnlRadio.Name = "pnlRadio"
			Me.pnlRadio.Size = New System.Drawing.Size(168, 233)
			Me.pnlRadio.TabIndex = 1
			'
			'Label1
			'
			Me.Label1.Location = New System.Drawing.Point(0, 24)
			Me.Label1.Name = "Label1"
			Me.Label1.Size = New System.Drawing.Size(16, 21)
			Me.Label1.TabIndex = 16
			Me.Label1.Text = "1:"
			Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
			'
			'Label3
			'
			Me.Label3.Location = New System.Drawing.Point(0, 52)
			Me.Label3.Name = "Label3"
			Me.Label3.Size = New System.Drawing.Size(16, 21)
			Me.Label3.TabIndex = 17
			Me.Label3.Text = "2:"
			Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
			'
			'Label4
			'
			Me.Label4.Location = New System.Drawing.Point(0, 80)
			Me.Label4.Name = "Label4"
			Me.Label4.Size = New System.Drawing.Size(16, 21)
			Me.Label4.TabIndex = 18
			Me.Label4.Text = "3:"
			Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
			'
			'Label5
			'
			Me.Label5.Location = New System.Drawing.Point(0, 164)
			Me.Label5.Name = "Label5"
			Me.Label5.Size = New System.Drawing.Size(16, 21)
			Me.Label5.TabIndex = 21
			Me.Label5.Text = "6:"
			Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
			'
			'Label6
			'
			Me.Label6.Location = New System.Drawing.Point(0, 108)
			Me.Label6.Name = "Label6"
			Me.Label6.Size = New System.Drawing.Size(16, 21)
			Me.Label6.TabIndex = 19
			Me.Label6.Text = "4:"
			Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
			'
			'Label7
			'
			Me.Label7.Location = New System.Drawing.Point(0, 136)
			Me.Label7.Name = "Label7"
			Me.Label7.Size = New System.Drawing.Size(16, 21)
			Me.Label7.TabIndex = 20
			Me.Label7.Text = "5:"
			Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
			'
			'cbMultiLine
			'
			Me.cbMultiLine.FlatStyle = System.Windows.Forms.FlatStyle.Flat
			Me.cbMultiLine.Location = New System.Drawing.Point(0, 216)
			Me.cbMultiLine.Name = "cbMultiLine"
			Me.cbMultiLine.Size = New System.Drawing.Size(88, 16)
			Me.cbMultiLine.TabIndex = 8
			Me.cbMultiLine.Text = "Mehrzeilig"
			'
			'Label16
			'
			Me.Label16.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.Label16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
			Me.Label16.Location = New System.Drawing.Point(152, 0)
			Me.Label16.Name = "Label16"
			Me.Label16.Size = New System.Drawing.Size(16, 16)
			Me.Label16.TabIndex = 9
			Me.Label16.Text = "R"
			Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
			'
			'cbRbMix
			'
			Me.cbRbMix.FlatStyle = System.Windows.Forms.FlatStyle.Flat
			Me.cbRbMix.Location = New System.Drawing.Point(0, 192)
			Me.cbRbMix.Name = "cbRbMix"
			Me.cbRbMix.Size = New System.Drawing.Size(136, 16)
			Me.cbRbMix.TabIndex = 7
			Me.cbRbMix.Text = "Zufällige Reihenfolge"
			'
			'rbRdAns1
			'
			Me.rbRdAns1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.rbRdAns1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
			Me.rbRdAns1.Location = New System.Drawing.Point(152, 24)
			Me.rbRdAns1.Name = "rbRdAns1"
			Me.rbRdAns1.Size = New System.Drawing.Size(16, 21)
			Me.rbRdAns1.TabIndex = 10
			'
			'txtRdCh1
			'
			Me.txtRdCh1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
							Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.txtRdCh1.Location = New System.Drawing.Point(16, 24)
			Me.txtRdCh1.Name = "txtRdCh1"
			Me.txtRdCh1.Size = New System.Drawing.Size(120, 21)
			Me.txtRdCh1.TabIndex = 1
			Me.txtRdCh1.Text = ""
			'
			'Label2
			'
			Me.Label2.Location = New System.Drawing.Point(0, 0)
			Me.Label2.Name = "Label2"
			Me.Label2.Size = New System.Drawing.Size(64, 16)
			Me.Label2.TabIndex = 0
			Me.Label2.Text = "Antworten:"
			'
			'txtRdCh2
			'
			Me.txtRdCh2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
							Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.txtRdCh2.Location = New System.Drawing.Point(16, 52)
			Me.txtRdCh2.Name = "txtRdCh2"
			Me.txtRdCh2.Size = New System.Drawing.Size(120, 21)
			Me.txtRdCh2.TabIndex = 2
			Me.txtRdCh2.Text = ""
			'
			'txtRdCh3
			'
			Me.txtRdCh3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
							Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.txtRdCh3.Location = New System.Drawing.Point(16, 80)
			Me.txtRdCh3.Name = "txtRdCh3"
			Me.txtRdCh3.Size = New System.Drawing.Size(120, 21)
			Me.txtRdCh3.TabIndex = 3
			Me.txtRdCh3.Text = ""
			'
			'txtRdCh6
			'
			Me.txtRdCh6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
							Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.txtRdCh6.Location = New System.Drawing.Point(16, 164)
			Me.txtRdCh6.Name = "txtRdCh6"
			Me.txtRdCh6.Size = New System.Drawing.Size(120, 21)
			Me.txtRdCh6.TabIndex = 6
			Me.txtRdCh6.Text = ""
			'
			'txtRdCh4
			'
			Me.txtRdCh4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
							Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.txtRdCh4.Location = New System.Drawing.Point(16, 108)
			Me.txtRdCh4.Name = "txtRdCh4"
			Me.txtRdCh4.Size = New System.Drawing.Size(120, 21)
			Me.txtRdCh4.TabIndex = 4
			Me.txtRdCh4.Text = ""
			'
			'txtRdCh5
			'
			Me.txtRdCh5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
							Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.txtRdCh5.Location = New System.Drawing.Point(16, 136)
			Me.txtRdCh5.Name = "txtRdCh5"
			Me.txtRdCh5.Size = New System.Drawing.Size(120, 21)
			Me.txtRdCh5.TabIndex = 5
			Me.txtRdCh5.Text = ""
			'
			'rbRdAns2
			'
			Me.rbRdAns2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.rbRdAns2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
			Me.rbRdAns2.Location = New System.Drawing.Point(152, 52)
			Me.rbRdAns2.Name = "rbRdAns2"
			Me.rbRdAns2.Size = New System.Drawing.Size(16, 21)
			Me.rbRdAns2.TabIndex = 11
			'
			'rbRdAns3
			'
			Me.rbRdAns3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.rbRdAns3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
			Me.rbRdAns3.Location = New System.Drawing.Point(152, 80)
			Me.rbRdAns3.Name = "rbRdAns3"
			Me.rbRdAns3.Size = New System.Drawing.Size(16, 21)
			Me.rbRdAns3.TabIndex = 12
			'
			'rbRdAns4
			'
			Me.rbRdAns4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.rbRdAns4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
			Me.rbRdAns4.Location = New System.Drawing.Point(152, 108)
			Me.rbRdAns4.Name = "rbRdAns4"
			Me.rbRdAns4.Size = New System.Drawing.Size(16, 21)
			Me.rbRdAns4.TabIndex = 13
			'
			'rbRdAns5
			'
			Me.rbRdAns5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.rbRdAns5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
			Me.rbRdAns5.Location = New System.Drawing.Point(152, 136)
			Me.rbRdAns5.Name = "rbRdAns5"
			Me.rbRdAns5.Size = New System.Drawing.Size(16, 21)
			Me.rbRdAns5.TabIndex = 14
			'
			'rbRdAns6
			'
			Me.rbRdAns6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.rbRdAns6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
			Me.rbRdAns6.Location = New System.Drawing.Point(152, 164)
			Me.rbRdAns6.Name = "rbRdAns6"
			Me.rbRdAns6.Size = New System.Drawing.Size(16, 21)
			Me.rbRdAns6.TabIndex = 15
			'
			'CommFrame1
			'
			Me.CommFrame1.Controls.Add(Me.tlbFmtPan)
			Me.CommFrame1.Dock = System.Windows.Forms.DockStyle.Fill
			Me.CommFrame1.DockPadding.All = 1
			Me.CommFrame1.Location = New System.Drawing.Point(0, 0)
			Me.CommFrame1.Name = "CommFrame1"
			Me.CommFrame1.Size = New System.Drawing.Size(272, 376)
			Me.CommFrame1.TabIndex = 0
			'
			'Panel3
			'
			Me.Panel3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
							Or System.Windows.Forms.AnchorStyles.Left) _
							Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.Panel3.Controls.Add(Me.CommFrame1)
			Me.Panel3.Location = New System.Drawing.Point(0, 0)
			Me.Panel3.Name = "Panel3"
			Me.Panel3.Size = New System.Drawing.Size(272, 376)
			Me.Panel3.TabIndex = 4
			'
			'chkIncludeResults
			'
			Me.chkIncludeResults.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.chkIncludeResults.FlatStyle = System.Windows.Forms.FlatStyle.Flat
			Me.chkIncludeResults.Location = New System.Drawing.Point(312, 352)
			Me.chkIncludeResults.Name = "chkIncludeResults"
			Me.chkIncludeResults.Size = New System.Drawing.Size(192, 24)
			Me.chkIncludeResults.TabIndex = 0
			Me.chkIncludeResults.Text = "Ergebnisse in Statistik einbeziehen"
			'
			'pnlRadioEvl
			'
			Me.pnlRadioEvl.Controls.Add(Me.Label8)
			Me.pnlRadioEvl.Controls.Add(Me.Label19)
			Me.pnlRadioEvl.Controls.Add(Me.Label20)
			Me.pnlRadioEvl.Controls.Add(Me.Label21)
			Me.pnlRadioEvl.Controls.Add(Me.Label22)
			Me.pnlRadioEvl.Controls.Add(Me.Label23)
			Me.pnlRadioEvl.Controls.Add(Me.cbMultiLineEvl)
			Me.pnlRadioEvl.Controls.Add(Me.txtRdChEvl1)
			Me.pnlRadioEvl.Controls.Add(Me.Label25)
			Me.pnlRadioEvl.Controls.Add(Me.txtRdChEvl2)
			Me.pnlRadioEvl.Controls.Add(Me.txtRdChEvl3)
			Me.pnlRadioEvl.Controls.Add(Me.txtRdChEvl6)
			Me.pnlRadioEvl.Controls.Add(Me.txtRdChEvl4)
			Me.pnlRadioEvl.Controls.Add(Me.txtRdChEvl5)
			Me.pnlRadioEvl.Location = New System.Drawing.Point(512, 0)
			Me.pnlRadioEvl.Name = "pnlRadioEvl"
			Me.pnlRadioEvl.Size = New System.Drawing.Size(168, 209)
			Me.pnlRadioEvl.TabIndex = 0
			'
			'Label8
			'
			Me.Label8.Location = New System.Drawing.Point(0, 24)
			Me.Label8.Name = "Label8"
			Me.Label8.Size = New System.Drawing.Size(16, 21)
			Me.Label8.TabIndex = 7
			Me.Label8.Text = "1:"
			Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
			'
			'Label19
			'
			Me.Label19.Location = New System.Drawing.Point(0, 52)
			Me.Label19.Name = "Label19"
			Me.Label19.Size = New System.Drawing.Size(16, 21)
			Me.Label19.TabIndex = 8
			Me.Label19.Text = "2:"
			Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
			'
			'Label20
			'
			Me.Label20.Location = New System.Drawing.Point(0, 80)
			Me.Label20.Name = "Label20"
			Me.Label20.Size = New System.Drawing.Size(16, 21)
			Me.Label20.TabIndex = 9
			Me.Label20.Text = "3:"
			Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleRight
			'
			'Label21
			'
			Me.Label21.Location = New System.Drawing.Point(0, 164)
			Me.Label21.Name = "Label21"
			Me.Label21.Size = New System.Drawing.Size(16, 21)
			Me.Label21.TabIndex = 12
			Me.Label21.Text = "6:"
			Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleRight
			'
			'Label22
			'
			Me.Label22.Location = New System.Drawing.Point(0, 108)
			Me.Label22.Name = "Label22"
			Me.Label22.Size = New System.Drawing.Size(16, 21)
			Me.Label22.TabIndex = 10
			Me.Label22.Text = "4:"
			Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleRight
			'
			'Label23
			'
			Me.Label23.Location = New System.Drawing.Point(0, 136)
			Me.Label23.Name = "Label23"
			Me.Label23.Size = New System.Drawing.Size(16, 21)
			Me.Label23.TabIndex = 11
			Me.Label23.Text = "5:"
			Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleRight
			'
			'cbMultiLineEvl
			'
			Me.cbMultiLineEvl.FlatStyle = System.Windows.Forms.FlatStyle.Flat
			Me.cbMultiLineEvl.Location = New System.Drawing.Point(0, 192)
			Me.cbMultiLineEvl.Name = "cbMultiLineEvl"
			Me.cbMultiLineEvl.Size = New System.Drawing.Size(80, 16)
			Me.cbMultiLineEvl.TabIndex = 13
			Me.cbMultiLineEvl.Text = "Mehrzeilig"
			'
			'txtRdChEvl1
			'
			Me.txtRdChEvl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
							Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.txtRdChEvl1.Location = New System.Drawing.Point(16, 24)
			Me.txtRdChEvl1.Name = "txtRdChEvl1"
			Me.txtRdChEvl1.Size = New System.Drawing.Size(152, 21)
			Me.txtRdChEvl1.TabIndex = 1
			Me.txtRdChEvl1.Text = ""
			'
			'Label25
			'
			Me.Label25.Location = New System.Drawing.Point(0, 0)
			Me.Label25.Name = "Label25"
			Me.Label25.Size = New System.Drawing.Size(64, 16)
			Me.Label25.TabIndex = 0
			Me.Label25.Text = "Antworten:"
			'
			'txtRdChEvl2
			'
			Me.txtRdChEvl2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
							Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.txtRdChEvl2.Location = New System.Drawing.Point(16, 52)
			Me.txtRdChEvl2.Name = "txtRdChEvl2"
			Me.txtRdChEvl2.Size = New System.Drawing.Size(152, 21)
			Me.txtRdChEvl2.TabIndex = 2
			Me.txtRdChEvl2.Text = ""
			'
			'txtRdChEvl3
			'
			Me.txtRdChEvl3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
							Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.txtRdChEvl3.Location = New System.Drawing.Point(16, 80)
			Me.txtRdChEvl3.Name = "txtRdChEvl3"
			Me.txtRdChEvl3.Size = New System.Drawing.Size(152, 21)
			Me.txtRdChEvl3.TabIndex = 3
			Me.txtRdChEvl3.Text = ""
			'
			'txtRdChEvl6
			'
			Me.txtRdChEvl6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
							Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.txtRdChEvl6.Location = New System.Drawing.Point(16, 164)
			Me.txtRdChEvl6.Name = "txtRdChEvl6"
			Me.txtRdChEvl6.Size = New System.Drawing.Size(152, 21)
			Me.txtRdChEvl6.TabIndex = 6
			Me.txtRdChEvl6.Text = ""
			'
			'txtRdChEvl4
			'
			Me.txtRdChEvl4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
							Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.txtRdChEvl4.Location = New System.Drawing.Point(16, 108)
			Me.txtRdChEvl4.Name = "txtRdChEvl4"
			Me.txtRdChEvl4.Size = New System.Drawing.Size(152, 21)
			Me.txtRdChEvl4.TabIndex = 4
			Me.txtRdChEvl4.Text = ""
			'
			'txtRdChEvl5
			'
			Me.txtRdChEvl5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
							Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.txtRdChEvl5.Location = New System.Drawing.Point(16, 136)
			Me.txtRdChEvl5.Name = "txtRdChEvl5"
			Me.txtRdChEvl5.Size = New System.Drawing.Size(152, 21)
			Me.txtRdChEvl5.TabIndex = 5
			Me.txtRdChEvl5.Text = ""
			'
			'pnlCheckEvl
			'
			Me.pnlCheckEvl.Controls.Add(Me.txtChAnsEvl1)
			Me.pnlCheckEvl.Controls.Add(Me.Label26)
			Me.pnlCheckEvl.Controls.Add(Me.Label27)
			Me.pnlCheckEvl.Controls.Add(Me.Label28)
			Me.pnlCheckEvl.Controls.Add(Me.txtChAnsEvl2)
			Me.pnlCheckEvl.Controls.Add(Me.txtChAnsEvl3)
			Me.pnlCheckEvl.Controls.Add(Me.Label29)
			Me.pnlCheckEvl.Controls.Add(Me.txtChAnsEvl6)
			Me.pnlCheckEvl.Controls.Add(Me.Label30)
			Me.pnlCheckEvl.Controls.Add(Me.Label31)
			Me.pnlCheckEvl.Controls.Add(Me.txtChAnsEvl4)
			Me.pnlCheckEvl.Controls.Add(Me.txtChAnsEvl5)
			Me.pnlCheckEvl.Controls.Add(Me.Label32)
			Me.pnlCheckEvl.Location = New System.Drawing.Point(864, 0)
			Me.pnlCheckEvl.Name = "pnlCheckEvl"
			Me.pnlCheckEvl.Size = New System.Drawing.Size(144, 192)
			Me.pnlCheckEvl.TabIndex = 2
			'
			'txtChAnsEvl1
			'
			Me.txtChAnsEvl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
							Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.txtChAnsEvl1.Location = New System.Drawing.Point(16, 24)
			Me.txtChAnsEvl1.Name = "txtChAnsEvl1"
			Me.txtChAnsEvl1.Size = New System.Drawing.Size(128, 21)
			Me.txtChAnsEvl1.TabIndex = 1
			Me.txtChAnsEvl1.Text = ""
			'
			'Label26
			'
			Me.Label26.Location = New System.Drawing.Point(0, 24)
			Me.Label26.Name = "Label26"
			Me.Label26.Size = New System.Drawing.Size(16, 21)
			Me.Label26.TabIndex = 7
			Me.Label26.Text = "1:"
			Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleRight
			'
			'Label27
			'
			Me.Label27.Location = New System.Drawing.Point(0, 0)
			Me.Label27.Name = "Label27"
			Me.Label27.Size = New System.Drawing.Size(64, 16)
			Me.Label27.TabIndex = 0
			Me.Label27.Text = "Antworten:"
			'
			'Label28
			'
			Me.Label28.Location = New System.Drawing.Point(0, 48)
			Me.Label28.Name = "Label28"
			Me.Label28.Size = New System.Drawing.Size(16, 21)
			Me.Label28.TabIndex = 8
			Me.Label28.Text = "2:"
			Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleRight
			'
			'txtChAnsEvl2
			'
			Me.txtChAnsEvl2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
							Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.txtChAnsEvl2.Location = New System.Drawing.Point(16, 48)
			Me.txtChAnsEvl2.Name = "txtChAnsEvl2"
			Me.txtChAnsEvl2.Size = New System.Drawing.Size(128, 21)
			Me.txtChAnsEvl2.TabIndex = 2
			Me.txtChAnsEvl2.Text = ""
			'
			'txtChAnsEvl3
			'
			Me.txtChAnsEvl3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
							Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.txtChAnsEvl3.Location = New System.Drawing.Point(16, 80)
			Me.txtChAnsEvl3.Name = "txtChAnsEvl3"
			Me.txtChAnsEvl3.Size = New System.Drawing.Size(128, 21)
			Me.txtChAnsEvl3.TabIndex = 3
			Me.txtChAnsEvl3.Text = ""
			'
			'Label29
			'
			Me.Label29.Location = New System.Drawing.Point(0, 80)
			Me.Label29.Name = "Label29"
			Me.Label29.Size = New System.Drawing.Size(16, 21)
			Me.Label29.TabIndex = 9
			Me.Label29.Text = "3:"
			Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleRight
			'
			'txtChAnsEvl6
			'
			Me.txtChAnsEvl6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
							Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.txtChAnsEvl6.Location = New System.Drawing.Point(16, 160)
			Me.txtChAnsEvl6.Name = "txtChAnsEvl6"
			Me.txtChAnsEvl6.Size = New System.Drawing.Size(128, 21)
			Me.txtChAnsEvl6.TabIndex = 6
			Me.txtChAnsEvl6.Text = ""
			'
			'Label30
			'
			Me.Label30.Location = New System.Drawing.Point(0, 160)
			Me.Label30.Name = "Label30"
			Me.Label30.Size = New System.Drawing.Size(16, 21)
			Me.Label30.TabIndex = 12
			Me.Label30.Text = "6:"
			Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleRight
			'
			'Label31
			'
			Me.Label31.Location = New System.Drawing.Point(0, 104)
			Me.Label31.Name = "Label31"
			Me.Label31.Size = New System.Drawing.Size(16, 21)
			Me.Label31.TabIndex = 10
			Me.Label31.Text = "4:"
			Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleRight
			'
			'txtChAnsEvl4
			'
			Me.txtChAnsEvl4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
							Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.txtChAnsEvl4.Location = New System.Drawing.Point(16, 104)
			Me.txtChAnsEvl4.Name = "txtChAnsEvl4"
			Me.txtChAnsEvl4.Size = New System.Drawing.Size(128, 21)
			Me.txtChAnsEvl4.TabIndex = 4
			Me.txtChAnsEvl4.Text = ""
			'
			'txtChAnsEvl5
			'
			Me.txtChAnsEvl5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
							Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.txtChAnsEvl5.Location = New System.Drawing.Point(16, 136)
			Me.txtChAnsEvl5.Name = "txtChAnsEvl5"
			Me.txtChAnsEvl5.Size = New System.Drawing.Size(128, 21)
			Me.txtChAnsEvl5.TabIndex = 5
			Me.txtChAnsEvl5.Text = ""
			'
			'Label32
			'
			Me.Label32.Location = New System.Drawing.Point(0, 136)
			Me.Label32.Name = "Label32"
			Me.Label32.Size = New System.Drawing.Size(16, 21)
			Me.Label32.TabIndex = 11
			Me.Label32.Text = "5:"
			Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleRight
			'
			'pnlTextEvl
			'
			Me.pnlTextEvl.Controls.Add(Me.Label24)
			Me.pnlTextEvl.Location = New System.Drawing.Point(512, 288)
			Me.pnlTextEvl.Name = "pnlTextEvl"
			Me.pnlTextEvl.Size = New System.Drawing.Size(296, 88)
			Me.pnlTextEvl.TabIndex = 3
			'
			'Label24
			'
			Me.Label24.Dock = System.Windows.Forms.DockStyle.Fill
			Me.Label24.Location = New System.Drawing.Point(0, 0)
			Me.Label24.Name = "Label24"
			Me.Label24.Size = New System.Drawing.Size(296, 88)
			Me.Label24.TabIndex = 0
			Me.Label24.Text = "(Keine Optionen festzulegen)"
			Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
			'
			'Label33
			'
			Me.Label33.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.Label33.Location = New System.Drawing.Point(280, 0)
			Me.Label33.Name = "Label33"
			Me.Label33.Size = New System.Drawing.Size(88, 16)
			Me.Label33.TabIndex = 5
			Me.Label33.Text = "Auswahl:"
			Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
			'
			'CommLine1
			'
			Me.CommLine1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.CommLine1.LinePosition = SolbeLio.CommTeaching.GUIExtensions.CommLine.LinePositionConstants.Top
			Me.CommLine1.Location = New System.Drawing.Point(336, 0)
			Me.CommLine1.Name = "CommLine1"
			Me.CommLine1.Size = New System.Drawing.Size(168, 16)
			Me.CommLine1.TabIndex = 6
			Me.CommLine1.TabStop = False
			Me.CommLine1.Text = "CommLine1"
			'
			'Quest
			'
			Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
			Me.ClientSize = New System.Drawing.Size(1266, 384)
			Me.Controls.Add(Me.pnlText)
			Me.Controls.Add(Me.pnlRadio)
			Me.Controls.Add(Me.pnlCheck)
			Me.Controls.Add(Me.pnlRadioEvl)
			Me.Controls.Add(Me.pnlCheckEvl)
			Me.Controls.Add(Me.pnlTextEvl)
			Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
			Me.Name = "Quest"
			Me.Controls.SetChildIndex(Me.pnlTextEvl, 0)
			Me.Controls.SetChildIndex(Me.pnlCheckEvl, 0)
			Me.Controls.SetChildIndex(Me.pnlRadioEvl, 0)
			Me.Controls.SetChildIndex(Me.pnlCheck, 0)
			Me.Controls.SetChildIndex(Me.pnlRadio, 0)
			Me.Controls.SetChildIndex(Me.pnlText, 0)
			Me.Controls.SetChildIndex(Me.MainForm, 0)
			Me.MainForm.ResumeLayout(False)
			Me.tlbFmtPan.ResumeLayout(False)
			Me.pnlCheck.ResumeLayout(False)
			Me.pnlText.ResumeLayout(False)
			Me.pnlProp.ResumeLayout(False)
			Me.pnlRadio.ResumeLayout(False)
			Me.CommFrame1.ResumeLayout(False)
			Me.Panel3.ResumeLayout(False)
			Me.pnlRadioEvl.ResumeLayout(False)
			Me.pnlCheckEvl.ResumeLayout(False)
			Me.pnlTextEvl.ResumeLayout(False)
			Me.ResumeLayout(False)

		End Sub
		#End Region 
	End Class

End Namespace
