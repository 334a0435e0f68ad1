Namespace Chat2
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RoomInfo
    Inherits SolbeLio.CommTeaching.Docking.DockChild

    'Form überschreibt den Löschvorgang der Basisklasse
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Hinweis: Die folgende Prozedur ist für den Windows-Formular-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows-Formular-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DialogControl1 As SolbeLio.CommTeaching.GUIExtensions.DialogControl
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtRoom As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Private components As System.ComponentModel.IContainer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(RoomInfo))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtRoom = New System.Windows.Forms.TextBox
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.DialogControl1 = New SolbeLio.CommTeaching.GUIExtensions.DialogControl
        Me.Label3 = New System.Windows.Forms.Label
        Me.MainForm.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainForm
        '
        Me.MainForm.Controls.Add(Me.Label3)
        Me.MainForm.Controls.Add(Me.DialogControl1)
        Me.MainForm.Controls.Add(Me.txtPassword)
        Me.MainForm.Controls.Add(Me.txtRoom)
        Me.MainForm.Controls.Add(Me.Label2)
        Me.MainForm.Controls.Add(Me.Label1)
        Me.MainForm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainForm.Name = "MainForm"
        Me.MainForm.Size = New System.Drawing.Size(322, 144)
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(40, 44)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Name:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(40, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 24)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Passwort:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtRoom
        '
        Me.txtRoom.Location = New System.Drawing.Point(144, 44)
        Me.txtRoom.Name = "txtRoom"
        Me.txtRoom.Size = New System.Drawing.Size(168, 20)
        Me.txtRoom.TabIndex = 2
        Me.txtRoom.Text = ""
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(144, 72)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(168, 20)
        Me.txtPassword.TabIndex = 4
        Me.txtPassword.Text = ""
        '
        'DialogControl1
        '
        Me.DialogControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DialogControl1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DialogControl1.ForeColor = System.Drawing.Color.Black
        Me.DialogControl1.Location = New System.Drawing.Point(0, 104)
        Me.DialogControl1.Name = "DialogControl1"
        Me.DialogControl1.Size = New System.Drawing.Size(322, 40)
        Me.DialogControl1.TabIndex = 5
        Me.DialogControl1.Text = "DialogControl1"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(304, 32)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Bitte geben Sie den Namen des Raumes ein. Optional können Sie auch ein Passwort e" & _
            "ingeben, um den Raum zu schützen."
        '
        'RoomInfo
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(322, 144)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "RoomInfo"
        Me.Text = "Raum erstellen/betreten"
        Me.MainForm.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
