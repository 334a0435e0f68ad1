Namespace CommLearning.Student
    Partial Friend Class PlayerForm
        Inherits SolbeLio.CommTeaching.GUIExtensions.IconForm

    'Form overrides dispose to clean up the component list.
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents tc As Crownwood.Magic.Controls.TabControl
    Friend WithEvents tc_tpLektionen As Crownwood.Magic.Controls.TabPage
    Friend WithEvents tc_tpLernen As Crownwood.Magic.Controls.TabPage
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents tc_tpProblem As Crownwood.Magic.Controls.TabPage
    Friend WithEvents CommFrame1 As CommTeaching.GUIExtensions.CommFrame
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents HelpControl1 As Global.SolbeLio.CommTeaching.GUIExtensions.HelpControl
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents tvUnits As Global.SolbeLio.CommTeaching.GUIExtensions.TreeListView
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents brow As SolbeLio.CommTeaching.GUIExtensions.Browser.HTMLControl
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(PlayerForm))
        Me.tc = New Crownwood.Magic.Controls.TabControl
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.tc_tpLektionen = New Crownwood.Magic.Controls.TabPage
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Button1 = New System.Windows.Forms.Button
        Me.HelpControl1 = New SolbeLio.CommTeaching.GUIExtensions.HelpControl
        Me.Label1 = New System.Windows.Forms.Label
        Me.CommFrame1 = New CommTeaching.GUIExtensions.CommFrame
        Me.tvUnits = New Global.SolbeLio.CommTeaching.GUIExtensions.TreeListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.tc_tpLernen = New Crownwood.Magic.Controls.TabPage
        Me.brow = New SolbeLio.CommTeaching.GUIExtensions.Browser.HTMLControl
        Me.tc_tpProblem = New Crownwood.Magic.Controls.TabPage
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.tc.SuspendLayout()
        Me.tc_tpLektionen.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.CommFrame1.SuspendLayout()
        CType(Me.brow, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tc
        '
        Me.tc.Appearance = Crownwood.Magic.Controls.TabControl.VisualAppearance.MultiDocument
        Me.tc.ControlBottomOffset = 4
        Me.tc.ControlLeftOffset = 4
        Me.tc.ControlRightOffset = 4
        Me.tc.ControlTopOffset = 4
        Me.tc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tc.ForeColor = System.Drawing.Color.Black
        Me.tc.IDEPixelArea = True
        Me.tc.IDEPixelBorder = False
        Me.tc.ImageList = Me.ImageList2
        Me.tc.Location = New System.Drawing.Point(0, 0)
        Me.tc.Name = "tc"
        Me.tc.SelectedIndex = 0
        Me.tc.SelectedTab = Me.tc_tpLektionen
        Me.tc.ShowArrows = False
        Me.tc.ShowClose = False
        Me.tc.Size = New System.Drawing.Size(657, 467)
        Me.tc.TabIndex = 0
        Me.tc.TabPages.AddRange(New Crownwood.Magic.Controls.TabPage() {Me.tc_tpLektionen, Me.tc_tpLernen, Me.tc_tpProblem})
        Me.tc.TextColor = System.Drawing.Color.Black
        Me.tc.TextInactiveColor = System.Drawing.Color.Gray
        '
        'ImageList2
        '
        Me.ImageList2.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList2.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        '
        'tc_tpLektionen
        '
        Me.tc_tpLektionen.Controls.Add(Me.Panel2)
        Me.tc_tpLektionen.ImageIndex = 0
        Me.tc_tpLektionen.Location = New System.Drawing.Point(4, 31)
        Me.tc_tpLektionen.Name = "tc_tpLektionen"
        Me.tc_tpLektionen.Size = New System.Drawing.Size(649, 432)
        Me.tc_tpLektionen.TabIndex = 0
        Me.tc_tpLektionen.Title = "Auswahl"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Button1)
        Me.Panel2.Controls.Add(Me.HelpControl1)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Controls.Add(Me.CommFrame1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(649, 432)
        Me.Panel2.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button1.Location = New System.Drawing.Point(560, 408)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 24)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "Lernen"
        '
        'HelpControl1
        '
        Me.HelpControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.HelpControl1.Location = New System.Drawing.Point(0, 408)
        Me.HelpControl1.Name = "HelpControl1"
        Me.HelpControl1.Size = New System.Drawing.Size(24, 24)
        Me.HelpControl1.TabIndex = 2
        Me.HelpControl1.Text = "HelpControl1"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(152, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Verfügbare Lektionen:"
        '
        'CommFrame1
        '
        Me.CommFrame1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CommFrame1.Controls.Add(Me.tvUnits)
        Me.CommFrame1.DockPadding.All = 1
        Me.CommFrame1.Location = New System.Drawing.Point(0, 16)
        Me.CommFrame1.Name = "CommFrame1"
        Me.CommFrame1.Size = New System.Drawing.Size(648, 384)
        Me.CommFrame1.TabIndex = 1
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'tvUnits
        '
        Me.tvUnits.AllowLabelEdit = False
        Me.tvUnits.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tvUnits.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader3, Me.ColumnHeader2})
        Me.tvUnits.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvUnits.ExpandMethod = Global.SolbeLio.CommTeaching.GUIExtensions.TreeListViewExpandMethod.ExpandItemOnDoubleClick
        Me.tvUnits.FullRowSelect = True
        Me.tvUnits.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.tvUnits.HideSelection = False
        Me.tvUnits.Location = New System.Drawing.Point(1, 1)
        Me.tvUnits.Name = "tvUnits"
        Me.tvUnits.SelectedItem = Nothing
        Me.tvUnits.Size = New System.Drawing.Size(646, 382)
        Me.tvUnits.SmallImageList = Me.ImageList1
        Me.tvUnits.TabIndex = 0
        Me.tvUnits.TimeOutChoice = SolbeLio.CommTeaching.GUIExtensions.TreeListViewTimeOut.No
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Lektion"
        Me.ColumnHeader1.Width = 250
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Beschreibung"
        Me.ColumnHeader3.Width = 270
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Mein Fortschritt"
        Me.ColumnHeader2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader2.Width = 120
        '
        'tc_tpLernen
        '
        Me.tc_tpLernen.Control = Me.brow
        Me.tc_tpLernen.ImageIndex = 1
        Me.tc_tpLernen.Location = New System.Drawing.Point(4, 31)
        Me.tc_tpLernen.Name = "tc_tpLernen"
        Me.tc_tpLernen.Selected = False
        Me.tc_tpLernen.Size = New System.Drawing.Size(649, 432)
        Me.tc_tpLernen.TabIndex = 1
        Me.tc_tpLernen.Title = "Lernen"
        '
        'brow
        '
        Me.brow.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.brow.ContainingControl = Me
        Me.brow.Enabled = True
        Me.brow.Location = New System.Drawing.Point(4, 31)
        Me.brow.OcxState = CType(resources.GetObject("brow.OcxState"), System.Windows.Forms.AxHost.State)
        Me.brow.Size = New System.Drawing.Size(649, 432)
        Me.brow.TabIndex = 5
        '
        'tc_tpProblem
        '
        Me.tc_tpProblem.ImageIndex = 2
        Me.tc_tpProblem.Location = New System.Drawing.Point(4, 31)
        Me.tc_tpProblem.Name = "tc_tpProblem"
        Me.tc_tpProblem.Selected = False
        Me.tc_tpProblem.Size = New System.Drawing.Size(649, 432)
        Me.tc_tpProblem.TabIndex = 2
        Me.tc_tpProblem.Title = "Problemzentrale"
        '
        'PlayerForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(657, 467)
        Me.Controls.Add(Me.tc)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "PlayerForm"
        Me.Text = "E-Learning"
        Me.tc.ResumeLayout(False)
        Me.tc_tpLektionen.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.CommFrame1.ResumeLayout(False)
        CType(Me.brow, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
