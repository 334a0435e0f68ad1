Namespace PermissionManagement
Partial Friend NotInheritable Class frmCreateUser
    Inherits SolbeLio.CommTeaching.GUIExtensions.IconForm

#Region " Windows Form Designer generated code "

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            myc = Nothing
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
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtUsername As System.Windows.Forms.TextBox
    Friend WithEvents CtDialogControl1 As SolbeLio.CommTeaching.GUIExtensions.DialogControl
    Friend WithEvents HelpControl1 As SolbeLio.CommTeaching.GUIExtensions.HelpControl
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmCreateUser))
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtUsername = New System.Windows.Forms.TextBox
        Me.CtDialogControl1 = New SolbeLio.CommTeaching.GUIExtensions.DialogControl
        Me.HelpControl1 = New SolbeLio.CommTeaching.GUIExtensions.HelpControl
        Me.Label2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(73, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Name:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtUsername
        '
        Me.txtUsername.Location = New System.Drawing.Point(88, 32)
        Me.txtUsername.Name = "txtUsername"
        Me.txtUsername.Size = New System.Drawing.Size(224, 20)
        Me.txtUsername.TabIndex = 2
        Me.txtUsername.Text = ""
        '
        'CtDialogControl1
        '
        Me.CtDialogControl1.CancelText = "&Abbrechen"
        Me.CtDialogControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CtDialogControl1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtDialogControl1.Location = New System.Drawing.Point(0, 60)
        Me.CtDialogControl1.Name = "CtDialogControl1"
        Me.CtDialogControl1.OKText = "&OK"
        Me.CtDialogControl1.Size = New System.Drawing.Size(320, 40)
        Me.CtDialogControl1.TabIndex = 3
        '
        'HelpControl1
        '
        Me.HelpControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.HelpControl1.Location = New System.Drawing.Point(8, 69)
        Me.HelpControl1.Name = "HelpControl1"
        Me.HelpControl1.Size = New System.Drawing.Size(24, 24)
        Me.HelpControl1.TabIndex = 4
        Me.HelpControl1.Text = "HelpControl1"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(304, 24)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Legen Sie den Namen der Berechtigung fest."
        '
        'frmCreateUser
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(320, 100)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.HelpControl1)
        Me.Controls.Add(Me.CtDialogControl1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtUsername)
        Me.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCreateUser"
        Me.Text = "Neue Berechtigung erstellen"
        Me.ResumeLayout(False)

    End Sub
#End Region
    Friend WithEvents Label2 As System.Windows.Forms.Label

End Class
End Namespace
