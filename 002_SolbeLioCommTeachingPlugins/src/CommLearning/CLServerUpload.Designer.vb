Namespace CommLearning

Partial Class CLServerUpload
    Inherits SolbeLio.CommTeaching.GUIExtensions.IconDialog

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents DialogControl1 As SolbeLio.CommTeaching.GUIExtensions.DialogControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtIP As System.Windows.Forms.TextBox
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtIP = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtUserName = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.DialogControl1 = New SolbeLio.CommTeaching.GUIExtensions.DialogControl
        Me.Label2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'txtIP
        '
        Me.txtIP.Location = New System.Drawing.Point(176, 32)
        Me.txtIP.Name = "txtIP"
        Me.txtIP.Size = New System.Drawing.Size(216, 21)
        Me.txtIP.TabIndex = 1
        Me.txtIP.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(160, 21)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Server- Adresse:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtUserName
        '
        Me.txtUserName.Location = New System.Drawing.Point(176, 60)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(216, 21)
        Me.txtUserName.TabIndex = 5
        Me.txtUserName.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(160, 21)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Admin- Benutzer Server:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 88)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(160, 21)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Admin- Passwort Server:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(176, 88)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(216, 21)
        Me.txtPassword.TabIndex = 7
        Me.txtPassword.Text = ""
        '
        'DialogControl1
        '
        Me.DialogControl1.AutoFormBehaviour = True
        Me.DialogControl1.CancelEnabled = True
        Me.DialogControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DialogControl1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DialogControl1.ForeColor = System.Drawing.Color.Black
        Me.DialogControl1.Location = New System.Drawing.Point(0, 120)
        Me.DialogControl1.Name = "DialogControl1"
        Me.DialogControl1.OKEnabled = True
        Me.DialogControl1.Size = New System.Drawing.Size(400, 40)
        Me.DialogControl1.TabIndex = 1
        Me.DialogControl1.Text = "DialogControl1"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(384, 16)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Für das Hochladen der Dokumente werden die Verbindungsdaten benötigt."
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CLServerUpload
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(400, 160)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtUserName)
        Me.Controls.Add(Me.txtIP)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.DialogControl1)
        Me.Name = "CLServerUpload"
        Me.Text = "Lerneinheiten auf CommLearning Server stellen"
        Me.ResumeLayout(False)

    End Sub

End Class

End Namespace
