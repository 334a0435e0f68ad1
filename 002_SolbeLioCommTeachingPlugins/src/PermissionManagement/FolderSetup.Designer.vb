Imports SolbeLio.CommTeaching.Plugins.CommBase

Namespace PermissionManagement
Partial Class FolderSetup

#Region "Dispose"

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            MyConnection = Nothing
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

#Region " Von Windows Form Designer generierter Code "

    'Hinweis: Die folgende Prozedur ist für den Windows Form Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    Friend WithEvents CtDialogControl1 As CommTeaching.GUIExtensions.DialogControl
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents HelpControl1 As CommTeaching.GUIExtensions.HelpControl
    Friend WithEvents cmdChoose As System.Windows.Forms.Button
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdDisable As System.Windows.Forms.Button
    'Wird vom Windows Form Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Zum Ändern der Prozedur können Sie den Windows Form Designer verwenden.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FolderSetup))
        Me.CtDialogControl1 = New CommTeaching.GUIExtensions.DialogControl
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.cmdChoose = New System.Windows.Forms.Button
        Me.cmdClear = New System.Windows.Forms.Button
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.HelpControl1 = New CommTeaching.GUIExtensions.HelpControl
        Me.cmdDisable = New System.Windows.Forms.Button
        Me.MainForm.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainForm
        '
        Me.MainForm.Controls.Add(Me.HelpControl1)
        Me.MainForm.Controls.Add(Me.CtDialogControl1)
        Me.MainForm.Controls.Add(Me.Label11)
        Me.MainForm.Controls.Add(Me.Label9)
        Me.MainForm.Controls.Add(Me.Label12)
        Me.MainForm.Controls.Add(Me.Label10)
        Me.MainForm.Controls.Add(Me.Label14)
        Me.MainForm.Controls.Add(Me.cmdChoose)
        Me.MainForm.Controls.Add(Me.cmdClear)
        Me.MainForm.Controls.Add(Me.cmdDisable)
        Me.MainForm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainForm.Name = "MainForm"
        Me.MainForm.Size = New System.Drawing.Size(584, 208)
        '
        'CtDialogControl1
        '
        Me.CtDialogControl1.CancelText = "&Abbrechen"
        Me.CtDialogControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CtDialogControl1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtDialogControl1.ForeColor = System.Drawing.Color.Black
        Me.CtDialogControl1.Location = New System.Drawing.Point(0, 168)
        Me.CtDialogControl1.Name = "CtDialogControl1"
        Me.CtDialogControl1.OKText = "&OK"
        Me.CtDialogControl1.Size = New System.Drawing.Size(584, 40)
        Me.CtDialogControl1.TabIndex = 8
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(224, 80)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(352, 16)
        Me.Label10.TabIndex = 3
        Me.Label10.Text = "(Sie haben noch keinen Ordner festgelegt)"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(8, 80)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(208, 16)
        Me.Label14.TabIndex = 2
        Me.Label14.Text = "Aktueller Hauptordner:"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmdChoose
        '
        Me.cmdChoose.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdChoose.Location = New System.Drawing.Point(360, 104)
        Me.cmdChoose.Name = "cmdChoose"
        Me.cmdChoose.Size = New System.Drawing.Size(104, 24)
        Me.cmdChoose.TabIndex = 5
        Me.cmdChoose.Text = "Ordner wählen..."
        '
        'cmdClear
        '
        Me.cmdClear.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdClear.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClear.Location = New System.Drawing.Point(248, 104)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(104, 24)
        Me.cmdClear.TabIndex = 4
        Me.cmdClear.Text = "Alle Ordner leeren"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(8, 136)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(568, 32)
        Me.Label12.TabIndex = 7
        Me.Label12.Text = "Einem Benutzer können Sie Zugriff auf einen Ordner gewähren, indem Sie ihm eine B" & _
            "erechtigung mit Zugriff auf die freigegebenen Ordner zuweisen. Mehr dazu finden " & _
            "Sie in der Hilfe."
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(8, 56)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(568, 16)
        Me.Label11.TabIndex = 1
        Me.Label11.Text = "Um den Ordner zu ändern oder festzulegen, klicken Sie bitte auf ""Ordner wählen""." & _
            ""
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 8)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(568, 40)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = ("Alle " + Localization.CurrentSoftwareName + "- Ordner werden auf einem Computer abgelegt. Damit die Be" & _
            "nutzer auf diese Computer zugreifen können, muss ein Hauptordner, in dem alle " + _
            Localization.CurrentSoftwareName + "- Ordner erstellt werden, per Netzwerk freigegebe" & _
            "n sein. Wie Sie in Windows einen Ordner freigeben erfahren Sie in der Hilfe.")
        '
        'HelpControl1
        '
        Me.HelpControl1.Location = New System.Drawing.Point(8, 176)
        Me.HelpControl1.Name = "HelpControl1"
        Me.HelpControl1.Size = New System.Drawing.Size(24, 24)
        Me.HelpControl1.TabIndex = 9
        Me.HelpControl1.Text = "HelpControl1"
        '
        'cmdDisable
        '
        Me.cmdDisable.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdDisable.Location = New System.Drawing.Point(472, 104)
        Me.cmdDisable.Name = "cmdDisable"
        Me.cmdDisable.Size = New System.Drawing.Size(104, 24)
        Me.cmdDisable.TabIndex = 6
        Me.cmdDisable.Text = "Deaktivieren"
        '
        'FolderSetup
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(584, 208)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FolderSetup"
        Me.Text = "Rechtemanagement: Ordnerfreigabe einrichten"
        Me.MainForm.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
