Namespace GUIExtensions
	Partial Friend NotInheritable Class ProxyInfoForm
		Inherits IconForm

#Region "Dispose"
	'Overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
#End Region

	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents CtDialogControl1 As SolbeLio.CommTeaching.GUIExtensions.DialogControl
	Friend WithEvents NameControl As System.Windows.Forms.TextBox
	Friend WithEvents AddressControl As System.Windows.Forms.TextBox
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents PassControl As System.Windows.Forms.TextBox
	Friend WithEvents PortControl As System.Windows.Forms.NumericUpDown
	Friend WithEvents chkSaveSettings As System.Windows.Forms.CheckBox
	Friend WithEvents chkDirect As System.Windows.Forms.CheckBox
	Friend WithEvents ProxyOpsPanel As System.Windows.Forms.Panel
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.Container

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.PortControl = New System.Windows.Forms.NumericUpDown
        Me.AddressControl = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.PassControl = New System.Windows.Forms.TextBox
        Me.NameControl = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.CtDialogControl1 = New SolbeLio.CommTeaching.GUIExtensions.DialogControl
        Me.chkSaveSettings = New System.Windows.Forms.CheckBox
        Me.chkDirect = New System.Windows.Forms.CheckBox
        Me.ProxyOpsPanel = New System.Windows.Forms.Panel
        CType(Me.PortControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ProxyOpsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(7, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(297, 40)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Stellen Sie sicher, dass eine Verbindung zum Internet besteht und vervollständige" & _
        "n Sie die für den Zugriff auf das Internet benötigten Daten."
        '
        'PortControl
        '
        Me.PortControl.Increment = New Decimal(New Integer() {1, 0, 0, 0})
        Me.PortControl.Location = New System.Drawing.Point(128, 28)
        Me.PortControl.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.PortControl.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.PortControl.Name = "PortControl"
        Me.PortControl.Size = New System.Drawing.Size(80, 20)
        Me.PortControl.TabIndex = 3
        Me.PortControl.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.PortControl.Value = New Decimal(New Integer() {8080, 0, 0, 0})
        '
        'AddressControl
        '
        Me.AddressControl.Location = New System.Drawing.Point(128, 0)
        Me.AddressControl.Name = "AddressControl"
        Me.AddressControl.Size = New System.Drawing.Size(176, 20)
        Me.AddressControl.TabIndex = 1
        Me.AddressControl.Text = ""
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(112, 20)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Adresse:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 28)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(112, 20)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Port:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PassControl
        '
        Me.PassControl.Location = New System.Drawing.Point(128, 84)
        Me.PassControl.Name = "PassControl"
        Me.PassControl.Size = New System.Drawing.Size(176, 20)
        Me.PassControl.TabIndex = 7
        Me.PassControl.Text = ""
        '
        'NameControl
        '
        Me.NameControl.Location = New System.Drawing.Point(128, 56)
        Me.NameControl.Name = "NameControl"
        Me.NameControl.Size = New System.Drawing.Size(176, 20)
        Me.NameControl.TabIndex = 5
        Me.NameControl.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(112, 20)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Benutzername:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 84)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(112, 20)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Passwort:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CtDialogControl1
        '
        Me.CtDialogControl1.AutoFormBehaviour = True
        Me.CtDialogControl1.CancelEnabled = True
        Me.CtDialogControl1.CancelText = "&Abbrechen"
        Me.CtDialogControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CtDialogControl1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtDialogControl1.ForeColor = System.Drawing.Color.Black
        Me.CtDialogControl1.Location = New System.Drawing.Point(0, 216)
        Me.CtDialogControl1.Name = "CtDialogControl1"
        Me.CtDialogControl1.OKEnabled = True
        Me.CtDialogControl1.OKText = "&OK"
        Me.CtDialogControl1.Size = New System.Drawing.Size(314, 40)
        Me.CtDialogControl1.TabIndex = 4
        '
        'chkSaveSettings
        '
        Me.chkSaveSettings.Checked = True
        Me.chkSaveSettings.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSaveSettings.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.chkSaveSettings.Location = New System.Drawing.Point(8, 192)
        Me.chkSaveSettings.Name = "chkSaveSettings"
        Me.chkSaveSettings.Size = New System.Drawing.Size(296, 16)
        Me.chkSaveSettings.TabIndex = 3
        Me.chkSaveSettings.Text = "Einstellungen für diese Session speichern"
        '
        'chkDirect
        '
        Me.chkDirect.Checked = True
        Me.chkDirect.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDirect.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.chkDirect.Location = New System.Drawing.Point(8, 56)
        Me.chkDirect.Name = "chkDirect"
        Me.chkDirect.Size = New System.Drawing.Size(296, 16)
        Me.chkDirect.TabIndex = 1
        Me.chkDirect.Text = "Dieser Computer ist direkt mit dem Internet verbunden"
        '
        'ProxyOpsPanel
        '
        Me.ProxyOpsPanel.Controls.Add(Me.AddressControl)
        Me.ProxyOpsPanel.Controls.Add(Me.Label3)
        Me.ProxyOpsPanel.Controls.Add(Me.Label5)
        Me.ProxyOpsPanel.Controls.Add(Me.PassControl)
        Me.ProxyOpsPanel.Controls.Add(Me.NameControl)
        Me.ProxyOpsPanel.Controls.Add(Me.Label2)
        Me.ProxyOpsPanel.Controls.Add(Me.Label4)
        Me.ProxyOpsPanel.Controls.Add(Me.PortControl)
        Me.ProxyOpsPanel.Enabled = False
        Me.ProxyOpsPanel.Location = New System.Drawing.Point(0, 80)
        Me.ProxyOpsPanel.Name = "ProxyOpsPanel"
        Me.ProxyOpsPanel.Size = New System.Drawing.Size(312, 104)
        Me.ProxyOpsPanel.TabIndex = 2
        '
        'ProxyInfoForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(314, 256)
        Me.Controls.Add(Me.chkDirect)
        Me.Controls.Add(Me.chkSaveSettings)
        Me.Controls.Add(Me.CtDialogControl1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ProxyOpsPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(320, 200)
        Me.Name = "ProxyInfoForm"
        Me.Text = "Download"
        Me.TopMost = True
        CType(Me.PortControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ProxyOpsPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
