Namespace CommLearning.Editor.Elements.GUI
	Partial Class FracTaskEditor
		Inherits System.Windows.Forms.Control

		'Control overrides dispose to clean up the component list.
		Protected Overrides Sub Dispose(ByVal disposing As Boolean)
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
			MyBase.Dispose(disposing)
		End Sub

		Private components As System.ComponentModel.IContainer

		Friend WithEvents chkNextLektionAfterFirstExam As System.Windows.Forms.CheckBox
		Friend WithEvents lblLevel As System.Windows.Forms.Label
		Friend WithEvents TrackBar1 As System.Windows.Forms.TrackBar
		Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
		Friend WithEvents denominator1 As System.Windows.Forms.TextBox
		Friend WithEvents nominator1 As System.Windows.Forms.TextBox
		Friend WithEvents Label2 As System.Windows.Forms.Label
		Friend WithEvents Label1 As System.Windows.Forms.Label
		Friend WithEvents Label3 As System.Windows.Forms.Label
		Friend WithEvents Label4 As System.Windows.Forms.Label
		Friend WithEvents chkFracTwoRand As System.Windows.Forms.CheckBox
		Friend WithEvents nominator2 As System.Windows.Forms.TextBox
		Friend WithEvents Label5 As System.Windows.Forms.Label
		Friend WithEvents Label6 As System.Windows.Forms.Label
		Friend WithEvents denominator2 As System.Windows.Forms.TextBox
		Friend WithEvents GroupBox1 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
		Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
		Friend WithEvents Button1 As System.Windows.Forms.Button
		Friend WithEvents Label7 As System.Windows.Forms.Label
		Friend WithEvents Label8 As System.Windows.Forms.Label
		Friend WithEvents Label9 As System.Windows.Forms.Label
		Friend WithEvents CommLine1 As SolbeLio.CommTeaching.GUIExtensions.CommLine
		Friend WithEvents CommLine2 As SolbeLio.CommTeaching.GUIExtensions.CommLine

		<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
			Me.chkNextLektionAfterFirstExam = New System.Windows.Forms.CheckBox
			Me.lblLevel = New System.Windows.Forms.Label
			Me.TrackBar1 = New System.Windows.Forms.TrackBar
			Me.CheckBox1 = New System.Windows.Forms.CheckBox
			Me.denominator1 = New System.Windows.Forms.TextBox
			Me.nominator1 = New System.Windows.Forms.TextBox
			Me.Label2 = New System.Windows.Forms.Label
			Me.Label1 = New System.Windows.Forms.Label
			Me.Label3 = New System.Windows.Forms.Label
			Me.Label4 = New System.Windows.Forms.Label
			Me.chkFracTwoRand = New System.Windows.Forms.CheckBox
			Me.nominator2 = New System.Windows.Forms.TextBox
			Me.Label5 = New System.Windows.Forms.Label
			Me.Label6 = New System.Windows.Forms.Label
			Me.denominator2 = New System.Windows.Forms.TextBox
			Me.GroupBox1 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
			Me.TreeView1 = New System.Windows.Forms.TreeView
			Me.Button1 = New System.Windows.Forms.Button
			Me.Label7 = New System.Windows.Forms.Label
			Me.Label8 = New System.Windows.Forms.Label
			Me.Label9 = New System.Windows.Forms.Label
			Me.CommLine1 = New SolbeLio.CommTeaching.GUIExtensions.CommLine
			Me.CommLine2 = New SolbeLio.CommTeaching.GUIExtensions.CommLine
			CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).BeginInit()
			Me.GroupBox1.SuspendLayout()
			Me.SuspendLayout()
			'
			'chkNextLektionAfterFirstExam
			'
			Me.chkNextLektionAfterFirstExam.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.chkNextLektionAfterFirstExam.Checked = True
			Me.chkNextLektionAfterFirstExam.CheckState = System.Windows.Forms.CheckState.Checked
			Me.chkNextLektionAfterFirstExam.FlatStyle = System.Windows.Forms.FlatStyle.Popup
			Me.chkNextLektionAfterFirstExam.ImeMode = System.Windows.Forms.ImeMode.NoControl
			Me.chkNextLektionAfterFirstExam.Location = New System.Drawing.Point(256, 232)
			Me.chkNextLektionAfterFirstExam.Name = "chkNextLektionAfterFirstExam"
			Me.chkNextLektionAfterFirstExam.Size = New System.Drawing.Size(168, 32)
			Me.chkNextLektionAfterFirstExam.TabIndex = 19
			Me.chkNextLektionAfterFirstExam.Text = "Nach Aufgabe zur nächsten Lektion wechseln"
			'
			'lblLevel
			'
			Me.lblLevel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.lblLevel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
			Me.lblLevel.ImeMode = System.Windows.Forms.ImeMode.NoControl
			Me.lblLevel.Location = New System.Drawing.Point(400, 176)
			Me.lblLevel.Name = "lblLevel"
			Me.lblLevel.Size = New System.Drawing.Size(40, 45)
			Me.lblLevel.TabIndex = 18
			Me.lblLevel.Text = "1"
			Me.lblLevel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
			'
			'TrackBar1
			'
			Me.TrackBar1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.TrackBar1.ImeMode = System.Windows.Forms.ImeMode.NoControl
			Me.TrackBar1.LargeChange = 1
			Me.TrackBar1.Location = New System.Drawing.Point(256, 176)
			Me.TrackBar1.Maximum = 4
			Me.TrackBar1.Minimum = 1
			Me.TrackBar1.Name = "TrackBar1"
			Me.TrackBar1.Size = New System.Drawing.Size(136, 45)
			Me.TrackBar1.TabIndex = 17
			Me.TrackBar1.TickStyle = System.Windows.Forms.TickStyle.Both
			Me.TrackBar1.Value = 1
			'
			'CheckBox1
			'
			Me.CheckBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.CheckBox1.Checked = True
			Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
			Me.CheckBox1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
			Me.CheckBox1.ImeMode = System.Windows.Forms.ImeMode.NoControl
			Me.CheckBox1.Location = New System.Drawing.Point(256, 264)
			Me.CheckBox1.Name = "CheckBox1"
			Me.CheckBox1.Size = New System.Drawing.Size(168, 32)
			Me.CheckBox1.TabIndex = 20
			Me.CheckBox1.Text = "Ergebnisse in Statistik einbeziehen"
			'
			'denominator1
			'
			Me.denominator1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.denominator1.Location = New System.Drawing.Point(360, 44)
			Me.denominator1.Name = "denominator1"
			Me.denominator1.Size = New System.Drawing.Size(80, 20)
			Me.denominator1.TabIndex = 8
			Me.denominator1.Text = "2"
			'
			'nominator1
			'
			Me.nominator1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.nominator1.Location = New System.Drawing.Point(360, 16)
			Me.nominator1.Name = "nominator1"
			Me.nominator1.Size = New System.Drawing.Size(80, 20)
			Me.nominator1.TabIndex = 6
			Me.nominator1.Text = "1"
			'
			'Label2
			'
			Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
			Me.Label2.Location = New System.Drawing.Point(312, 16)
			Me.Label2.Name = "Label2"
			Me.Label2.Size = New System.Drawing.Size(48, 24)
			Me.Label2.TabIndex = 5
			Me.Label2.Text = "Zähler:"
			Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
			'
			'Label1
			'
			Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
			Me.Label1.Location = New System.Drawing.Point(256, 16)
			Me.Label1.Name = "Label1"
			Me.Label1.Size = New System.Drawing.Size(56, 24)
			Me.Label1.TabIndex = 4
			Me.Label1.Text = "1. Bruch:"
			Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
			'
			'Label3
			'
			Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
			Me.Label3.Location = New System.Drawing.Point(312, 44)
			Me.Label3.Name = "Label3"
			Me.Label3.Size = New System.Drawing.Size(48, 24)
			Me.Label3.TabIndex = 7
			Me.Label3.Text = "Nenner:"
			Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
			'
			'Label4
			'
			Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
			Me.Label4.Location = New System.Drawing.Point(312, 72)
			Me.Label4.Name = "Label4"
			Me.Label4.Size = New System.Drawing.Size(48, 24)
			Me.Label4.TabIndex = 10
			Me.Label4.Text = "Zähler:"
			Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
			'
			'chkFracTwoRand
			'
			Me.chkFracTwoRand.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.chkFracTwoRand.Checked = True
			Me.chkFracTwoRand.CheckState = System.Windows.Forms.CheckState.Checked
			Me.chkFracTwoRand.FlatStyle = System.Windows.Forms.FlatStyle.Popup
			Me.chkFracTwoRand.ImeMode = System.Windows.Forms.ImeMode.NoControl
			Me.chkFracTwoRand.Location = New System.Drawing.Point(312, 128)
			Me.chkFracTwoRand.Name = "chkFracTwoRand"
			Me.chkFracTwoRand.Size = New System.Drawing.Size(112, 16)
			Me.chkFracTwoRand.TabIndex = 14
			Me.chkFracTwoRand.Text = "Zufällige Auswahl"
			'
			'nominator2
			'
			Me.nominator2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.nominator2.Location = New System.Drawing.Point(360, 72)
			Me.nominator2.Name = "nominator2"
			Me.nominator2.Size = New System.Drawing.Size(80, 20)
			Me.nominator2.TabIndex = 11
			Me.nominator2.Text = "1"
			'
			'Label5
			'
			Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.Label5.ImeMode = System.Windows.Forms.ImeMode.NoControl
			Me.Label5.Location = New System.Drawing.Point(256, 72)
			Me.Label5.Name = "Label5"
			Me.Label5.Size = New System.Drawing.Size(56, 24)
			Me.Label5.TabIndex = 9
			Me.Label5.Text = "2. Bruch:"
			Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
			'
			'Label6
			'
			Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.Label6.ImeMode = System.Windows.Forms.ImeMode.NoControl
			Me.Label6.Location = New System.Drawing.Point(312, 100)
			Me.Label6.Name = "Label6"
			Me.Label6.Size = New System.Drawing.Size(48, 24)
			Me.Label6.TabIndex = 12
			Me.Label6.Text = "Nenner:"
			Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
			'
			'denominator2
			'
			Me.denominator2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.denominator2.Location = New System.Drawing.Point(360, 100)
			Me.denominator2.Name = "denominator2"
			Me.denominator2.Size = New System.Drawing.Size(80, 20)
			Me.denominator2.TabIndex = 13
			Me.denominator2.Text = "2"
			'
			'GroupBox1
			'
			Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
				Or System.Windows.Forms.AnchorStyles.Left) _
				Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.GroupBox1.Controls.Add(Me.TreeView1)
			Me.GroupBox1.DockPadding.All = 1
			Me.GroupBox1.Location = New System.Drawing.Point(0, 16)
			Me.GroupBox1.Name = "GroupBox1"
			Me.GroupBox1.Size = New System.Drawing.Size(248, 312)
			Me.GroupBox1.TabIndex = 1
			Me.GroupBox1.TabStop = False
			'
			'TreeView1
			'
			Me.TreeView1.BorderStyle = System.Windows.Forms.BorderStyle.None
			Me.TreeView1.CheckBoxes = True
			Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
			Me.TreeView1.ImageIndex = -1
			Me.TreeView1.Indent = 19
			Me.TreeView1.ItemHeight = 16
			Me.TreeView1.Location = New System.Drawing.Point(1, 1)
			Me.TreeView1.Name = "TreeView1"
			Me.TreeView1.Nodes.AddRange(New System.Windows.Forms.TreeNode() { _
				New System.Windows.Forms.TreeNode("Rechnen", New System.Windows.Forms.TreeNode() { _
					New System.Windows.Forms.TreeNode("Addieren"), _
					New System.Windows.Forms.TreeNode("Subtrahieren"), _
					New System.Windows.Forms.TreeNode("Dividieren"), _
					New System.Windows.Forms.TreeNode("Multiplizieren")}), _
				New System.Windows.Forms.TreeNode("Umwandeln", New System.Windows.Forms.TreeNode() { _
					New System.Windows.Forms.TreeNode("Erweitern"), _
					New System.Windows.Forms.TreeNode("Kürzen"), _
					New System.Windows.Forms.TreeNode("Bruch->Dezimal"), _
					New System.Windows.Forms.TreeNode("Dezimal->Bruch")}), _
				New System.Windows.Forms.TreeNode("Schätzen", New System.Windows.Forms.TreeNode() { _
					New System.Windows.Forms.TreeNode("Schätzen"), _
					New System.Windows.Forms.TreeNode("Ordnen")})})
			Me.TreeView1.SelectedImageIndex = -1
			Me.TreeView1.Size = New System.Drawing.Size(246, 310)
			Me.TreeView1.TabIndex = 0
			'
			'Button1
			'
			Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
			Me.Button1.ImeMode = System.Windows.Forms.ImeMode.NoControl
			Me.Button1.Location = New System.Drawing.Point(392, 304)
			Me.Button1.Name = "Button1"
			Me.Button1.Size = New System.Drawing.Size(48, 24)
			Me.Button1.TabIndex = 21
			Me.Button1.Text = "Test"
			'
			'Label7
			'
			Me.Label7.Location = New System.Drawing.Point(0, 0)
			Me.Label7.Name = "Label7"
			Me.Label7.Size = New System.Drawing.Size(96, 16)
			Me.Label7.TabIndex = 0
			Me.Label7.Text = "Aufgabentypen:"
			Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
			'
			'Label8
			'
			Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.Label8.Location = New System.Drawing.Point(256, 152)
			Me.Label8.Name = "Label8"
			Me.Label8.Size = New System.Drawing.Size(120, 16)
			Me.Label8.TabIndex = 15
			Me.Label8.Text = "Schwierigkeitsgrad:"
			Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
			'
			'Label9
			'
			Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.Label9.Location = New System.Drawing.Point(256, 0)
			Me.Label9.Name = "Label9"
			Me.Label9.Size = New System.Drawing.Size(104, 16)
			Me.Label9.TabIndex = 2
			Me.Label9.Text = "Brüche:"
			Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
			'
			'CommLine1
			'
			Me.CommLine1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.CommLine1.LinePosition = SolbeLio.CommTeaching.GUIExtensions.CommLine.LinePositionConstants.Middle
			Me.CommLine1.Location = New System.Drawing.Point(304, 0)
			Me.CommLine1.Name = "CommLine1"
			Me.CommLine1.Size = New System.Drawing.Size(136, 16)
			Me.CommLine1.TabIndex = 3
			Me.CommLine1.Text = "CommLine1"
			'
			'CommLine2
			'
			Me.CommLine2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.CommLine2.LinePosition = SolbeLio.CommTeaching.GUIExtensions.CommLine.LinePositionConstants.Middle
			Me.CommLine2.Location = New System.Drawing.Point(360, 152)
			Me.CommLine2.Name = "CommLine2"
			Me.CommLine2.Size = New System.Drawing.Size(80, 16)
			Me.CommLine2.TabIndex = 16
			Me.CommLine2.Text = "CommLine1"
			'
			'FracTaskEditor
			'
			Me.Controls.Add(Me.CommLine2)
			Me.Controls.Add(Me.CommLine1)
			Me.Controls.Add(Me.Label8)
			Me.Controls.Add(Me.Label7)
			Me.Controls.Add(Me.Button1)
			Me.Controls.Add(Me.GroupBox1)
			Me.Controls.Add(Me.chkNextLektionAfterFirstExam)
			Me.Controls.Add(Me.lblLevel)
			Me.Controls.Add(Me.TrackBar1)
			Me.Controls.Add(Me.CheckBox1)
			Me.Controls.Add(Me.Label1)
			Me.Controls.Add(Me.Label3)
			Me.Controls.Add(Me.Label4)
			Me.Controls.Add(Me.chkFracTwoRand)
			Me.Controls.Add(Me.nominator2)
			Me.Controls.Add(Me.Label5)
			Me.Controls.Add(Me.Label6)
			Me.Controls.Add(Me.denominator2)
			Me.Controls.Add(Me.denominator1)
			Me.Controls.Add(Me.nominator1)
			Me.Controls.Add(Me.Label2)
			Me.Controls.Add(Me.Label9)
			Me.Name = "FracTaskEditor"
			Me.Size = New System.Drawing.Size(440, 328)
			CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
			Me.GroupBox1.ResumeLayout(False)
			Me.ResumeLayout(False)

		End Sub
	End Class
End Namespace
