''' <summary>
''' The dialog that asks for a user name and a password (administrator check, new user, password
''' change, unlocking the software). One instance can be shown more than once; the fields keep
''' their text until the caller clears them.
''' </summary>
Partial Friend NotInheritable Class UserInfo

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Shows the dialog with the given title and text. On OK the entered name and password are
    ''' handed back through UserName and Password; otherwise they are left as they were.
    ''' </summary>
    Public Function ShowInfo(ByRef UserName As String, ByRef Password As String, ByVal Title As String, ByVal SubTitle As String, _
                             Optional ByVal NameLabel As String = "Benutzername:", Optional ByVal PasswordLabel As String = "Passwort:") As DialogResult
        Me.Text = Title
        Label1.Text = Title
        Label2.Text = SubTitle
        Label3.Text = NameLabel
        Label4.Text = PasswordLabel
        ActiveControl = If(txtUserName.Enabled, txtUserName, txtPassword)

        Dim Result As DialogResult = ShowDialog()
        If Result = DialogResult.OK Then
            UserName = txtUserName.Text
            Password = txtPassword.Text
        End If
        Return Result
    End Function
End Class
