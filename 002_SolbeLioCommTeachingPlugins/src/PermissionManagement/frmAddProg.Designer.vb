Namespace PermissionManagement
Partial Friend NotInheritable Class frmAddProg
    Inherits SolbeLio.CommTeaching.GUIExtensions.IconForm

#Region " Windows Form Designer generated code "

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents CtDialogControl1 As SolbeLio.CommTeaching.GUIExtensions.DialogControl
    Private WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Private WithEvents Button1 As System.Windows.Forms.Button
    Private WithEvents lblHash As System.Windows.Forms.Label
    Private WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents txtHash As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAddProg))
        Me.Label1 = New System.Windows.Forms.Label
        Me.CtDialogControl1 = New SolbeLio.CommTeaching.GUIExtensions.DialogControl
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.lblHash = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtHash = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(7, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(273, 30)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Bitte wählen Sie das entsprechende Programm aus und geben Sie eine Beschreibung f" & _
            "ür die Datei ein."
        '
        'CtDialogControl1
        '
        Me.CtDialogControl1.CancelText = "&Abbrechen"
        Me.CtDialogControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CtDialogControl1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtDialogControl1.ForeColor = System.Drawing.Color.Black
        Me.CtDialogControl1.Location = New System.Drawing.Point(0, 144)
        Me.CtDialogControl1.Name = "CtDialogControl1"
        Me.CtDialogControl1.OKText = "&OK"
        Me.CtDialogControl1.Size = New System.Drawing.Size(288, 40)
        Me.CtDialogControl1.TabIndex = 6
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = "Anwendungen|*.exe"
        Me.OpenFileDialog1.Title = "Anwendung auswählen"
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(144, 56)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(136, 20)
        Me.txtDescription.TabIndex = 2
        Me.txtDescription.Text = "Beschreibung"
        '
        'Button1
        '
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button1.Location = New System.Drawing.Point(152, 112)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(128, 24)
        Me.Button1.TabIndex = 5
        Me.Button1.Text = "Programm auswählen..."
        '
        'lblHash
        '
        Me.lblHash.Location = New System.Drawing.Point(8, 84)
        Me.lblHash.Name = "lblHash"
        Me.lblHash.Size = New System.Drawing.Size(128, 20)
        Me.lblHash.TabIndex = 3
        Me.lblHash.Text = "Hash:"
        Me.lblHash.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(128, 20)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Beschreibung:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtHash
        '
        Me.txtHash.Location = New System.Drawing.Point(144, 84)
        Me.txtHash.Name = "txtHash"
        Me.txtHash.ReadOnly = True
        Me.txtHash.Size = New System.Drawing.Size(136, 20)
        Me.txtHash.TabIndex = 4
        Me.txtHash.Text = ""
        '
        'frmAddProg
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(288, 184)
        Me.Controls.Add(Me.txtHash)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.lblHash)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.CtDialogControl1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label3)
        Me.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddProg"
        Me.Text = "Programm zur Liste hinzufügen"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
