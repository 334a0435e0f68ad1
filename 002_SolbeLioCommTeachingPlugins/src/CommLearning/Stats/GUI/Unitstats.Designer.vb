Namespace CommLearning.Stats.GUI
    Partial Class Unitstats
        Inherits Docking.DockChild

        'Form overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not components Is Nothing Then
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
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Unitstats))
            Me.Panel1 = New System.Windows.Forms.Panel()
            Me.CommFrame2 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame()
            Me.ShiftTreeView1 = New SolbeLio.CommTeaching.GUIExtensions.ShiftTreeView()
            Me.Label6 = New System.Windows.Forms.Label()
            Me.HelpControl1 = New SolbeLio.CommTeaching.GUIExtensions.HelpControl()
            Me.Splitter1 = New SolbeLio.CommTeaching.GUIExtensions.CoolSplitter()
            Me.cmdPrint = New System.Windows.Forms.Button()
            Me.CommFrame1 = New System.Windows.Forms.Panel()
            Me.CommLine2 = New SolbeLio.CommTeaching.GUIExtensions.CommLine()
            Me.CommLine1 = New SolbeLio.CommTeaching.GUIExtensions.CommLine()
            Me.Label3 = New System.Windows.Forms.Label()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.Commfr = New SolbeLio.CommTeaching.GUIExtensions.CommFrame()
            Me.lvElements = New System.Windows.Forms.ListView()
            Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
            Me.CheckBox1 = New System.Windows.Forms.CheckBox()
            Me.CommFrame3 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame()
            Me.lvMembers = New System.Windows.Forms.ListView()
            Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
            Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
            Me.Label2 = New System.Windows.Forms.Label()
            Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
            Me.MainForm.SuspendLayout()
            Me.Panel1.SuspendLayout()
            Me.CommFrame2.SuspendLayout()
            Me.CommFrame1.SuspendLayout()
            Me.Commfr.SuspendLayout()
            Me.CommFrame3.SuspendLayout()
            Me.SuspendLayout()
            '
            'MainForm
            '
            Me.MainForm.Controls.Add(Me.CommFrame1)
            Me.MainForm.Controls.Add(Me.Splitter1)
            Me.MainForm.Controls.Add(Me.Panel1)
            Me.MainForm.Dock = System.Windows.Forms.DockStyle.Fill
            Me.MainForm.Name = "MainForm"
            Me.MainForm.Size = New System.Drawing.Size(589, 425)
            '
            'Panel1
            '
            Me.Panel1.Controls.Add(Me.CommFrame2)
            Me.Panel1.Controls.Add(Me.Label6)
            Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
            Me.Panel1.Location = New System.Drawing.Point(0, 0)
            Me.Panel1.Name = "Panel1"
            Me.Panel1.Size = New System.Drawing.Size(184, 425)
            Me.Panel1.TabIndex = 0
            '
            'CommFrame2
            '
            Me.CommFrame2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
            Me.CommFrame2.Controls.Add(Me.ShiftTreeView1)
            Me.CommFrame2.DockPadding.All = 1
            Me.CommFrame2.Location = New System.Drawing.Point(8, 24)
            Me.CommFrame2.Name = "CommFrame2"
            Me.CommFrame2.Size = New System.Drawing.Size(168, 392)
            Me.CommFrame2.TabIndex = 1
            Me.CommFrame2.Text = "CommFrame2"
            '
            'ShiftTreeView1
            '
            Me.ShiftTreeView1.AllowLabelEdit = True
            Me.ShiftTreeView1.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me.ShiftTreeView1.Dock = System.Windows.Forms.DockStyle.Fill
            Me.ShiftTreeView1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.ShiftTreeView1.ImageList = Me.ImageList1
            Me.ShiftTreeView1.LabelEdit = True
            Me.ShiftTreeView1.Location = New System.Drawing.Point(1, 1)
            Me.ShiftTreeView1.Name = "ShiftTreeView1"
            Me.ShiftTreeView1.Size = New System.Drawing.Size(166, 390)
            Me.ShiftTreeView1.TabIndex = 0
            '
            'Label6
            '
            Me.Label6.Location = New System.Drawing.Point(8, 8)
            Me.Label6.Name = "Label6"
            Me.Label6.Size = New System.Drawing.Size(152, 16)
            Me.Label6.TabIndex = 0
            Me.Label6.Text = "Statistik anzeigen über:"
            '
            'HelpControl1
            '
            Me.HelpControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.HelpControl1.Location = New System.Drawing.Point(8, 392)
            Me.HelpControl1.Name = "HelpControl1"
            Me.HelpControl1.Size = New System.Drawing.Size(24, 24)
            Me.HelpControl1.TabIndex = 3
            Me.HelpControl1.Text = "HelpControl1"
            '
            'Splitter1
            '
            Me.Splitter1.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(240, Byte), Integer))
            Me.Splitter1.Location = New System.Drawing.Point(184, 0)
            Me.Splitter1.Name = "Splitter1"
            Me.Splitter1.Size = New System.Drawing.Size(4, 425)
            Me.Splitter1.TabIndex = 1
            Me.Splitter1.TabStop = False
            '
            'cmdPrint
            '
            Me.cmdPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.cmdPrint.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.cmdPrint.Location = New System.Drawing.Point(304, 392)
            Me.cmdPrint.Name = "cmdPrint"
            Me.cmdPrint.Size = New System.Drawing.Size(88, 24)
            Me.cmdPrint.TabIndex = 1
            Me.cmdPrint.Text = "Vorschau..."
            '
            'CommFrame1
            '
            Me.CommFrame1.Controls.Add(Me.CommLine2)
            Me.CommFrame1.Controls.Add(Me.CommLine1)
            Me.CommFrame1.Controls.Add(Me.Label3)
            Me.CommFrame1.Controls.Add(Me.Label1)
            Me.CommFrame1.Controls.Add(Me.Commfr)
            Me.CommFrame1.Controls.Add(Me.CheckBox1)
            Me.CommFrame1.Controls.Add(Me.CommFrame3)
            Me.CommFrame1.Controls.Add(Me.Label2)
            Me.CommFrame1.Controls.Add(Me.cmdPrint)
            Me.CommFrame1.Controls.Add(Me.HelpControl1)
            Me.CommFrame1.Dock = System.Windows.Forms.DockStyle.Fill
            Me.CommFrame1.Location = New System.Drawing.Point(188, 0)
            Me.CommFrame1.Name = "CommFrame1"
            Me.CommFrame1.Size = New System.Drawing.Size(401, 425)
            Me.CommFrame1.TabIndex = 0
            '
            'CommLine2
            '
            Me.CommLine2.Dock = System.Windows.Forms.DockStyle.Left
            Me.CommLine2.LinePosition = SolbeLio.CommTeaching.GUIExtensions.CommLine.LinePositionConstants.cmRight
            Me.CommLine2.Location = New System.Drawing.Point(0, 0)
            Me.CommLine2.Name = "CommLine2"
            Me.CommLine2.Size = New System.Drawing.Size(1, 425)
            Me.CommLine2.TabIndex = 6
            Me.CommLine2.TabStop = False
            '
            'CommLine1
            '
            Me.CommLine1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.CommLine1.LinePosition = SolbeLio.CommTeaching.GUIExtensions.CommLine.LinePositionConstants.cmBottom
            Me.CommLine1.Location = New System.Drawing.Point(64, 8)
            Me.CommLine1.Name = "CommLine1"
            Me.CommLine1.Size = New System.Drawing.Size(328, 16)
            Me.CommLine1.TabIndex = 5
            Me.CommLine1.TabStop = False
            '
            'Label3
            '
            Me.Label3.Location = New System.Drawing.Point(8, 8)
            Me.Label3.Name = "Label3"
            Me.Label3.Size = New System.Drawing.Size(96, 16)
            Me.Label3.TabIndex = 4
            Me.Label3.Text = "Optionen:"
            Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'Label1
            '
            Me.Label1.Location = New System.Drawing.Point(8, 24)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(128, 16)
            Me.Label1.TabIndex = 3
            Me.Label1.Text = "Elemente einschließen:"
            '
            'Commfr
            '
            Me.Commfr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Commfr.Controls.Add(Me.lvElements)
            Me.Commfr.DockPadding.All = 1
            Me.Commfr.Location = New System.Drawing.Point(8, 40)
            Me.Commfr.Name = "Commfr"
            Me.Commfr.Size = New System.Drawing.Size(384, 96)
            Me.Commfr.TabIndex = 2
            '
            'lvElements
            '
            Me.lvElements.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me.lvElements.CheckBoxes = True
            Me.lvElements.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
            Me.lvElements.Dock = System.Windows.Forms.DockStyle.Fill
            Me.lvElements.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
            Me.lvElements.HideSelection = False
            Me.lvElements.Location = New System.Drawing.Point(1, 1)
            Me.lvElements.Name = "lvElements"
            Me.lvElements.Size = New System.Drawing.Size(382, 94)
            Me.lvElements.TabIndex = 1
            Me.lvElements.View = System.Windows.Forms.View.Details
            '
            'ColumnHeader1
            '
            Me.ColumnHeader1.Width = 371
            '
            'CheckBox1
            '
            Me.CheckBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.CheckBox1.Checked = True
            Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
            Me.CheckBox1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.CheckBox1.Location = New System.Drawing.Point(144, 392)
            Me.CheckBox1.Name = "CheckBox1"
            Me.CheckBox1.Size = New System.Drawing.Size(152, 24)
            Me.CheckBox1.TabIndex = 0
            Me.CheckBox1.Text = "Nutzungsstatistik anzeigen"
            '
            'CommFrame3
            '
            Me.CommFrame3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
            Me.CommFrame3.Controls.Add(Me.lvMembers)
            Me.CommFrame3.DockPadding.All = 1
            Me.CommFrame3.Location = New System.Drawing.Point(8, 160)
            Me.CommFrame3.Name = "CommFrame3"
            Me.CommFrame3.Size = New System.Drawing.Size(384, 224)
            Me.CommFrame3.TabIndex = 2
            '
            'lvMembers
            '
            Me.lvMembers.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me.lvMembers.CheckBoxes = True
            Me.lvMembers.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2, Me.ColumnHeader3})
            Me.lvMembers.Dock = System.Windows.Forms.DockStyle.Fill
            Me.lvMembers.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
            Me.lvMembers.HideSelection = False
            Me.lvMembers.Location = New System.Drawing.Point(1, 1)
            Me.lvMembers.Name = "lvMembers"
            Me.lvMembers.Size = New System.Drawing.Size(382, 222)
            Me.lvMembers.TabIndex = 1
            Me.lvMembers.View = System.Windows.Forms.View.Details
            '
            'ColumnHeader2
            '
            Me.ColumnHeader2.Text = "Gruppe"
            Me.ColumnHeader2.Width = 179
            '
            'ColumnHeader3
            '
            Me.ColumnHeader3.Text = "Mitglied"
            Me.ColumnHeader3.Width = 195
            '
            'Label2
            '
            Me.Label2.Location = New System.Drawing.Point(8, 144)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(128, 16)
            Me.Label2.TabIndex = 3
            Me.Label2.Text = "Statistik anzeigen von:"
            '
            'ImageList1
            '
            Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
            Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
            Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
            Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
            '
            'Unitstats
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(589, 425)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.MaximizeBox = True
            Me.Name = "Unitstats"
            Me.Text = "Detaillierte Statistik"
            Me.MainForm.ResumeLayout(False)
            Me.Panel1.ResumeLayout(False)
            Me.CommFrame2.ResumeLayout(False)
            Me.CommFrame1.ResumeLayout(False)
            Me.Commfr.ResumeLayout(False)
            Me.CommFrame3.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

        Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
        Friend WithEvents lvMembers As System.Windows.Forms.ListView
        Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
        Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents CommFrame3 As GUIExtensions.CommFrame
        Friend WithEvents cmdPrint As System.Windows.Forms.Button
        Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
        Friend WithEvents lvElements As System.Windows.Forms.ListView
        Friend WithEvents Splitter1 As GUIExtensions.CoolSplitter
        Friend WithEvents Commfr As GUIExtensions.CommFrame
        Friend WithEvents CommLine1 As GUIExtensions.CommLine
        Friend WithEvents ShiftTreeView1 As GUIExtensions.ShiftTreeView
        Friend WithEvents CommLine2 As GUIExtensions.CommLine
        Friend WithEvents HelpControl1 As GUIExtensions.HelpControl
        Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
        Friend WithEvents Panel1 As System.Windows.Forms.Panel
        Friend WithEvents CommFrame1 As System.Windows.Forms.Panel
        Friend WithEvents CommFrame2 As GUIExtensions.CommFrame
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents Label6 As System.Windows.Forms.Label
        Friend WithEvents Label3 As System.Windows.Forms.Label
    End Class
End Namespace
