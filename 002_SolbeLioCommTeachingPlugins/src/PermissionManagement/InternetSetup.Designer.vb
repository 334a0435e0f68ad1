Namespace PermissionManagement
Partial Friend Class InternetSetup
    Inherits Docking.DockChild

#Region " Vom Windows Form Designer generierter Code "

    'Das Formular überschreibt den Löschvorgang der Basisklasse, um Komponenten zu bereinigen.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            MyConnection = Nothing
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form Designer möglich.  
    'Das Bearbeiten mit dem Code Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(InternetSetup))
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtProxyInfo = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.OptionGateway = New System.Windows.Forms.RadioButton
        Me.cmdChoosePC = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.TextBox
        Me.OptionUseProxy = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.Panel
        Me.txtFTPProxy = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.nudHTTPPort = New SolbeLio.CommTeaching.GUIExtensions.NumericUpDown
        Me.txtHTTPProxy = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.nudFTPPort = New SolbeLio.CommTeaching.GUIExtensions.NumericUpDown
        Me.Label6 = New System.Windows.Forms.Label
        Me.CtDialogControl1 = New SolbeLio.CommTeaching.GUIExtensions.DialogControl
        Me.HTTPListenPort = New SolbeLio.CommTeaching.GUIExtensions.NumericUpDown
        Me.FTPListenPort = New SolbeLio.CommTeaching.GUIExtensions.NumericUpDown
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.HelpControl2 = New SolbeLio.CommTeaching.GUIExtensions.HelpControl
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.CommLine1 = New SolbeLio.CommTeaching.GUIExtensions.CommLine
        Me.CommLine2 = New SolbeLio.CommTeaching.GUIExtensions.CommLine
        Me.MainForm.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.nudHTTPPort, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudFTPPort, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HTTPListenPort, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FTPListenPort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainForm
        '
        Me.MainForm.Controls.Add(Me.CommLine2)
        Me.MainForm.Controls.Add(Me.CommLine1)
        Me.MainForm.Controls.Add(Me.Label9)
        Me.MainForm.Controls.Add(Me.Label12)
        Me.MainForm.Controls.Add(Me.HelpControl2)
        Me.MainForm.Controls.Add(Me.CtDialogControl1)
        Me.MainForm.Controls.Add(Me.Label2)
        Me.MainForm.Controls.Add(Me.Button3)
        Me.MainForm.Controls.Add(Me.OptionUseProxy)
        Me.MainForm.Controls.Add(Me.GroupBox2)
        Me.MainForm.Controls.Add(Me.Button4)
        Me.MainForm.Controls.Add(Me.Label1)
        Me.MainForm.Controls.Add(Me.txtProxyInfo)
        Me.MainForm.Controls.Add(Me.OptionGateway)
        Me.MainForm.Controls.Add(Me.Label8)
        Me.MainForm.Controls.Add(Me.cmdChoosePC)
        Me.MainForm.Controls.Add(Me.CheckBox1)
        Me.MainForm.Controls.Add(Me.Label17)
        Me.MainForm.Controls.Add(Me.HTTPListenPort)
        Me.MainForm.Controls.Add(Me.FTPListenPort)
        Me.MainForm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainForm.Name = "MainForm"
        Me.MainForm.Size = New System.Drawing.Size(536, 476)
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(520, 32)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Wählen Sie hier den Computer aus, auf dem eine Internet- Verbindung existiert, od" & _
        "er der Zugang zum Internet über einen Gateway oder Proxyserver besitzt."
        '
        'txtProxyInfo
        '
        Me.txtProxyInfo.Location = New System.Drawing.Point(10, 380)
        Me.txtProxyInfo.Name = "txtProxyInfo"
        Me.txtProxyInfo.ReadOnly = True
        Me.txtProxyInfo.Size = New System.Drawing.Size(518, 20)
        Me.txtProxyInfo.TabIndex = 16
        Me.txtProxyInfo.Text = ""
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 348)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(520, 27)
        Me.Label8.TabIndex = 15
        Me.Label8.Text = "Falls Sie noch weitere Anwendungen besitzen, mit denen Sie auf das Internet zugre" & _
        "ifen möchten, dann können Sie hier die Angaben zum Proxy kopieren:"
        '
        'OptionGateway
        '
        Me.OptionGateway.Checked = True
        Me.OptionGateway.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.OptionGateway.Location = New System.Drawing.Point(8, 112)
        Me.OptionGateway.Name = "OptionGateway"
        Me.OptionGateway.Size = New System.Drawing.Size(520, 18)
        Me.OptionGateway.TabIndex = 5
        Me.OptionGateway.TabStop = True
        Me.OptionGateway.Text = "Der Computer ist direkt mit dem Internet verbunden (Router, Gateway, DFÜ- Verbind" & _
        "ung)"
        '
        'cmdChoosePC
        '
        Me.cmdChoosePC.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdChoosePC.Location = New System.Drawing.Point(232, 76)
        Me.cmdChoosePC.Name = "cmdChoosePC"
        Me.cmdChoosePC.Size = New System.Drawing.Size(144, 24)
        Me.cmdChoosePC.TabIndex = 3
        Me.cmdChoosePC.Text = "Computer wählen..."
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.ReadOnly = True
        Me.Label2.Size = New System.Drawing.Size(520, 20)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "(kein Computer ausgewählt)"
        '
        'OptionUseProxy
        '
        Me.OptionUseProxy.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.OptionUseProxy.Location = New System.Drawing.Point(8, 136)
        Me.OptionUseProxy.Name = "OptionUseProxy"
        Me.OptionUseProxy.Size = New System.Drawing.Size(336, 16)
        Me.OptionUseProxy.TabIndex = 6
        Me.OptionUseProxy.Text = "Der Computer greift über einen Proxyserver auf das Internet zu:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtFTPProxy)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.nudHTTPPort)
        Me.GroupBox2.Controls.Add(Me.txtHTTPProxy)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.nudFTPPort)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.DockPadding.All = 1
        Me.GroupBox2.Location = New System.Drawing.Point(8, 160)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(520, 100)
        Me.GroupBox2.TabIndex = 8
        Me.GroupBox2.Text = "Proxy für Internetzugriff"
        '
        'txtFTPProxy
        '
        Me.txtFTPProxy.Location = New System.Drawing.Point(312, 76)
        Me.txtFTPProxy.Name = "txtFTPProxy"
        Me.txtFTPProxy.Size = New System.Drawing.Size(120, 20)
        Me.txtFTPProxy.TabIndex = 7
        Me.txtFTPProxy.Text = ""
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(0, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(520, 24)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Stellen Sie nun hier ein, welcher Proxy- Server für das Verbinden zum Internet b" & _
        "enutzt werden soll. Diese Angaben können Sie zum Beispiel den Verbindungseinste" & _
        "llungen des Internet Explorers entnehmen."
        '
        'nudHTTPPort
        '
        Me.nudHTTPPort.Increment = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudHTTPPort.Location = New System.Drawing.Point(440, 48)
        Me.nudHTTPPort.Maximum = New Decimal(New Integer() {65000, 0, 0, 0})
        Me.nudHTTPPort.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudHTTPPort.Name = "nudHTTPPort"
        Me.nudHTTPPort.Size = New System.Drawing.Size(80, 20)
        Me.nudHTTPPort.TabIndex = 5
        Me.nudHTTPPort.TextAfter = Nothing
        Me.nudHTTPPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudHTTPPort.Value = New Decimal(New Integer() {8080, 0, 0, 0})
        '
        'txtHTTPProxy
        '
        Me.txtHTTPProxy.Location = New System.Drawing.Point(312, 48)
        Me.txtHTTPProxy.Name = "txtHTTPProxy"
        Me.txtHTTPProxy.Size = New System.Drawing.Size(120, 20)
        Me.txtHTTPProxy.TabIndex = 3
        Me.txtHTTPProxy.Text = ""
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(312, 32)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(112, 17)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Adresse"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(292, 21)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Proxy für Webseiten (HTTP- Protokoll):"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(440, 32)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(32, 17)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Port"
        '
        'nudFTPPort
        '
        Me.nudFTPPort.Increment = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudFTPPort.Location = New System.Drawing.Point(440, 76)
        Me.nudFTPPort.Maximum = New Decimal(New Integer() {65000, 0, 0, 0})
        Me.nudFTPPort.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudFTPPort.Name = "nudFTPPort"
        Me.nudFTPPort.Size = New System.Drawing.Size(80, 20)
        Me.nudFTPPort.TabIndex = 8
        Me.nudFTPPort.TextAfter = Nothing
        Me.nudFTPPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudFTPPort.Value = New Decimal(New Integer() {2121, 0, 0, 0})
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 76)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(292, 21)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Proxy für ungeschützte Verbindungen (Socks- Protokoll):"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CtDialogControl1
        '
        Me.CtDialogControl1.CancelText = "&Abbrechen"
        Me.CtDialogControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CtDialogControl1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtDialogControl1.ForeColor = System.Drawing.Color.Black
        Me.CtDialogControl1.Location = New System.Drawing.Point(0, 436)
        Me.CtDialogControl1.Name = "CtDialogControl1"
        Me.CtDialogControl1.OKText = "&OK"
        Me.CtDialogControl1.Size = New System.Drawing.Size(536, 40)
        Me.CtDialogControl1.TabIndex = 18
        '
        'HTTPListenPort
        '
        Me.HTTPListenPort.Increment = New Decimal(New Integer() {1, 0, 0, 0})
        Me.HTTPListenPort.Location = New System.Drawing.Point(320, 288)
        Me.HTTPListenPort.Maximum = New Decimal(New Integer() {65000, 0, 0, 0})
        Me.HTTPListenPort.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.HTTPListenPort.Name = "HTTPListenPort"
        Me.HTTPListenPort.Size = New System.Drawing.Size(80, 20)
        Me.HTTPListenPort.TabIndex = 12
        Me.HTTPListenPort.TextAfter = Nothing
        Me.HTTPListenPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.HTTPListenPort.Value = New Decimal(New Integer() {8080, 0, 0, 0})
        '
        'FTPListenPort
        '
        Me.FTPListenPort.Increment = New Decimal(New Integer() {1, 0, 0, 0})
        Me.FTPListenPort.Location = New System.Drawing.Point(320, 316)
        Me.FTPListenPort.Maximum = New Decimal(New Integer() {65000, 0, 0, 0})
        Me.FTPListenPort.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.FTPListenPort.Name = "FTPListenPort"
        Me.FTPListenPort.Size = New System.Drawing.Size(80, 20)
        Me.FTPListenPort.TabIndex = 14
        Me.FTPListenPort.TextAfter = Nothing
        Me.FTPListenPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.FTPListenPort.Value = New Decimal(New Integer() {2121, 0, 0, 0})
        '
        'CheckBox1
        '
        Me.CheckBox1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.CheckBox1.Location = New System.Drawing.Point(16, 316)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(296, 21)
        Me.CheckBox1.TabIndex = 13
        Me.CheckBox1.Text = "Port für ungeschützte Verbindungen (Socks- Protokoll):"
        Me.CheckBox1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label17
        '
        Me.Label17.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label17.Location = New System.Drawing.Point(16, 288)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(294, 21)
        Me.Label17.TabIndex = 11
        Me.Label17.Text = "Port für Webseiten (HTTP- Protokoll):"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button3
        '
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button3.Location = New System.Drawing.Point(384, 76)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(144, 24)
        Me.Button3.TabIndex = 4
        Me.Button3.Text = "Freigabe deaktivieren"
        '
        'Button4
        '
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button4.Location = New System.Drawing.Point(80, 76)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(144, 24)
        Me.Button4.TabIndex = 2
        Me.Button4.Text = "Lokalen Computer wählen"
        '
        'OpenFileDialog1
        '
        '
        'HelpControl2
        '
        Me.HelpControl2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.HelpControl2.Location = New System.Drawing.Point(8, 444)
        Me.HelpControl2.Name = "HelpControl2"
        Me.HelpControl2.Size = New System.Drawing.Size(24, 24)
        Me.HelpControl2.TabIndex = 19
        Me.HelpControl2.Text = "HelpControl2"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(8, 404)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(520, 32)
        Me.Label12.TabIndex = 17
        Me.Label12.Text = "Einem Benutzer können Sie Zugriff auf das Internet gewähren, indem Sie ihm eine B" & _
        "erechtigung mit Internetzugriff zuweisen. Mehr dazu finden Sie in der Hilfe."
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 264)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(216, 16)
        Me.Label9.TabIndex = 9
        Me.Label9.Text = "Erweiterte Proxyeinstellungen (optional):"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CommLine1
        '
        Me.CommLine1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CommLine1.LinePosition = SolbeLio.CommTeaching.GUIExtensions.CommLine.LinePositionConstants.Bottom
        Me.CommLine1.Location = New System.Drawing.Point(216, 264)
        Me.CommLine1.Name = "CommLine1"
        Me.CommLine1.Size = New System.Drawing.Size(312, 16)
        Me.CommLine1.TabIndex = 10
        Me.CommLine1.TabStop = False
        '
        'CommLine2
        '
        Me.CommLine2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CommLine2.LinePosition = SolbeLio.CommTeaching.GUIExtensions.CommLine.LinePositionConstants.Bottom
        Me.CommLine2.Location = New System.Drawing.Point(344, 136)
        Me.CommLine2.Name = "CommLine2"
        Me.CommLine2.Size = New System.Drawing.Size(184, 16)
        Me.CommLine2.TabIndex = 7
        Me.CommLine2.TabStop = False
        Me.CommLine2.Text = "CommLine1"
        '
        'InternetSetup
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(536, 476)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "InternetSetup"
        Me.Text = "Rechtemanagement: Internetfreigabe einrichten"
        Me.MainForm.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.nudHTTPPort, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudFTPPort, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HTTPListenPort, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FTPListenPort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.Panel
    Friend WithEvents CtDialogControl1 As SolbeLio.CommTeaching.GUIExtensions.DialogControl
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmdChoosePC As System.Windows.Forms.Button
    Friend WithEvents OptionGateway As System.Windows.Forms.RadioButton
    Friend WithEvents OptionUseProxy As System.Windows.Forms.RadioButton
    Friend WithEvents txtHTTPProxy As System.Windows.Forms.TextBox
    Friend WithEvents nudHTTPPort As SolbeLio.CommTeaching.GUIExtensions.NumericUpDown
    Friend WithEvents nudFTPPort As SolbeLio.CommTeaching.GUIExtensions.NumericUpDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtFTPProxy As System.Windows.Forms.TextBox
    Friend WithEvents txtProxyInfo As System.Windows.Forms.TextBox
    Friend WithEvents HTTPListenPort As SolbeLio.CommTeaching.GUIExtensions.NumericUpDown
    Friend WithEvents FTPListenPort As SolbeLio.CommTeaching.GUIExtensions.NumericUpDown
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents HelpControl2 As SolbeLio.CommTeaching.GUIExtensions.HelpControl
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents CommLine1 As SolbeLio.CommTeaching.GUIExtensions.CommLine
    Friend WithEvents CommLine2 As SolbeLio.CommTeaching.GUIExtensions.CommLine
End Class
End Namespace
