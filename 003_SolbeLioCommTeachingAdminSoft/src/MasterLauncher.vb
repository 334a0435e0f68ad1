Imports SolbeLio.CommTeaching.GUIExtensions
Imports SolbeLio.CommTeaching.Data
Imports SolbeLio.CommTeaching.GUIExtensions.Reporting
Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' Program entry point, logon and session lifecycle, and the per-user configuration files kept as
''' RootDir &amp; UserName &amp; CTExt.
''' </summary>
Module MasterLauncher
    ''' <summary>
    ''' Set by LogonUser and cleared by StopSoft. Nothing while no user is logged on.
    ''' </summary>
    Public MyMaster As MasterMain
    ''' <summary>
    ''' Created lazily by ShowLogonScreen and reused until StopSoft(False) disposes it.
    ''' </summary>
    Private MyLogon As MasterLogon
    Public MySplash As SplashScreen
    Public Const CTExt As String = ".ctc"

    ''' <summary>
    ''' Returns at once if the same executable is already running. Application.Run is called without
    ''' a form, so closing the logon window alone does not end the message loop.
    ''' </summary>
    Public Sub main()
        If PrevInstance() = True Then Return
        ' Registered before any form is shown, so unhandled UI-thread exceptions reach
        ' ThreadException.
        AddHandler Application.ThreadException, AddressOf ThreadException

        ShowLogonScreen()
        Application.Run()
    End Sub

    ''' <summary>
    ''' Builds a report of the OS version, installed version, edition and full exception text. It
    ''' shows the report through BugSender and thanks the user only when that dialog returns OK.
    ''' </summary>
    Public Sub ThreadException(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)

        Dim MyStr As String
        Dim InstalledVersion As String = "(n/a)"

        ' If the version lookup throws, the report still goes out with "(n/a)".
        Try
            InstalledVersion = extensions.MsiUpdater.GetVersionInstalled
        Catch ex As Exception
            InstalledVersion = "(n/a)"
        End Try
        MyStr = "Betriebssystem: " & Environment.OSVersion.ToString & vbNewLine & _
                        "Installierte Version: " & InstalledVersion & vbNewLine & _
                        "Installierte Edition: " & Plugins.CommBase.Localization.CurrentEditionName & vbNewLine & _
                        "Fehler: " & e.Exception.ToString

        If BugSender.ShowErrorInfo(MyStr) = Windows.Forms.DialogResult.OK Then
            MsgBox("Senden erfolgreich. Vielen Dank für Ihre Unterstützung! Falls Sie Ihren Namen oder Ihre Email- Adresse angegeben haben, werden " & _
              "wir Sie sobald wie möglich kontaktieren.", MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "Danke für Ihre Unterstützung")
        End If
    End Sub


    ''' <summary>
    ''' Only processes sharing this process's name are candidates. Of those, it returns True only
    ''' when another process's main module resolves to the same full path. Candidates whose module
    ''' can't be read are skipped, and if this process's own path can't be read the result is False.
    ''' </summary>
    Public Function PrevInstance() As Boolean
        Dim PrevProcs() As Process
        Dim Proc As Process
        Dim FilePath As String

        PrevProcs = Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)
        ' A count of one or fewer means this process is the only match.
        If PrevProcs.Length <= 1 Then
            PrevInstance = False
            Exit Function
        End If

        Try
            FilePath = New FileInfo(Process.GetCurrentProcess.MainModule.FileName).FullName
        Catch e As Exception
            Return False
        End Try

        For Each Proc In PrevProcs
            Try
                If Proc.Id <> Process.GetCurrentProcess.Id Then
                    If New FileInfo(Proc.MainModule.FileName).FullName = FilePath Then
                        Return True
                    End If
                End If
            Catch
            End Try
        Next

        Return False
    End Function

    ''' <summary>
    ''' Passing True keeps the logon form alive so it can be shown again after a failed logon.
    ''' Requires MyMaster to be set, and MyLogon too when passing False.
    ''' </summary>
    Public Sub StopSoft(ByVal DontDestroyLogoff As Boolean)
        If DontDestroyLogoff = False Then
            MyLogon.Close()
            MyLogon.Dispose()
            MyLogon = Nothing
        End If
        MyMaster.ShutDownSoftware()
        MyMaster.Dispose()
        MyMaster = Nothing
    End Sub

    Public Sub ShowLogonScreen()
        If MyLogon Is Nothing Then
            MyLogon = New MasterLogon
        End If
        ' Forces the handle to exist so Show and the focus call act on a created control.
        MyLogon.CreateControl()
        MyLogon.Show()
        MyLogon.txtUserName.Focus()
    End Sub

    Public Sub CreateUser(ByVal RootDir As String, ByVal UserName As String, ByVal UserPassword As String)
        Dim tmpcfg As New extensions.Config.Config

        tmpcfg.UserName = UserName
        tmpcfg.UserPassword = UserPassword
        tmpcfg.SaveToFile(RootDir & UserName & CTExt, True)
    End Sub

    ''' <summary>
    ''' File.Delete does not throw for a missing file, so this also returns True when there was
    ''' nothing to delete. False only reflects an exception.
    ''' </summary>
    Public Function DeleteUser(ByVal RootDir As String, ByVal UserName As String) As Boolean
        Try
            File.Delete(RootDir & UserName & CTExt)
            Return True
        Catch
            Return False
        End Try
    End Function

    Public Function CheckIfExists(ByVal RootDir As String, ByVal UserName As String) As Boolean
        Return File.Exists(RootDir & UserName & CTExt)
    End Function

    Public Sub LogonUser(ByVal RootDir As String, ByVal Username As String)

        ' Invalidate followed by Update paints the splash immediately, before StartSoftware blocks
        ' the thread.
        MySplash = New SplashScreen
        MySplash.CreateControl()
        MySplash.Show()
        MySplash.Invalidate()
        MySplash.Update()

        MyMaster = New MasterMain()
        ' The shared "CommTech.ctg" file is read from the same RootDir as the user file.
        If MyMaster.StartSoftware(RootDir & Username & CTExt, RootDir & "CommTech.ctg", Username) = True Then
            MySplash.Close()
        Else
            MySplash.Close()
            MsgBox("Der Benutzer " & Username & " konnte nicht geladen werden.", MsgBoxStyle.Exclamation, "Benutzer konnte nicht geladen werden")
            ' Tears down the master but keeps the logon form so ShowLogonScreen can reuse it.
            StopSoft(True)
            ShowLogonScreen()
        End If
    End Sub

    Public Function CheckUserPassword(ByVal RootDir As String, ByVal Username As String, ByVal UserPassword As String) As Boolean
        Dim Conf As extensions.Config.Config
        Conf = New extensions.Config.Config

        If Conf.LoadFromFile(RootDir & Username & CTExt, False) = False Then
            MsgBox("Die Konfiguration konnte nicht geladen werden.", MsgBoxStyle.Information, "Konfiguration konnte nicht geladen werden")
            Return False
        End If


        ' The password must match exactly, while the user name is compared case-insensitively, so
        ' "Admin" matches "admin". When the check fails, the function ends without a Return and
        ' yields the default False.
        If Conf.UserPassword = UserPassword AndAlso Conf.UserName.ToLower = Username.ToLower Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' Reads the encrypted administrator name and password from HKCU; CreateSubKey opens the key,
    ''' creating it if absent. If either value is absent it returns OK without prompting. Otherwise
    ''' it prompts: matching input gives OK, a mismatch gives Retry, and cancelling the dialog gives
    ''' Cancel.
    ''' </summary>
    Public Function CheckAdminPasswort(ByVal reason As String) As DialogResult
        Dim MainUser As UserInfo
        Dim RegEntries As RegistryKey
        Dim WinName As Byte()
        Dim WinPass As Byte()
        Dim UserName As String
        Dim UserPass As String
        Dim MessageWinName As String
        Dim MessageWinPass As String
        Dim dresult As DialogResult

        MainUser = New UserInfo
        RegEntries = Registry.CurrentUser.CreateSubKey("Software\SolbeLio\CommTeaching\2.0\Security\MainUser")
        ' The values are cast to Byte(), so they must be stored as binary registry values.
        WinName = CType(RegEntries.GetValue("UserName", Nothing), Byte())
        WinPass = CType(RegEntries.GetValue("UserPassword", Nothing), Byte())
        RegEntries.Close()

        If (WinName Is Nothing) OrElse (WinPass Is Nothing) Then
            UserName = "admin"
            UserPass = "admin"
            Return DialogResult.OK
        End If

        UserName = Encryption.DecypherBytesToString(WinName)
        UserPass = Encryption.DecypherBytesToString(WinPass)

        dresult = MainUser.ShowInfo(MessageWinName, MessageWinPass, "Passwortabfrage", reason, "Administrator:", "Passwort:")

        If dresult = DialogResult.OK Then
            If (MessageWinName = UserName AndAlso MessageWinPass = UserPass) Then
                Return DialogResult.OK
            Else
                If (WinName Is Nothing) AndAlso (WinPass Is Nothing) Then
                    Return DialogResult.OK
                Else
                    Return DialogResult.Retry
                End If
            End If
        Else
            Return DialogResult.Cancel
        End If
    End Function
End Module
