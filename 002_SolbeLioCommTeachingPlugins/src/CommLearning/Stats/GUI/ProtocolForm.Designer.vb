Option Strict Off
Option Explicit On

Imports System.Drawing.Printing
Imports SolbeLio.CommTeaching.Plugins.CommGroup.Group
Imports SolbeLio.CommTeaching.GUIExtensions
Imports SolbeLio.CommTeaching.BasicFunctions
Imports System.ComponentModel
Namespace CommLearning.Stats.GUI
Partial Friend Class ProtocolForm
	Inherits SolbeLio.CommTeaching.Docking.DockChild
	
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	Friend WithEvents CommFrame1 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents CoolSplitter1 As SolbeLio.CommTeaching.GUIExtensions.CoolSplitter
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents HelpControl1 As SolbeLio.CommTeaching.GUIExtensions.HelpControl
    Friend WithEvents CommFrame4 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
    Friend WithEvents ProtocolMember As SolbeLio.CommTeaching.GUIExtensions.SortedListView
    Friend WithEvents cmdPrintMember As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ProtocolGroup As SolbeLio.CommTeaching.GUIExtensions.SortedListView
    Friend WithEvents cmdPrintGroup As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label

    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ProtocolForm))
        Me.CommFrame1 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
        Me.ProtocolGroup = New SolbeLio.CommTeaching.GUIExtensions.SortedListView
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.CommFrame4 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
        Me.ProtocolMember = New SolbeLio.CommTeaching.GUIExtensions.SortedListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.cmdPrintMember = New System.Windows.Forms.Button
        Me.CoolSplitter1 = New SolbeLio.CommTeaching.GUIExtensions.CoolSplitter
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.HelpControl1 = New SolbeLio.CommTeaching.GUIExtensions.HelpControl
        Me.cmdPrintGroup = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.MainForm.SuspendLayout()
        Me.CommFrame1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.CommFrame4.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainForm
        '
        Me.MainForm.Controls.Add(Me.Panel2)
        Me.MainForm.Controls.Add(Me.CoolSplitter1)
        Me.MainForm.Controls.Add(Me.Panel1)
        Me.MainForm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainForm.Name = "MainForm"
        Me.MainForm.Size = New System.Drawing.Size(504, 398)
        '
        'CommFrame1
        '
        Me.CommFrame1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.CommFrame1.Controls.Add(Me.ProtocolGroup)
        Me.CommFrame1.DockPadding.All = 1
        Me.CommFrame1.Location = New System.Drawing.Point(8, 24)
        Me.CommFrame1.Name = "CommFrame1"
        Me.CommFrame1.Size = New System.Drawing.Size(488, 144)
        Me.CommFrame1.TabIndex = 1
        '
        'ProtocolGroup
        '
        Me.ProtocolGroup.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ProtocolGroup.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6})
        Me.ProtocolGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProtocolGroup.Location = New System.Drawing.Point(1, 1)
        Me.ProtocolGroup.Name = "ProtocolGroup"
        Me.ProtocolGroup.Size = New System.Drawing.Size(486, 142)
        Me.ProtocolGroup.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ProtocolGroup.TabIndex = 0
        Me.ProtocolGroup.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Ereignis"
        Me.ColumnHeader4.Width = 188
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Datum"
        Me.ColumnHeader5.Width = 120
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "bezieht sich auf Lektion/Seite"
        Me.ColumnHeader6.Width = 175
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.CommFrame4)
        Me.Panel1.Controls.Add(Me.cmdPrintMember)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(504, 184)
        Me.Panel1.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(488, 16)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Protokoll der Gruppe "
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CommFrame4
        '
        Me.CommFrame4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.CommFrame4.Controls.Add(Me.ProtocolMember)
        Me.CommFrame4.DockPadding.All = 1
        Me.CommFrame4.Location = New System.Drawing.Point(8, 24)
        Me.CommFrame4.Name = "CommFrame4"
        Me.CommFrame4.Size = New System.Drawing.Size(488, 120)
        Me.CommFrame4.TabIndex = 1
        '
        'ProtocolMember
        '
        Me.ProtocolMember.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ProtocolMember.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.ProtocolMember.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProtocolMember.Location = New System.Drawing.Point(1, 1)
        Me.ProtocolMember.Name = "ProtocolMember"
        Me.ProtocolMember.Size = New System.Drawing.Size(486, 118)
        Me.ProtocolMember.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ProtocolMember.TabIndex = 0
        Me.ProtocolMember.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Ereignis"
        Me.ColumnHeader1.Width = 188
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Datum"
        Me.ColumnHeader2.Width = 120
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "bezieht sich auf Lektion/Seite"
        Me.ColumnHeader3.Width = 175
        '
        'cmdPrintMember
        '
        Me.cmdPrintMember.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPrintMember.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdPrintMember.Location = New System.Drawing.Point(408, 152)
        Me.cmdPrintMember.Name = "cmdPrintMember"
        Me.cmdPrintMember.Size = New System.Drawing.Size(88, 24)
        Me.cmdPrintMember.TabIndex = 2
        Me.cmdPrintMember.Text = "Drucken..."
        '
        'CoolSplitter1
        '
        Me.CoolSplitter1.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.CoolSplitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CoolSplitter1.Location = New System.Drawing.Point(0, 184)
        Me.CoolSplitter1.Name = "CoolSplitter1"
        Me.CoolSplitter1.Size = New System.Drawing.Size(504, 4)
        Me.CoolSplitter1.TabIndex = 3
        Me.CoolSplitter1.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.HelpControl1)
        Me.Panel2.Controls.Add(Me.CommFrame1)
        Me.Panel2.Controls.Add(Me.cmdPrintGroup)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 188)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(504, 210)
        Me.Panel2.TabIndex = 4
        '
        'HelpControl1
        '
        Me.HelpControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.HelpControl1.Location = New System.Drawing.Point(8, 177)
        Me.HelpControl1.Name = "HelpControl1"
        Me.HelpControl1.Size = New System.Drawing.Size(24, 24)
        Me.HelpControl1.TabIndex = 3
        Me.HelpControl1.Text = "HelpControl1"
        '
        'cmdPrintGroup
        '
        Me.cmdPrintGroup.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPrintGroup.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdPrintGroup.Location = New System.Drawing.Point(408, 176)
        Me.cmdPrintGroup.Name = "cmdPrintGroup"
        Me.cmdPrintGroup.Size = New System.Drawing.Size(88, 24)
        Me.cmdPrintGroup.TabIndex = 2
        Me.cmdPrintGroup.Text = "Drucken..."
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(488, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Protokoll des Mitglieds "
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ProtocolForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(504, 398)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ProtocolForm"
        Me.Text = "Protokoll von "
        Me.MainForm.ResumeLayout(False)
        Me.CommFrame1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.CommFrame4.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
