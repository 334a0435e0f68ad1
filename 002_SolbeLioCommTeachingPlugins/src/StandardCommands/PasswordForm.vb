' Shows a password panel in a docked window. Its button sets the containing form's dialog result
' to OK or Cancel from an administrator password check. The StandardCommands instance given to the
' constructor supplies that check and the help content.
Imports SolbeLio.CommTeaching.GUIExtensions


Namespace StandardCommands
Friend NotInheritable Class PasswordForm
    Inherits SolbeLio.CommTeaching.Docking.DockChild
    Private connection As StandardCommands
    Sub New(ByVal Connection As SolbeLio.CommTeaching.Plugins.StandardCommands.StandardCommands)
        MyBase.New()
        Me.InitializeComponent()
        Me.connection = Connection
    End Sub

    Public Event OKClicked()
    Private Sub HelpControl1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpControl1.Click
        If connection.HelpPlug Is Nothing Then
            MsgBox("Die Hilfe ist nicht verfügbar, bitte wenden Sie sich an Ihren Administrator oder fügen Sie das Hilfe- Plugin mit dem Pluginmanager unter ""Extras"", ""Optionen..."" unter ""Plugins"" ein.", MsgBoxStyle.Critical, "Hilfe nicht verfügbar")
        Else
            connection.HelpPlug.ShowContent(connection.ChangePassword)

        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' If the check fails, OKClicked is not raised and the result on the form found from
        ' MainForm becomes Cancel.
        If Not connection.SoftPlug.CheckAdminPassword() Then
            Me.MainForm.FindForm().DialogResult = DialogResult.Cancel
        Else
            ' Subscribers run before the result is set to OK.
            RaiseEvent OKClicked()
            Me.MainForm.FindForm().DialogResult = DialogResult.OK
        End If

        ' The fields are cleared after either outcome, so typed entries do not carry over.
        Me.txtPass.Clear()
        Me.txtPassComp.Clear()
        Me.txtUserName.Clear()
    End Sub
End Class
End Namespace
