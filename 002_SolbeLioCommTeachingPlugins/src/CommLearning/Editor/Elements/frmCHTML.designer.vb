Namespace CommLearning.Editor.Elements
Partial Class frmCHTML
	Inherits SolbeLio.CommTeaching.Docking.DockChild

#Region " Windows Form Designer generated code "

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	Friend WithEvents commFrame1 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
	Friend WithEvents txtHTML As System.Windows.Forms.TextBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents CommFrame4 As SolbeLio.CommTeaching.GUIExtensions.CommFrame
	Friend WithEvents Button1 As System.Windows.Forms.Button
	Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
	Friend WithEvents Button3 As System.Windows.Forms.Button
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Button2 As System.Windows.Forms.Button
	Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.Button3 = New System.Windows.Forms.Button
		Me.commFrame1 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
		Me.txtHTML = New System.Windows.Forms.TextBox
		Me.Button2 = New System.Windows.Forms.Button
		Me.Button1 = New System.Windows.Forms.Button
		Me.CommFrame4 = New SolbeLio.CommTeaching.GUIExtensions.CommFrame
		Me.ListBox1 = New System.Windows.Forms.ListBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
		Me.Label2 = New System.Windows.Forms.Label
		Me.MainForm.SuspendLayout()
		Me.commFrame1.SuspendLayout()
		Me.CommFrame4.SuspendLayout()
		Me.SuspendLayout()
		'
		'MainForm
		'
		Me.MainForm.Controls.Add(Me.Label2)
		Me.MainForm.Controls.Add(Me.commFrame1)
		Me.MainForm.Controls.Add(Me.Button3)
		Me.MainForm.Controls.Add(Me.Button2)
		Me.MainForm.Controls.Add(Me.Button1)
		Me.MainForm.Controls.Add(Me.CommFrame4)
		Me.MainForm.Controls.Add(Me.Label1)
		Me.MainForm.Name = "MainForm"
		Me.MainForm.Size = New System.Drawing.Size(440, 352)
		'
		'Button3
		'
		Me.Button3.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
		Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.Button3.Location = New System.Drawing.Point(320, 136)
		Me.Button3.Name = "Button3"
		Me.Button3.Size = New System.Drawing.Size(120, 24)
		Me.Button3.TabIndex = 1
		Me.Button3.Text = "Einfügen aus Datei..."
		'
		'commFrame1
		'
		Me.commFrame1.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right)
		Me.commFrame1.Controls.Add(Me.txtHTML)
		Me.commFrame1.DockPadding.All = 1
		Me.commFrame1.Location = New System.Drawing.Point(0, 16)
		Me.commFrame1.Name = "commFrame1"
		Me.commFrame1.Size = New System.Drawing.Size(440, 112)
		Me.commFrame1.TabIndex = 0
		'
		'txtHTML
		'
		Me.txtHTML.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right)
		Me.txtHTML.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.txtHTML.Location = New System.Drawing.Point(1, 1)
		Me.txtHTML.Multiline = True
		Me.txtHTML.Name = "txtHTML"
		Me.txtHTML.ScrollBars = System.Windows.Forms.ScrollBars.Both
		Me.txtHTML.Size = New System.Drawing.Size(438, 110)
		Me.txtHTML.TabIndex = 0
		Me.txtHTML.Text = ""
		Me.txtHTML.WordWrap = False
		'
		'Button2
		'
		Me.Button2.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
		Me.Button2.Enabled = False
		Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.Button2.Location = New System.Drawing.Point(352, 328)
		Me.Button2.Name = "Button2"
		Me.Button2.Size = New System.Drawing.Size(88, 24)
		Me.Button2.TabIndex = 4
		Me.Button2.Text = "Entfernen"
		'
		'Button1
		'
		Me.Button1.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
		Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.Button1.Location = New System.Drawing.Point(256, 328)
		Me.Button1.Name = "Button1"
		Me.Button1.Size = New System.Drawing.Size(88, 24)
		Me.Button1.TabIndex = 3
		Me.Button1.Text = "Hinzufügen..."
		'
		'CommFrame4
		'
		Me.CommFrame4.Anchor = ((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right)
		Me.CommFrame4.Controls.Add(Me.ListBox1)
		Me.CommFrame4.DockPadding.All = 1
		Me.CommFrame4.Location = New System.Drawing.Point(0, 208)
		Me.CommFrame4.Name = "CommFrame4"
		Me.CommFrame4.Size = New System.Drawing.Size(440, 112)
		Me.CommFrame4.TabIndex = 2
		'
		'ListBox1
		'
		Me.ListBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.ListBox1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.ListBox1.IntegralHeight = False
		Me.ListBox1.Location = New System.Drawing.Point(1, 1)
		Me.ListBox1.Name = "ListBox1"
		Me.ListBox1.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.ListBox1.Size = New System.Drawing.Size(438, 110)
		Me.ListBox1.TabIndex = 0
		'
		'Label1
		'
		Me.Label1.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
		Me.Label1.Location = New System.Drawing.Point(0, 168)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(440, 40)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "Falls Sie im HTML- Code auf andere Dateien verweisen, so können Sie diese hier ei" & _
		"nfügen. Wenn Pfade zu den Dateien, die Sie hier einfügen im HTML- Code gefunden " & _
		"werden, werden die Links automatisch angepasst."
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'OpenFileDialog1
		'
		Me.OpenFileDialog1.Filter = "Alle Dateien|*.*"
		Me.OpenFileDialog1.Multiselect = True
		Me.OpenFileDialog1.Title = "Datei importieren"
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(0, 0)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(112, 16)
		Me.Label2.TabIndex = 5
		Me.Label2.Text = "HTML- Quelltext:"
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'frmCHTML
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(440, 352)
		Me.Name = "frmCHTML"
		Me.Text = "Form1"
		Me.MainForm.ResumeLayout(False)
		Me.commFrame1.ResumeLayout(False)
		Me.CommFrame4.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

#End Region
End Class
End Namespace
