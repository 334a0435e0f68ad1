' Shows the logon window and creates new users from it. The constructor brands the title, labels
' and picture for the current edition and records the running assembly's folder as RootDirectory,
' which every MasterLauncher call receives. DialogControl1's OK handler logs a user in after
' checking that the name is non-empty, that the user exists and that the password matches. Button1
' creates a user from the same two text boxes, but only once MasterLauncher.CheckAdminPasswort
' returns OK. Closing the form ends the current thread's message loop, so successful paths hide it
' instead.
Partial Friend Class MasterLogon

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        Me.Text = "SolbeLio " & SolbeLio.CommTeaching.Plugins.CommBase.Localization.CurrentSoftwareName & " " & SolbeLio.CommTeaching.Plugins.CommBase.Localization.CurrentEditionName
        Label1.Text = "Willkommen bei " & SolbeLio.CommTeaching.Plugins.CommBase.Localization.CurrentSoftwareName
        Label2.Text = "Geben Sie unten Ihren Benutzernamen und das zugehörige Passwort an. Falls Sie noch kein " & SolbeLio.CommTeaching.Plugins.CommBase.Localization.CurrentSoftwareName _
            & "- Benutzer sind, geben Sie bitte einen Benutzernamen und das dazugehörige Passwort ein und klicken Sie auf ""Neuer Benutzer..."""
        ' Exactly one of the two pictures is visible, chosen by Localization.IsCommTeaching.
        If SolbeLio.CommTeaching.Plugins.CommBase.Localization.IsCommTeaching Then
            CTPic.Visible = True
            CNAPic.Visible = False
        Else
            CTPic.Visible = False
            CNAPic.Visible = True
        End If

        ' The root comes from the assembly file's location, so it does not depend on the current
        ' working directory.
        RootDirectory = New System.IO.DirectoryInfo(New System.IO.FileInfo(Me.GetType().Assembly.Location).DirectoryName).FullName
        ' A backslash is added only when missing, so "C:\App" becomes "C:\App\" while "C:\App\"
        ' stays unchanged.
        If Not RootDirectory.EndsWith("\") Then RootDirectory &= "\"
    End Sub

    ''' <summary>
    ''' Set once in the constructor and read by both the create and logon handlers.
    ''' </summary>
    Private RootDirectory As String

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        'Alle benötigten Parameter sammeln
        If txtUserName.Text = "" Then
            MsgBox("Bitte geben Sie im Feld ""Benutzername:"" den Namen des Benutzers ein, den Sie erstellen wollen.", MsgBoxStyle.Exclamation, "Keinen Benutzernamen eingegeben")
            Exit Sub
        End If

        Dim st As String
        Dim rslt As DialogResult
        ' OK continues with creation, Cancel aborts silently, and Retry means the admin
        ' credentials were wrong. Any other result falls through and does nothing.
        rslt = MasterLauncher.CheckAdminPasswort("Um einen neuen Benutzer einrichten zu können, benötigen Sie das Administrationspasswort. Bitte geben Sie unten den Namen des " & _
                                           "Administratorbenutzers und das dazugehörige Passwort ein. (Standard: ""admin"" und ""admin"")")

        Select Case rslt
            Case DialogResult.OK
                Dim UI As New UserInfo
                Dim User = txtUserName.Text
                Dim Pass As String = txtPassword.Text

                st = User
                Dim Username As String = st
                st = Pass
                Dim Userpass As String = st

                If Username = "" Then
                    MsgBox("Bitte geben Sie einen gültigen Namen ein.", MsgBoxStyle.Exclamation, "Ungültiger Name")
                    Exit Sub
                End If

                'Nachdem alles feststeht, kann der Benutzer angelegt werden

                If Not MasterLauncher.CheckIfExists(RootDirectory, Username) Then
                    MasterLauncher.CreateUser(RootDirectory, Username, Userpass)

                    'Sofortiges Anmelden nach Anlegen des Benutzers
                    If MsgBox("Möchten Sie sich mit dem Benutzer """ & Username & """ jetzt anmelden?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Jetzt anmelden?") = MsgBoxResult.Yes Then
                        ' The form is hidden rather than closed, because closing would run
                        ' MasterLogon_Closing and exit the thread. The fields are cleared so the
                        ' form starts blank if it is shown again.
                        Me.Hide()
                        txtUserName.Text = ""
                        txtPassword.Text = ""
                        MasterLauncher.LogonUser(RootDirectory, Username)
                    End If
                Else
                    MsgBox("Der Benutzer """ & Username & """ existiert bereits. Bitte geben Sie einen anderen Namen an.", MsgBoxStyle.Exclamation, "Benutzer existiert bereits")
                    Exit Sub
                End If

            Case DialogResult.Cancel
                Exit Sub
            Case DialogResult.Retry
                MsgBox("Das angegebene Administrationspasswort oder der Administrationsbenutzername waren falsch.", MsgBoxStyle.Exclamation, "Falsches Passwort oder falscher Benutzername")
                Exit Sub
        End Select

    End Sub

    ''' <summary>
    ''' Each failure path sets e.Cancel and leaves the form visible, so the user can correct the
    ''' input and click OK again.
    ''' </summary>
    Private Sub DialogControl1_OkClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DialogControl1.OkClicked
        Dim st As String
        Dim Username As String
        Dim Userpass As String

        st = txtUserName.Text
        Username = st
        If Username = "" Then
            MsgBox("Bitte geben Sie Ihren Benutzernamen ein, bevor Sie sich anmelden.", MsgBoxStyle.Exclamation, "Kein Benutzername eingegeben")
            e.Cancel = True
            Exit Sub
        End If
        st = txtPassword.Text
        Userpass = st
        Dim A As Integer

        If Not MasterLauncher.CheckIfExists(RootDirectory, Username) Then
            MsgBox("Der Benutzer """ & Username & """ existiert nicht. Klicken Sie auf 'Neuer Benutzer...' um ihn zu erstellen.", MsgBoxStyle.Information, "Benutzer existiert nicht")
            e.Cancel = True
            Exit Sub
        End If

        ' The result is stored in an Integer, and "If A" treats any nonzero value as success and
        ' zero as failure.
        A = MasterLauncher.CheckUserPassword(RootDirectory, Username, Userpass)

        If A Then
            'Alles in Ordnung
            Me.Hide()
            txtUserName.Text = ""
            txtPassword.Text = ""
            MasterLauncher.LogonUser(RootDirectory, Username)
            Exit Sub
        Else
            MsgBox("Das angegebene Passwort oder der Benutzername sind falsch. Versuchen Sie es erneut.", MsgBoxStyle.Exclamation, "Falsches Passwort oder falscher Benutzername")
            e.Cancel = True
            Exit Sub
        End If

    End Sub

    Private Sub DialogControl1_CancelClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DialogControl1.CancelClicked
        ' Closing raises MasterLogon_Closing, so Cancel ends the thread's message loop.
        Me.Close()
    End Sub

    Private Sub MasterLogon_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' ExitThread stops this thread's message loop, which ends the logon UI whenever the form
        ' closes for any reason.
        System.Windows.Forms.Application.ExitThread()
    End Sub
End Class
