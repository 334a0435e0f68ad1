Namespace CommLearning.Editor.Elements
Partial Class frmA
    Inherits SolbeLio.CommTeaching.Docking.DockChild

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboType As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtAdd As System.Windows.Forms.TextBox
    Friend WithEvents txtCap As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtAdd = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cboType = New System.Windows.Forms.ComboBox
        Me.txtCap = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.MainForm.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainForm
        '
        Me.MainForm.Controls.Add(Me.Label2)
        Me.MainForm.Controls.Add(Me.cboType)
        Me.MainForm.Controls.Add(Me.txtCap)
        Me.MainForm.Controls.Add(Me.Label1)
        Me.MainForm.Controls.Add(Me.Label3)
        Me.MainForm.Controls.Add(Me.txtAdd)
        Me.MainForm.Controls.Add(Me.Button1)
        Me.MainForm.Name = "MainForm"
        Me.MainForm.Size = New System.Drawing.Size(432, 77)
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(0, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 20)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Adresse:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtAdd
        '
        Me.txtAdd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAdd.Location = New System.Drawing.Point(56, 28)
        Me.txtAdd.Name = "txtAdd"
        Me.txtAdd.Size = New System.Drawing.Size(344, 20)
        Me.txtAdd.TabIndex = 3
        Me.txtAdd.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 20)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Typ:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboType
        '
        Me.cboType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboType.ItemHeight = 13
        Me.cboType.Items.AddRange(New Object() {"Nächste Seite", "Vorherige Seite", "Nächste Lektion", "Vorherige Lektion", "Andere Seite", "Internetadresse", "FTP-Adresse", "E-Mail", "(Benutzerdefniert)", "(Datei)"})
        Me.cboType.Location = New System.Drawing.Point(56, 0)
        Me.cboType.Name = "cboType"
        Me.cboType.Size = New System.Drawing.Size(376, 21)
        Me.cboType.TabIndex = 1
        '
        'txtCap
        '
        Me.txtCap.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCap.Location = New System.Drawing.Point(56, 56)
        Me.txtCap.Name = "txtCap"
        Me.txtCap.Size = New System.Drawing.Size(376, 20)
        Me.txtCap.TabIndex = 5
        Me.txtCap.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(0, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 20)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Text:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button1.Location = New System.Drawing.Point(408, 28)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(24, 20)
        Me.Button1.TabIndex = 6
        Me.Button1.Text = "..."
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = "Alle Dateien|*.*"
        Me.OpenFileDialog1.Title = "Datei auswählen"
        '
        'frmA
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(432, 76)
        Me.Name = "frmA"
        Me.Text = "A"
        Me.MainForm.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
