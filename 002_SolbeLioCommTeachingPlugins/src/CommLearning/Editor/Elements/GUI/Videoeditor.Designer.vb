Namespace CommLearning.Editor.Elements.GUI
Partial Class Videoeditor
    Inherits SolbeLio.CommTeaching.Docking.DockChild

    'dispose overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolBar2 As System.Windows.Forms.ToolBar
    Friend WithEvents delBut As System.Windows.Forms.ToolBarButton
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents areaBut As System.Windows.Forms.ToolBarButton
    Friend WithEvents textboxBut As System.Windows.Forms.ToolBarButton
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents SelfPaintedControl1 As SolbeLio.CommTeaching.Extensions.Windows.SelfPaintedControl
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents StopBut As System.Windows.Forms.ToolBarButton
    Friend WithEvents lblText As System.Windows.Forms.TextBox
    Friend WithEvents RecBut As System.Windows.Forms.ToolBarButton
    Friend WithEvents InsertBut As System.Windows.Forms.ToolBarButton
    Friend WithEvents RemoveBut As System.Windows.Forms.ToolBarButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents clickBut As System.Windows.Forms.Button
    Friend WithEvents clickCbo As System.Windows.Forms.ComboBox
    Friend WithEvents deselCombo As System.Windows.Forms.ComboBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents PreviewBut As System.Windows.Forms.ToolBarButton
    Friend WithEvents PlaySlow As System.Windows.Forms.ToolBarButton
    Friend WithEvents FullscreenBut As System.Windows.Forms.ToolBarButton
    Friend WithEvents deselBut As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents OpenBut As System.Windows.Forms.ToolBarButton
    Friend WithEvents selBut As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents selCombo As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents fontBut As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents fontlabel As System.Windows.Forms.Label
    Friend WithEvents SaveBut As System.Windows.Forms.ToolBarButton
    Friend WithEvents backgroundCol As System.Windows.Forms.Panel
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents foregroundCol As System.Windows.Forms.Panel
    Friend WithEvents Sep5 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Splitter1 As SolbeLio.CommTeaching.GUIExtensions.CoolSplitter
    Friend WithEvents RealSaveBut As System.Windows.Forms.ToolBarButton
    Friend WithEvents HelpControl2 As SolbeLio.CommTeaching.GUIExtensions.HelpControl
    Friend WithEvents alignBut As System.Windows.Forms.ToolBarButton
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents FastPlayBut As System.Windows.Forms.ToolBarButton
    Friend WithEvents CommLine3 As SolbeLio.CommTeaching.GUIExtensions.CommLine
    Friend WithEvents foreBut As System.Windows.Forms.Button
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents CommLine1 As SolbeLio.CommTeaching.GUIExtensions.CommLine
    Friend WithEvents CommLine2 As SolbeLio.CommTeaching.GUIExtensions.CommLine
    Friend WithEvents PictureBox1 As SolbeLio.CommTeaching.Extensions.Windows.SelfPaintedControl
    Friend WithEvents linewidth As SolbeLio.CommTeaching.GUIExtensions.NumericUpDown
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents sep1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents sep2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Sep4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents backBut As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents sep3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents rectBut As System.Windows.Forms.ToolBarButton
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents PlayBut As System.Windows.Forms.ToolBarButton
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents mousebut As System.Windows.Forms.ToolBarButton
    Friend WithEvents buttonBut As System.Windows.Forms.ToolBarButton
    Friend WithEvents checkBut As System.Windows.Forms.ToolBarButton
    Friend WithEvents optionBut As System.Windows.Forms.ToolBarButton
    Friend WithEvents lineBut As System.Windows.Forms.ToolBarButton
    Friend WithEvents circleBut As System.Windows.Forms.ToolBarButton
    Friend WithEvents textBut As System.Windows.Forms.ToolBarButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Videoeditor))
        Me.PictureBox1 = New SolbeLio.CommTeaching.Extensions.Windows.SelfPaintedControl
        Me.selCombo = New System.Windows.Forms.ComboBox
        Me.deselCombo = New System.Windows.Forms.ComboBox
        Me.clickCbo = New System.Windows.Forms.ComboBox
        Me.selBut = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.deselBut = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.clickBut = New System.Windows.Forms.Button
        Me.lblText = New System.Windows.Forms.TextBox
        Me.linewidth = New SolbeLio.CommTeaching.GUIExtensions.NumericUpDown
        Me.foreBut = New System.Windows.Forms.Button
        Me.foregroundCol = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.mousebut = New System.Windows.Forms.ToolBarButton
        Me.alignBut = New System.Windows.Forms.ToolBarButton
        Me.sep1 = New System.Windows.Forms.ToolBarButton
        Me.areaBut = New System.Windows.Forms.ToolBarButton
        Me.buttonBut = New System.Windows.Forms.ToolBarButton
        Me.checkBut = New System.Windows.Forms.ToolBarButton
        Me.optionBut = New System.Windows.Forms.ToolBarButton
        Me.textboxBut = New System.Windows.Forms.ToolBarButton
        Me.sep2 = New System.Windows.Forms.ToolBarButton
        Me.lineBut = New System.Windows.Forms.ToolBarButton
        Me.circleBut = New System.Windows.Forms.ToolBarButton
        Me.textBut = New System.Windows.Forms.ToolBarButton
        Me.rectBut = New System.Windows.Forms.ToolBarButton
        Me.sep3 = New System.Windows.Forms.ToolBarButton
        Me.delBut = New System.Windows.Forms.ToolBarButton
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Label2 = New System.Windows.Forms.Label
        Me.backBut = New System.Windows.Forms.Button
        Me.backgroundCol = New System.Windows.Forms.Panel
        Me.Label3 = New System.Windows.Forms.Label
        Me.fontlabel = New System.Windows.Forms.Label
        Me.fontBut = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.SelfPaintedControl1 = New SolbeLio.CommTeaching.Extensions.Windows.SelfPaintedControl
        Me.FontDialog1 = New System.Windows.Forms.FontDialog
        Me.ToolBar2 = New System.Windows.Forms.ToolBar
        Me.RecBut = New System.Windows.Forms.ToolBarButton
        Me.PlayBut = New System.Windows.Forms.ToolBarButton
        Me.StopBut = New System.Windows.Forms.ToolBarButton
        Me.InsertBut = New System.Windows.Forms.ToolBarButton
        Me.RemoveBut = New System.Windows.Forms.ToolBarButton
        Me.Sep5 = New System.Windows.Forms.ToolBarButton
        Me.PreviewBut = New System.Windows.Forms.ToolBarButton
        Me.PlaySlow = New System.Windows.Forms.ToolBarButton
        Me.FastPlayBut = New System.Windows.Forms.ToolBarButton
        Me.FullscreenBut = New System.Windows.Forms.ToolBarButton
        Me.Sep4 = New System.Windows.Forms.ToolBarButton
        Me.OpenBut = New System.Windows.Forms.ToolBarButton
        Me.SaveBut = New System.Windows.Forms.ToolBarButton
        Me.RealSaveBut = New System.Windows.Forms.ToolBarButton
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.CommLine3 = New SolbeLio.CommTeaching.GUIExtensions.CommLine
        Me.CommLine2 = New SolbeLio.CommTeaching.GUIExtensions.CommLine
        Me.CommLine1 = New SolbeLio.CommTeaching.GUIExtensions.CommLine
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.HelpControl2 = New SolbeLio.CommTeaching.GUIExtensions.HelpControl
        Me.Label10 = New System.Windows.Forms.Label
        Me.Splitter1 = New SolbeLio.CommTeaching.GUIExtensions.CoolSplitter
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.MainForm.SuspendLayout()
        CType(Me.linewidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainForm
        '
        Me.MainForm.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MainForm.Controls.Add(Me.Panel4)
        Me.MainForm.Controls.Add(Me.Splitter1)
        Me.MainForm.Controls.Add(Me.Panel3)
        Me.MainForm.Name = "MainForm"
        Me.MainForm.Size = New System.Drawing.Size(776, 576)
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(516, 547)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'selCombo
        '
        Me.selCombo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.selCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.selCombo.Enabled = False
        Me.selCombo.Items.AddRange(New Object() {"(Keine Aktion)", "Ballon zeigen", "Überprüfung", "Gehe zu Lektion", "Assistententext setzen", "Video fortsetzen"})
        Me.selCombo.Location = New System.Drawing.Point(88, 424)
        Me.selCombo.Name = "selCombo"
        Me.selCombo.Size = New System.Drawing.Size(72, 21)
        Me.selCombo.TabIndex = 20
        '
        'deselCombo
        '
        Me.deselCombo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.deselCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.deselCombo.Enabled = False
        Me.deselCombo.Items.AddRange(New Object() {"(Keine Aktion)", "Ballon zeigen", "Überprüfung", "Gehe zu Lektion", "Assistententext setzen", "Video fortsetzen"})
        Me.deselCombo.Location = New System.Drawing.Point(88, 452)
        Me.deselCombo.Name = "deselCombo"
        Me.deselCombo.Size = New System.Drawing.Size(72, 21)
        Me.deselCombo.TabIndex = 23
        '
        'clickCbo
        '
        Me.clickCbo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.clickCbo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.clickCbo.Enabled = False
        Me.clickCbo.Items.AddRange(New Object() {"(Keine Aktion)", "Ballon zeigen", "Überprüfung", "Gehe zu Lektion", "Assistententext setzen", "Video fortsetzen"})
        Me.clickCbo.Location = New System.Drawing.Point(88, 480)
        Me.clickCbo.Name = "clickCbo"
        Me.clickCbo.Size = New System.Drawing.Size(72, 21)
        Me.clickCbo.TabIndex = 26
        '
        'selBut
        '
        Me.selBut.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.selBut.Enabled = False
        Me.selBut.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.selBut.Location = New System.Drawing.Point(168, 424)
        Me.selBut.Name = "selBut"
        Me.selBut.Size = New System.Drawing.Size(24, 20)
        Me.selBut.TabIndex = 21
        Me.selBut.Text = "..."
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 424)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 23)
        Me.Label4.TabIndex = 19
        Me.Label4.Text = "Auswählen:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'deselBut
        '
        Me.deselBut.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.deselBut.Enabled = False
        Me.deselBut.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.deselBut.Location = New System.Drawing.Point(168, 452)
        Me.deselBut.Name = "deselBut"
        Me.deselBut.Size = New System.Drawing.Size(24, 19)
        Me.deselBut.TabIndex = 24
        Me.deselBut.Text = "..."
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 448)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 30)
        Me.Label6.TabIndex = 22
        Me.Label6.Text = "Nicht mehr ausgewählt:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(16, 480)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(64, 22)
        Me.Label7.TabIndex = 25
        Me.Label7.Text = "Klicken:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'clickBut
        '
        Me.clickBut.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.clickBut.Enabled = False
        Me.clickBut.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.clickBut.Location = New System.Drawing.Point(168, 480)
        Me.clickBut.Name = "clickBut"
        Me.clickBut.Size = New System.Drawing.Size(24, 19)
        Me.clickBut.TabIndex = 27
        Me.clickBut.Text = "..."
        '
        'lblText
        '
        Me.lblText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblText.Enabled = False
        Me.lblText.Location = New System.Drawing.Point(8, 344)
        Me.lblText.Multiline = True
        Me.lblText.Name = "lblText"
        Me.lblText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.lblText.Size = New System.Drawing.Size(184, 48)
        Me.lblText.TabIndex = 16
        Me.lblText.Text = "-"
        '
        'linewidth
        '
        Me.linewidth.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.linewidth.Enabled = False
        Me.linewidth.Increment = New Decimal(New Integer() {1, 0, 0, 0})
        Me.linewidth.Location = New System.Drawing.Point(8, 296)
        Me.linewidth.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.linewidth.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.linewidth.Name = "linewidth"
        Me.linewidth.Size = New System.Drawing.Size(184, 20)
        Me.linewidth.TabIndex = 14
        Me.linewidth.TextAfter = Nothing
        Me.linewidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.linewidth.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'foreBut
        '
        Me.foreBut.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.foreBut.Enabled = False
        Me.foreBut.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.foreBut.Location = New System.Drawing.Point(168, 176)
        Me.foreBut.Name = "foreBut"
        Me.foreBut.Size = New System.Drawing.Size(24, 23)
        Me.foreBut.TabIndex = 6
        Me.foreBut.Text = "..."
        '
        'foregroundCol
        '
        Me.foregroundCol.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.foregroundCol.BackColor = System.Drawing.Color.Black
        Me.foregroundCol.Location = New System.Drawing.Point(8, 176)
        Me.foregroundCol.Name = "foregroundCol"
        Me.foregroundCol.Size = New System.Drawing.Size(152, 23)
        Me.foregroundCol.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 160)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(160, 16)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Vordergrund/Linienfarbe:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.ToolBar1)
        Me.Panel1.Location = New System.Drawing.Point(8, 96)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(184, 56)
        Me.Panel1.TabIndex = 0
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.mousebut, Me.alignBut, Me.sep1, Me.areaBut, Me.buttonBut, Me.checkBut, Me.optionBut, Me.textboxBut, Me.sep2, Me.lineBut, Me.circleBut, Me.textBut, Me.rectBut, Me.sep3, Me.delBut})
        Me.ToolBar1.Divider = False
        Me.ToolBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.ImageList1
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(184, 70)
        Me.ToolBar1.TabIndex = 0
        '
        'mousebut
        '
        Me.mousebut.ImageIndex = 8
        Me.mousebut.Pushed = True
        Me.mousebut.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.mousebut.ToolTipText = "Markierzeiger"
        '
        'alignBut
        '
        Me.alignBut.ImageIndex = 23
        Me.alignBut.Pushed = True
        Me.alignBut.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.alignBut.ToolTipText = "Objekte am Raster ausrichten"
        '
        'sep1
        '
        Me.sep1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'areaBut
        '
        Me.areaBut.ImageIndex = 10
        Me.areaBut.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.areaBut.ToolTipText = "Klick- Fläche zeichnen"
        '
        'buttonBut
        '
        Me.buttonBut.ImageIndex = 0
        Me.buttonBut.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.buttonBut.ToolTipText = "Schaltfläche zeichnen"
        '
        'checkBut
        '
        Me.checkBut.ImageIndex = 1
        Me.checkBut.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.checkBut.ToolTipText = "Check- Schaltfläche zeichnen"
        '
        'optionBut
        '
        Me.optionBut.ImageIndex = 2
        Me.optionBut.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.optionBut.ToolTipText = "Optionsfeld zeichnen"
        '
        'textboxBut
        '
        Me.textboxBut.ImageIndex = 9
        Me.textboxBut.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.textboxBut.ToolTipText = "Textfeld zeichnen"
        '
        'sep2
        '
        Me.sep2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'lineBut
        '
        Me.lineBut.ImageIndex = 4
        Me.lineBut.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.lineBut.ToolTipText = "Linie zeichnen"
        '
        'circleBut
        '
        Me.circleBut.ImageIndex = 5
        Me.circleBut.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.circleBut.ToolTipText = "Ellipse/Kreis zeichnen"
        '
        'textBut
        '
        Me.textBut.ImageIndex = 6
        Me.textBut.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.textBut.ToolTipText = "Text eintragen"
        '
        'rectBut
        '
        Me.rectBut.ImageIndex = 7
        Me.rectBut.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.rectBut.ToolTipText = "Rechteck zeigen"
        '
        'sep3
        '
        Me.sep3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'delBut
        '
        Me.delBut.ImageIndex = 11
        Me.delBut.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.delBut.ToolTipText = "Objekt löschen"
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 200)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(160, 16)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Hintergrundfarbe:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'backBut
        '
        Me.backBut.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.backBut.Enabled = False
        Me.backBut.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.backBut.Location = New System.Drawing.Point(168, 216)
        Me.backBut.Name = "backBut"
        Me.backBut.Size = New System.Drawing.Size(24, 23)
        Me.backBut.TabIndex = 9
        Me.backBut.Text = "..."
        '
        'backgroundCol
        '
        Me.backgroundCol.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.backgroundCol.BackColor = System.Drawing.Color.White
        Me.backgroundCol.Location = New System.Drawing.Point(8, 216)
        Me.backgroundCol.Name = "backgroundCol"
        Me.backgroundCol.Size = New System.Drawing.Size(152, 23)
        Me.backgroundCol.TabIndex = 8
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 240)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(160, 16)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Schriftart:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'fontlabel
        '
        Me.fontlabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fontlabel.BackColor = System.Drawing.Color.White
        Me.fontlabel.Location = New System.Drawing.Point(8, 256)
        Me.fontlabel.Name = "fontlabel"
        Me.fontlabel.Size = New System.Drawing.Size(152, 22)
        Me.fontlabel.TabIndex = 11
        Me.fontlabel.Text = "Tahoma"
        Me.fontlabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'fontBut
        '
        Me.fontBut.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fontBut.Enabled = False
        Me.fontBut.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.fontBut.Location = New System.Drawing.Point(168, 256)
        Me.fontBut.Name = "fontBut"
        Me.fontBut.Size = New System.Drawing.Size(24, 22)
        Me.fontBut.TabIndex = 12
        Me.fontBut.Text = "..."
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 280)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(160, 16)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Liniendicke:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 328)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(160, 16)
        Me.Label9.TabIndex = 15
        Me.Label9.Text = "Text:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ColorDialog1
        '
        Me.ColorDialog1.AnyColor = True
        Me.ColorDialog1.FullOpen = True
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "Aufnahme läuft..."
        '
        'SelfPaintedControl1
        '
        Me.SelfPaintedControl1.BackColor = System.Drawing.Color.Silver
        Me.SelfPaintedControl1.Location = New System.Drawing.Point(0, 0)
        Me.SelfPaintedControl1.Name = "SelfPaintedControl1"
        Me.SelfPaintedControl1.Size = New System.Drawing.Size(516, 547)
        Me.SelfPaintedControl1.TabIndex = 1
        Me.SelfPaintedControl1.TabStop = False
        Me.SelfPaintedControl1.UseDoubleBuffer = True
        '
        'ToolBar2
        '
        Me.ToolBar2.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar2.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.RecBut, Me.PlayBut, Me.StopBut, Me.InsertBut, Me.RemoveBut, Me.Sep5, Me.PreviewBut, Me.PlaySlow, Me.FastPlayBut, Me.FullscreenBut, Me.Sep4, Me.OpenBut, Me.SaveBut, Me.RealSaveBut})
        Me.ToolBar2.Divider = False
        Me.ToolBar2.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolBar2.DropDownArrows = True
        Me.ToolBar2.ImageList = Me.ImageList1
        Me.ToolBar2.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar2.Name = "ToolBar2"
        Me.ToolBar2.ShowToolTips = True
        Me.ToolBar2.Size = New System.Drawing.Size(184, 70)
        Me.ToolBar2.TabIndex = 0
        '
        'RecBut
        '
        Me.RecBut.ImageIndex = 14
        Me.RecBut.ToolTipText = "Aufnahme starten"
        '
        'PlayBut
        '
        Me.PlayBut.ImageIndex = 12
        Me.PlayBut.ToolTipText = "Wiedergabe starten."
        '
        'StopBut
        '
        Me.StopBut.Enabled = False
        Me.StopBut.ImageIndex = 13
        Me.StopBut.ToolTipText = "Aufnahme/Wiedergabe stoppen"
        '
        'InsertBut
        '
        Me.InsertBut.Enabled = False
        Me.InsertBut.ImageIndex = 15
        Me.InsertBut.ToolTipText = "Neuen Haltepunkt hinzufügen"
        '
        'RemoveBut
        '
        Me.RemoveBut.Enabled = False
        Me.RemoveBut.ImageIndex = 16
        Me.RemoveBut.ToolTipText = "Aktuellen Haltepunkt entfernen."
        '
        'Sep5
        '
        Me.Sep5.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'PreviewBut
        '
        Me.PreviewBut.ImageIndex = 17
        Me.PreviewBut.ToolTipText = "Video als Vorschau abspielen (Video erscheint wie später im E-Learning)"
        '
        'PlaySlow
        '
        Me.PlaySlow.ImageIndex = 18
        Me.PlaySlow.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.PlaySlow.ToolTipText = "Langsame Wiedergabe (ein Viertel der normalen Geschwindigkeit)"
        '
        'FastPlayBut
        '
        Me.FastPlayBut.ImageIndex = 24
        Me.FastPlayBut.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.FastPlayBut.ToolTipText = "Schnelles Abspielen"
        '
        'FullscreenBut
        '
        Me.FullscreenBut.ImageIndex = 19
        Me.FullscreenBut.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.FullscreenBut.ToolTipText = "In den Vollbildmodus wechseln"
        '
        'Sep4
        '
        Me.Sep4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'OpenBut
        '
        Me.OpenBut.ImageIndex = 21
        Me.OpenBut.ToolTipText = "Aus Datei importieren..."
        '
        'SaveBut
        '
        Me.SaveBut.ImageIndex = 22
        Me.SaveBut.ToolTipText = "In Datei exportieren..."
        '
        'RealSaveBut
        '
        Me.RealSaveBut.ImageIndex = 20
        Me.RealSaveBut.ToolTipText = "Änderungen speichern"
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.Add(Me.ToolBar2)
        Me.Panel2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel2.Location = New System.Drawing.Point(8, 16)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(184, 56)
        Me.Panel2.TabIndex = 0
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.CommLine3)
        Me.Panel3.Controls.Add(Me.CommLine2)
        Me.Panel3.Controls.Add(Me.CommLine1)
        Me.Panel3.Controls.Add(Me.Label11)
        Me.Panel3.Controls.Add(Me.Label8)
        Me.Panel3.Controls.Add(Me.Button1)
        Me.Panel3.Controls.Add(Me.HelpControl2)
        Me.Panel3.Controls.Add(Me.Panel2)
        Me.Panel3.Controls.Add(Me.lblText)
        Me.Panel3.Controls.Add(Me.Label3)
        Me.Panel3.Controls.Add(Me.Label9)
        Me.Panel3.Controls.Add(Me.Label2)
        Me.Panel3.Controls.Add(Me.backBut)
        Me.Panel3.Controls.Add(Me.linewidth)
        Me.Panel3.Controls.Add(Me.backgroundCol)
        Me.Panel3.Controls.Add(Me.foreBut)
        Me.Panel3.Controls.Add(Me.foregroundCol)
        Me.Panel3.Controls.Add(Me.fontlabel)
        Me.Panel3.Controls.Add(Me.fontBut)
        Me.Panel3.Controls.Add(Me.Label1)
        Me.Panel3.Controls.Add(Me.Panel1)
        Me.Panel3.Controls.Add(Me.Label5)
        Me.Panel3.Controls.Add(Me.Label10)
        Me.Panel3.Controls.Add(Me.clickCbo)
        Me.Panel3.Controls.Add(Me.deselCombo)
        Me.Panel3.Controls.Add(Me.selCombo)
        Me.Panel3.Controls.Add(Me.selBut)
        Me.Panel3.Controls.Add(Me.Label4)
        Me.Panel3.Controls.Add(Me.deselBut)
        Me.Panel3.Controls.Add(Me.Label6)
        Me.Panel3.Controls.Add(Me.Label7)
        Me.Panel3.Controls.Add(Me.clickBut)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel3.Location = New System.Drawing.Point(584, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(192, 576)
        Me.Panel3.TabIndex = 2
        '
        'CommLine3
        '
        Me.CommLine3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CommLine3.LinePosition = SolbeLio.CommTeaching.GUIExtensions.CommLine.LinePositionConstants.BottomLeft
        Me.CommLine3.Location = New System.Drawing.Point(72, 400)
        Me.CommLine3.Name = "CommLine3"
        Me.CommLine3.Size = New System.Drawing.Size(120, 16)
        Me.CommLine3.TabIndex = 18
        Me.CommLine3.TabStop = False
        Me.CommLine3.Text = "CommLine1"
        '
        'CommLine2
        '
        Me.CommLine2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CommLine2.LinePosition = SolbeLio.CommTeaching.GUIExtensions.CommLine.LinePositionConstants.BottomLeft
        Me.CommLine2.Location = New System.Drawing.Point(144, 80)
        Me.CommLine2.Name = "CommLine2"
        Me.CommLine2.Size = New System.Drawing.Size(48, 16)
        Me.CommLine2.TabIndex = 3
        Me.CommLine2.TabStop = False
        Me.CommLine2.Text = "CommLine1"
        '
        'CommLine1
        '
        Me.CommLine1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CommLine1.LinePosition = SolbeLio.CommTeaching.GUIExtensions.CommLine.LinePositionConstants.BottomLeft
        Me.CommLine1.Location = New System.Drawing.Point(128, 0)
        Me.CommLine1.Name = "CommLine1"
        Me.CommLine1.Size = New System.Drawing.Size(64, 16)
        Me.CommLine1.TabIndex = 1
        Me.CommLine1.TabStop = False
        Me.CommLine1.Text = "CommLine1"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(8, 400)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(64, 16)
        Me.Label11.TabIndex = 17
        Me.Label11.Text = "Ereignisse:"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(128, 16)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Aufnahme/Wiedergabe:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(96, 512)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(64, 24)
        Me.Button1.TabIndex = 28
        Me.Button1.Text = "Tutorial"
        '
        'HelpControl2
        '
        Me.HelpControl2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpControl2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpControl2.Location = New System.Drawing.Point(168, 512)
        Me.HelpControl2.Name = "HelpControl2"
        Me.HelpControl2.Size = New System.Drawing.Size(24, 24)
        Me.HelpControl2.TabIndex = 29
        Me.HelpControl2.Text = "HelpControl2"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(8, 80)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(136, 16)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "Einfügen und Modifizieren:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter1.Location = New System.Drawing.Point(580, 0)
        Me.Splitter1.MinExtra = 0
        Me.Splitter1.MinSize = 0
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(4, 576)
        Me.Splitter1.TabIndex = 1
        Me.Splitter1.TabStop = False
        '
        'Panel4
        '
        Me.Panel4.AutoScroll = True
        Me.Panel4.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Panel4.Controls.Add(Me.PictureBox1)
        Me.Panel4.Controls.Add(Me.SelfPaintedControl1)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(580, 576)
        Me.Panel4.TabIndex = 0
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.FileName = "doc1"
        '
        'Videoeditor
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(784, 576)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Videoeditor"
        Me.Text = "Screenrecorder"
        Me.MainForm.ResumeLayout(False)
        CType(Me.linewidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
