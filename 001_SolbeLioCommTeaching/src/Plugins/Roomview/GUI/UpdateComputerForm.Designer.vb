Imports SolbeLio.CommTeaching.GUIExtensions

Namespace Plugins.Roomview.GUI
	Partial Class UpdateComputerForm
		Inherits IconForm

#Region " Windows Form Designer generated code "

		'UserControl überschreibt den Löschvorgang um die Komponentenliste zu bereinigen.
		Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
			If disposing Then
				If Not (components Is Nothing) Then
					components.Dispose()
				End If
			End If
			MyBase.Dispose(disposing)
		End Sub

		'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
		'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
		'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
		Friend WithEvents Label1 As System.Windows.Forms.Label
		Friend WithEvents Label2 As System.Windows.Forms.Label
		Friend WithEvents Label3 As System.Windows.Forms.Label
		Friend WithEvents DialogControl1 As DialogControl
		Friend WithEvents txtNet As System.Windows.Forms.TextBox
		Friend WithEvents txtAlias As System.Windows.Forms.TextBox
		Friend WithEvents numPort As SolbeLio.CommTeaching.GUIExtensions.NumericUpDown
		Friend WithEvents Label4 As System.Windows.Forms.Label
		'Erforderlich für den Windows Form-Designer
		Private components As System.ComponentModel.IContainer

		'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
		'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
		'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
		<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
			Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(UpdateComputerForm))
			Me.Label1 = New System.Windows.Forms.Label()
			Me.Label2 = New System.Windows.Forms.Label()
			Me.Label3 = New System.Windows.Forms.Label()
			Me.txtNet = New System.Windows.Forms.TextBox()
			Me.txtAlias = New System.Windows.Forms.TextBox()
			Me.DialogControl1 = New SolbeLio.CommTeaching.GUIExtensions.DialogControl()
			Me.numPort = New SolbeLio.CommTeaching.GUIExtensions.NumericUpDown()
			Me.Label4 = New System.Windows.Forms.Label()
			CType(Me.numPort, System.ComponentModel.ISupportInitialize).BeginInit()
			Me.SuspendLayout()
			'
			'Label1
			'
			Me.Label1.Location = New System.Drawing.Point(8, 8)
			Me.Label1.Name = "Label1"
			Me.Label1.Size = New System.Drawing.Size(240, 28)
			Me.Label1.TabIndex = 0
			Me.Label1.Text = "Geben Sie hier die neuen Einstellungen für den ausgewählten Computer an."
			'
			'Label2
			'
			Me.Label2.Location = New System.Drawing.Point(8, 40)
			Me.Label2.Name = "Label2"
			Me.Label2.Size = New System.Drawing.Size(140, 14)
			Me.Label2.TabIndex = 1
			Me.Label2.Text = "Netzwerkname/IP-Adresse:"
			Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
			'
			'Label3
			'
			Me.Label3.Location = New System.Drawing.Point(8, 80)
			Me.Label3.Name = "Label3"
			Me.Label3.Size = New System.Drawing.Size(83, 16)
			Me.Label3.TabIndex = 3
			Me.Label3.Text = "Alias (optional):"
			Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
			'
			'txtNet
			'
			Me.txtNet.Location = New System.Drawing.Point(8, 56)
			Me.txtNet.Name = "txtNet"
			Me.txtNet.Size = New System.Drawing.Size(240, 21)
			Me.txtNet.TabIndex = 2
			Me.txtNet.Text = ""
			'
			'txtAlias
			'
			Me.txtAlias.Location = New System.Drawing.Point(8, 96)
			Me.txtAlias.Name = "txtAlias"
			Me.txtAlias.Size = New System.Drawing.Size(240, 21)
			Me.txtAlias.TabIndex = 4
			Me.txtAlias.Text = ""
			'
			'DialogControl1
			'
			Me.DialogControl1.CancelText = "&Abbrechen"
			Me.DialogControl1.Dock = System.Windows.Forms.DockStyle.Bottom
			Me.DialogControl1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
			Me.DialogControl1.ForeColor = System.Drawing.Color.Black
			Me.DialogControl1.Location = New System.Drawing.Point(0, 168)
			Me.DialogControl1.Name = "DialogControl1"
			Me.DialogControl1.OKText = "&OK"
			Me.DialogControl1.Size = New System.Drawing.Size(256, 40)
			Me.DialogControl1.TabIndex = 7
			'
			'numPort
			'
			Me.numPort.Increment = New Decimal(New Integer() {1, 0, 0, 0})
			Me.numPort.Location = New System.Drawing.Point(8, 136)
			Me.numPort.Maximum = New Decimal(New Integer() {65534, 0, 0, 0})
			Me.numPort.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
			Me.numPort.Name = "numPort"
			Me.numPort.Size = New System.Drawing.Size(240, 21)
			Me.numPort.TabIndex = 6
			Me.numPort.TextAfter = Nothing
			Me.numPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
			Me.numPort.Value = New Decimal(New Integer() {23001, 0, 0, 0})
			'
			'Label4
			'
			Me.Label4.Location = New System.Drawing.Point(8, 120)
			Me.Label4.Name = "Label4"
			Me.Label4.Size = New System.Drawing.Size(83, 16)
			Me.Label4.TabIndex = 5
			Me.Label4.Text = "Port (optional):"
			Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
			'
			'UpdateComputerForm
			'
			Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
			Me.ClientSize = New System.Drawing.Size(256, 208)
			Me.Controls.Add(Me.Label1)
			Me.Controls.Add(Me.DialogControl1)
			Me.Controls.Add(Me.numPort)
			Me.Controls.Add(Me.txtNet)
			Me.Controls.Add(Me.txtAlias)
			Me.Controls.Add(Me.Label3)
			Me.Controls.Add(Me.Label4)
			Me.Controls.Add(Me.Label2)
			Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
			Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
			Me.MaximizeBox = False
			Me.MinimizeBox = False
			Me.Name = "UpdateComputerForm"
			Me.Text = "Einstellungen ändern"
			CType(Me.numPort, System.ComponentModel.ISupportInitialize).EndInit()
			Me.ResumeLayout(False)

		End Sub

#End Region

	End Class

End Namespace
