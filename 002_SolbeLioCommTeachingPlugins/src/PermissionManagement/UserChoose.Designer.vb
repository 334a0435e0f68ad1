Namespace PermissionManagement
	<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
	Partial Class UserChoose
		Inherits SolbeLio.CommTeaching.GUIExtensions.IconDialog

		'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
		Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
			If disposing Then
				Connection = Nothing
				If Not (components Is Nothing) Then
					components.Dispose()
				End If
			End If
			MyBase.Dispose(disposing)
		End Sub

		Private components As System.ComponentModel.IContainer

		Friend WithEvents DialogControl1 As SolbeLio.CommTeaching.GUIExtensions.DialogControl
		Friend WithEvents Label1 As System.Windows.Forms.Label
		Friend WithEvents CommFrame1 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
		Friend WithEvents ListView1 As SolbeLio.CommTeaching.GUIExtensions.SortedListView

		'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
		'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
		'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
		Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
		Friend WithEvents Label2 As System.Windows.Forms.Label
		Friend WithEvents chkReset As System.Windows.Forms.CheckBox
		Friend WithEvents lblCurRight As System.Windows.Forms.Label
		Friend WithEvents HelpControl1 As SolbeLio.CommTeaching.GUIExtensions.HelpControl
		<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
			Me.components = New System.ComponentModel.Container
			Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(UserChoose))
			Me.DialogControl1 = New SolbeLio.CommTeaching.GUIExtensions.DialogControl
			Me.Label1 = New System.Windows.Forms.Label
			Me.CommFrame1 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
			Me.ListView1 = New SolbeLio.CommTeaching.GUIExtensions.SortedListView
			Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
			Me.Label2 = New System.Windows.Forms.Label
			Me.chkReset = New System.Windows.Forms.CheckBox
			Me.lblCurRight = New System.Windows.Forms.Label
			Me.HelpControl1 = New SolbeLio.CommTeaching.GUIExtensions.HelpControl
			Me.CommFrame1.SuspendLayout()
			Me.SuspendLayout()
			'
			'DialogControl1
			'
			Me.DialogControl1.Dock = System.Windows.Forms.DockStyle.Bottom
			Me.DialogControl1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
			Me.DialogControl1.ForeColor = System.Drawing.Color.Black
			Me.DialogControl1.Location = New System.Drawing.Point(0, 288)
			Me.DialogControl1.Name = "DialogControl1"
			Me.DialogControl1.Size = New System.Drawing.Size(322, 40)
			Me.DialogControl1.TabIndex = 5
			Me.DialogControl1.Text = "DialogControl1"
			'
			'Label1
			'
			Me.Label1.Location = New System.Drawing.Point(8, 64)
			Me.Label1.Name = "Label1"
			Me.Label1.Size = New System.Drawing.Size(88, 16)
			Me.Label1.TabIndex = 2
			Me.Label1.Text = "Berechtigungen:"
			Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
			'
			'CommFrame1
			'
			Me.CommFrame1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
						Or System.Windows.Forms.AnchorStyles.Left) _
						Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.CommFrame1.Controls.Add(Me.ListView1)
			Me.CommFrame1.DockPadding.All = 1
			Me.CommFrame1.Location = New System.Drawing.Point(8, 80)
			Me.CommFrame1.Name = "CommFrame1"
			Me.CommFrame1.Size = New System.Drawing.Size(306, 176)
			Me.CommFrame1.TabIndex = 3
			'
			'ListView1
			'
			Me.ListView1.BorderStyle = System.Windows.Forms.BorderStyle.None
			Me.ListView1.Dock = System.Windows.Forms.DockStyle.Fill
			Me.ListView1.HideSelection = False
			Me.ListView1.LargeImageList = Me.ImageList1
			Me.ListView1.Location = New System.Drawing.Point(1, 1)
			Me.ListView1.MultiSelect = False
			Me.ListView1.Name = "ListView1"
			Me.ListView1.Size = New System.Drawing.Size(304, 174)
			Me.ListView1.TabIndex = 0
			'
			'ImageList1
			'
			Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
			Me.ImageList1.ImageSize = New System.Drawing.Size(32, 32)
			Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
			Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
			'
			'Label2
			'
			Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
						Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.Label2.Location = New System.Drawing.Point(8, 8)
			Me.Label2.Name = "Label2"
			Me.Label2.Size = New System.Drawing.Size(304, 28)
			Me.Label2.TabIndex = 0
			Me.Label2.Text = "Bitte wählen Sie eine Berechtigung aus, die für die Gruppe bzw. das Mitglied gese" & _
				"tzt werden soll."
			'
			'chkReset
			'
			Me.chkReset.FlatStyle = System.Windows.Forms.FlatStyle.Popup
			Me.chkReset.Location = New System.Drawing.Point(8, 264)
			Me.chkReset.Name = "chkReset"
			Me.chkReset.Size = New System.Drawing.Size(304, 16)
			Me.chkReset.TabIndex = 4
			Me.chkReset.Text = "Berechtigung auf ""Standard"" setzen."
			'
			'lblCurRight
			'
			Me.lblCurRight.Location = New System.Drawing.Point(8, 40)
			Me.lblCurRight.Name = "lblCurRight"
			Me.lblCurRight.Size = New System.Drawing.Size(304, 16)
			Me.lblCurRight.TabIndex = 1
			Me.lblCurRight.UseMnemonic = False
			'
			'HelpControl1
			'
			Me.HelpControl1.Location = New System.Drawing.Point(8, 296)
			Me.HelpControl1.Name = "HelpControl1"
			Me.HelpControl1.Size = New System.Drawing.Size(24, 24)
			Me.HelpControl1.TabIndex = 6
			Me.HelpControl1.Text = "HelpControl1"
			'
			'UserChoose
			'
			Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
			Me.ClientSize = New System.Drawing.Size(322, 328)
			Me.Controls.Add(Me.HelpControl1)
			Me.Controls.Add(Me.lblCurRight)
			Me.Controls.Add(Me.chkReset)
			Me.Controls.Add(Me.Label2)
			Me.Controls.Add(Me.DialogControl1)
			Me.Controls.Add(Me.Label1)
			Me.Controls.Add(Me.CommFrame1)
			Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
			Me.Name = "UserChoose"
			Me.Text = "Berechtigungs- Auswahl"
			Me.CommFrame1.ResumeLayout(False)
			Me.ResumeLayout(False)

		End Sub

	End Class
End Namespace
