Namespace Plugins.Roomview.GUI
Partial Class SecurityForm
    Inherits SolbeLio.CommTeaching.GUIExtensions.IconForm

#Region " Vom Windows Form-Designer generierter Code "

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DialogControl1 As SolbeLio.CommTeaching.GUIExtensions.DialogControl
    Friend WithEvents Button1 As System.Windows.Forms.Button
    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents chkSaveForAll As System.Windows.Forms.CheckBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SecurityForm))
        Me.Label2 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.chkSaveForAll = New System.Windows.Forms.CheckBox
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.DialogControl1 = New SolbeLio.CommTeaching.GUIExtensions.DialogControl
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(184, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Status: Zertifikat geladen"
        '
        'Button1
        '
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button1.Location = New System.Drawing.Point(8, 104)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(184, 24)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Zertifikat generieren"
        '
        'chkSaveForAll
        '
        Me.chkSaveForAll.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.chkSaveForAll.Location = New System.Drawing.Point(8, 232)
        Me.chkSaveForAll.Name = "chkSaveForAll"
        Me.chkSaveForAll.Size = New System.Drawing.Size(184, 32)
        Me.chkSaveForAll.TabIndex = 6
        Me.chkSaveForAll.Text = "Zertifikat für alle Benutzer speichern"
        '
        'Button2
        '
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button2.Location = New System.Drawing.Point(8, 168)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(184, 24)
        Me.Button2.TabIndex = 4
        Me.Button2.Text = "Zertifikat exportieren..."
        '
        'Button3
        '
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button3.Location = New System.Drawing.Point(8, 136)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(184, 24)
        Me.Button3.TabIndex = 3
        Me.Button3.Text = "Zertifikat importieren..."
        '
        'Button4
        '
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button4.Location = New System.Drawing.Point(8, 200)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(184, 24)
        Me.Button4.TabIndex = 5
        Me.Button4.Text = "Zertifizierung beenden"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(184, 68)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Sicherheitsoptionen für die Netzwerkverbindungen. Bei Verlust der Konfigurationsda" & _
        "teien ist eventuell eine Neuinstallation notwendig."
        '
        'DialogControl1
        '
        Me.DialogControl1.CancelText = "&Abbrechen"
        Me.DialogControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DialogControl1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DialogControl1.ForeColor = System.Drawing.Color.Black
        Me.DialogControl1.Location = New System.Drawing.Point(0, 269)
        Me.DialogControl1.Name = "DialogControl1"
        Me.DialogControl1.OKText = "&OK"
        Me.DialogControl1.Size = New System.Drawing.Size(200, 40)
        Me.DialogControl1.TabIndex = 7
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = "LorroNia Zertifikate|*.csc|Alle Dateien|*.*"
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.Filter = "LorroNia Zertifikate|*.csc|Alle Dateien|*.*"
        '
        'SecurityForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(200, 309)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DialogControl1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.chkSaveForAll)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button4)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SecurityForm"
        Me.Text = "Sicherheitseinstellungen"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
