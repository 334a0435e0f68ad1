' Applies machine-wide folder-sharing and drive-lock settings. For each user session, it creates
' and shares folders for that user and their group on a server path, and redirects the user's
' Personal shell folder. The calls are expected in a set order. SetRights stores an impersonation
' token, checks that the server path can be listed, and shares the general and teacher folders.
' LocalLogon and LocalLogoff then bracket each user session, and UnsetRights undoes the
' machine-wide part. These calls share state through instance fields: HasAccess, the token, the
' last group and user, and the folder paths created for them. ToString and FromString turn the
' settings into a separator-joined string and back, and a small typed collection of ProcessRule
' items follows.
Option Strict On
Option Explicit On 

Imports Microsoft.Win32

Imports SolbeLio.CommTeaching.Plugins.Logging.LoggingPlugin
Imports SolbeLio.CommTeaching.Plugins.CommBase

Namespace PermissionManagement

''' <exclude/>
Public NotInheritable Class FolderAccessInfo

    Public Shared ReadOnly Property UserFolderName() As String
        Get
            If Localization.IsCommTeaching Then
                Return "Schüler- Ordner"
            Else
                Return "Arbeits- Ordner"
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the same name in both modes.
    ''' </summary>
    Public Shared ReadOnly Property GeneralFolderName() As String
        Get
            If Localization.IsCommTeaching Then
                Return "Allgemeiner Ordner"
            Else
                Return "Allgemeiner Ordner"
            End If
        End Get
    End Property

    ''' <summary>
    ''' Created and shared by SetRights next to the general folder.
    ''' </summary>
    Public Shared ReadOnly Property TeacherFolderName() As String
        Get
            If Localization.IsCommTeaching Then
                Return "Lehrer- Ordner"
            Else
                Return "Administrator- Ordner"
            End If
        End Get
    End Property

    ''' <summary>
    ''' Parent folder of one subfolder per group, created in LocalLogon.
    ''' </summary>
    Public Shared ReadOnly Property GroupFolderName() As String
        Get
            If Localization.IsCommTeaching Then
                Return "Klassen- Ordner"
            Else
                Return "Gruppen- Ordner"
            End If
        End Get
    End Property

    ''' <summary>
    ''' Shell notification entry point. It is declared Ansi so the two path strings are marshalled
    ''' as ANSI, matching the SHCNF_PATHA flag that LinkMyDocuments passes.
    ''' </summary>
    Private Declare Ansi Function SHChangeNotify Lib "shell32.dll" (ByVal wEventId As Integer, ByVal uFlags As Integer, ByRef dwItem1 As String, ByRef dwItem2 As String) As Integer

    ''' <summary>
    ''' Windows shell flag and event values for SHChangeNotify.
    ''' </summary>
    Private Const SHCNF_PATHA As Integer = &H1
    Private Const SHCNE_UPDATEITEM As Integer = &H2000
    Private Const SHCNF_FLUSHNOWAIT As Integer = &H2000
    Private Const SHCNF_FLUSH As Integer = &H1000
    Private Const SHCNE_RENAMEFOLDER As Integer = &H20000

    ''' <summary>
    ''' Set by SetRights once the server path could be listed. LocalLogon returns at once while this
    ''' is False, and UnsetRights and LocalLogoff only remove shares when it is True.
    ''' </summary>
    Private HasAccess As Boolean
    ''' <summary>
    ''' Token impersonated around file-system and share calls on NT. IntPtr.Zero means the calls run
    ''' under the process identity. UnsetRights clears it.
    ''' </summary>
    Private _UserToken As IntPtr
    ''' <summary>
    ''' Group and user of the current logon. LocalLogon compares them to skip a repeated logon, and
    ''' LocalLogoff checks them to see that a logon was recorded.
    ''' </summary>
    Private _Group As String
    Private _User As String
    ''' <summary>
    ''' Folders shared at logon. LocalLogoff removes these shares, and _UserPath is also the folder
    ''' that Personal is redirected to.
    ''' </summary>
    Private _GroupPath As String
    Private _UserPath As String
    ''' <summary>
    ''' Network path of the server share. SetRights appends a trailing backslash because folder
    ''' names are concatenated directly onto it.
    ''' </summary>
    Public ServerRootPath As String


    ''' <summary>
    ''' Reverses SetRights. Under the stored token it removes the general and teacher shares; on
    ''' Windows 9x or NT before version 5 it removes the single share at the root of ServerRootPath
    ''' instead. Then, on NT, it unlocks CD and floppy drives whatever HasAccess is, and forgets the
    ''' token. CurrentUserKey is not read.
    ''' </summary>
    Public Sub UnsetRights(ByVal CurrentUserKey As RegistryKey)

        If HasAccess Then

            If HasGeneralFolder OrElse HasTeacherFolder Then
                Dim MyIdentity As System.Security.Principal.WindowsImpersonationContext

                If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Not _UserToken.Equals(IntPtr.Zero) Then
                    MyIdentity = System.Security.Principal.WindowsIdentity.Impersonate(_UserToken)

                End If

                ' The parent walk stops at the path root, e.g. C:\Schule\Daten\ gives C:\,
                ' matching the root that SetRights shared on these older systems.
                If Environment.OSVersion.Platform = PlatformID.Win32Windows OrElse Environment.OSVersion.Version.Major < 5 Then
                    If System.IO.Directory.Exists(Me.ServerRootPath) Then
                        Dim MyDirInfo As New System.IO.DirectoryInfo(Me.ServerRootPath)
                        While Not MyDirInfo.Parent Is Nothing
                            MyDirInfo = MyDirInfo.Parent
                        End While
                        FolderSharer.RemoveShare(MyDirInfo.FullName)
                    End If
                Else

                    FolderSharer.RemoveShare(Me.ServerRootPath & GeneralFolderName)
                    FolderSharer.RemoveShare(Me.ServerRootPath & TeacherFolderName)

                End If
                ' Undo is called under the same condition that decided whether Impersonate ran
                ' above.
                If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Not _UserToken.Equals(IntPtr.Zero) Then
                    MyIdentity.Undo()

                End If
            End If
        End If
        ' Runs outside the access checks, so on NT the drive locks from SetRights are released
        ' even when no folders were shared.
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then
            VolumeLocking.UnLockCDs()
            VolumeLocking.UnLockFloppys()
        End If
        _UserToken = IntPtr.Zero
    End Sub


    ''' <summary>
    ''' Stores the token for later logon calls. If ServerRootPath is set and a general or teacher
    ''' folder is wanted, it impersonates, checks that the path can be listed, and creates and
    ''' shares or removes the folders; HasAccess records the outcome. The drive-lock step at the end
    ''' runs on NT whatever happened before.
    ''' </summary>
    Public Sub SetRights(ByVal UserToken As IntPtr, ByVal CurrentUserKey As RegistryKey)
        Dim MyIdentity As System.Security.Principal.WindowsImpersonationContext
        _UserToken = UserToken

        ''Server.RootPath ist die Angabe für den Netzpfad zur Groupshare des Servers
        If Me.ServerRootPath <> "" Then

            ''setzt voraus, dass am Ende des Server.Groupshare ein Backslash steht
            If Not ServerRootPath.EndsWith("\") Then ServerRootPath &= "\"

            ''Versuch auf die File-Share zuzugreifen
            If Me.HasGeneralFolder OrElse Me.HasTeacherFolder Then
                ' Impersonating makes the existence check, folder creation and share calls run
                ' with the token's rights instead of the process's.
                If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Not UserToken.Equals(IntPtr.Zero) Then
                    MyIdentity = System.Security.Principal.WindowsIdentity.Impersonate(UserToken)

                End If
                ' Failure here leaves HasAccess False, which turns later LocalLogon calls into
                ' no-ops, and is logged in the Else branch.
                If CheckAccess(ServerRootPath) Then

                    Me.HasAccess = True

                    ' On Windows 9x or NT before version 5, the root of the server path is shared
                    ' once if any folder kind is enabled, and otherwise that share is removed.
                    If Environment.OSVersion.Platform = PlatformID.Win32Windows OrElse Environment.OSVersion.Version.Major < 5 Then


                        Dim MyDirInfo As New System.IO.DirectoryInfo(Me.ServerRootPath)
                        While Not MyDirInfo.Parent Is Nothing
                            MyDirInfo = MyDirInfo.Parent
                        End While
                        If Me.HasGroupFolder OrElse Me.HasGeneralFolder OrElse Me.HasPupilFolder OrElse Me.HasTeacherFolder Then
                            FolderSharer.AddShare(MyDirInfo.FullName, "Dateifreigabe")
                        Else
                            FolderSharer.RemoveShare(MyDirInfo.FullName)
                        End If
                    Else
                        ' On Windows 2000 and later, each enabled folder is created if absent and
                        ' shared under its display name, and a disabled one has its share removed.
                        ' A failed creation is logged, but the share call is still made.
                        If Me.HasGeneralFolder Then
                            Try
                                If Not System.IO.Directory.Exists(ServerRootPath & GeneralFolderName) Then
                                    System.IO.Directory.CreateDirectory(ServerRootPath & GeneralFolderName)
                                End If
                            Catch
                                If Not PermissionManagementPlugin.LoggingDelegate Is Nothing Then
                                    PermissionManagementPlugin.LoggingDelegate(ErrorImportance.MustSolve, ErrorType.Crash, ErrorSource.SystemError, "Fehler in Ordnerfreigabe: Virtueller Ordner """ & ServerRootPath & GeneralFolderName & """ konnte nicht eingerichtet werden", "Geben Sie den " & Localization.CurrentSoftwareName & " Hauptordner ohne Schreibschutz frei.", 0, "Rechtemanagement", "Lokaler Computer")
                                End If
                            End Try
                            FolderSharer.AddShare(ServerRootPath & GeneralFolderName, GeneralFolderName)
                        Else
                            FolderSharer.RemoveShare(ServerRootPath & GeneralFolderName)
                        End If


                        If Me.HasTeacherFolder Then
                            Try
                                If Not System.IO.Directory.Exists(ServerRootPath & TeacherFolderName) Then
                                    System.IO.Directory.CreateDirectory(ServerRootPath & TeacherFolderName)
                                End If
                            Catch
                                If Not PermissionManagementPlugin.LoggingDelegate Is Nothing Then
                                    PermissionManagementPlugin.LoggingDelegate(ErrorImportance.MustSolve, ErrorType.Crash, ErrorSource.SystemError, "Fehler in Ordnerfreigabe: Virtueller Ordner """ & ServerRootPath & TeacherFolderName & """ konnte nicht eingerichtet werden", "Geben Sie den " & Localization.CurrentSoftwareName & " Hauptordner ohne Schreibschutz frei.", 0, "Rechtemanagement", "Lokaler Computer")

                                End If
                            End Try
                            FolderSharer.AddShare(ServerRootPath & TeacherFolderName, TeacherFolderName)
                        Else
                            FolderSharer.RemoveShare(ServerRootPath & TeacherFolderName)
                        End If

                    End If
                Else

                    ''Versuch ist fehlgeschlagen, setzt sie auf FALSE
                    Me.HasAccess = False
                    If Not PermissionManagementPlugin.LoggingDelegate Is Nothing Then
                        PermissionManagementPlugin.LoggingDelegate(ErrorImportance.Error, ErrorType.Crash, ErrorSource.SystemError, "Fehler in Ordnerfreigabe: Ordner """ & ServerRootPath & """ konnte nicht erreicht werden.", "Stellen Sie sicher, dass alle Computer auf den Ordner Zugriff haben.", 0, "Rechtemanagement", "Lokaler Computer")
                    End If
                End If

                If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Not UserToken.Equals(IntPtr.Zero) Then
                    MyIdentity.Undo()
                End If


            End If

        End If
        ' Placed outside the access checks so the drive locks follow DisallowCDRoms and
        ' DisallowFloppy even when the server path is empty or unreachable.
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then

            'Rechnerübergreifende Configuration, muss auch nach User-Logout wirksam bleiben

            If Not Me.DisallowCDRoms Then
                VolumeLocking.UnLockCDs()
            Else
                VolumeLocking.LockCDs()
            End If
            If Not Me.DisallowFloppy Then
                VolumeLocking.UnLockFloppys()
            Else
                VolumeLocking.LockFloppys()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Returns True only if the path exists and its subdirectories can be listed. Any exception,
    ''' such as access denied, counts as no access.
    ''' </summary>
    Private Shared Function CheckAccess(ByVal Path As String) As Boolean
        Try
            If System.IO.Directory.Exists(Path) Then
                ' The listing is discarded. The call is there to prove read permission, which
                ' Directory.Exists alone does not show.
                System.IO.Directory.GetDirectories(Path)
                Return True
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function


    ''' <summary>
    ''' Sets up the folders for a user logging on. It needs HasAccess from SetRights, skips a repeat
    ''' of the same group and user, and strips invalid path characters from both names. Under the
    ''' stored token it then creates and shares the user and group folders before redirecting
    ''' Personal through LinkMyDocuments. CurrentUserKey is passed on to that call.
    ''' </summary>
    Public Sub LocalLogon(ByVal Group As String, ByVal User As String, ByVal CurrentUserKey As RegistryKey)
        Dim MyIdentity As System.Security.Principal.WindowsImpersonationContext

        If Not HasAccess Then
            Return
        End If
        ' Same pair as the last logon, so the folders are already in place. LocalLogoff clears the
        ' pair, so a later logon by the same user runs again.
        If Group = _Group AndAlso User = _User Then Exit Sub

        ' Stored before the feature check below, so even an early exit records this logon for
        ' LocalLogoff.
        _Group = Group
        _User = User


        If Not Me.HasGroupFolder AndAlso Not Me.HasPupilFolder AndAlso Not Me.LinkDocuments Then
            Exit Sub
        End If

        If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Not _UserToken.Equals(IntPtr.Zero) Then
            MyIdentity = System.Security.Principal.WindowsIdentity.Impersonate(_UserToken)

        End If

        ' Removes \ / : ? " < > |, so a name cannot add path levels; e.g. group '5a/b' becomes
        ' '5ab'. A name that ends up empty skips its folder below.
        Dim GroupFolder As String = System.Text.RegularExpressions.Regex.Replace(Group, "[\\/:?""<>|]", "")
        Dim UserFolder As String = System.Text.RegularExpressions.Regex.Replace(User, "[\\/:?""<>|]", "")
        Dim Folder As String

        If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version.Major > 4 Then 'NT ab Windows 2000

            'Check Folders
            'User Folder
            If Me.HasPupilFolder AndAlso GroupFolder <> "" AndAlso UserFolder <> "" Then
                Folder = Me.ServerRootPath & FolderAccessInfo.UserFolderName & "\" & GroupFolder & "\" & UserFolder
                Try
                    If Not System.IO.Directory.Exists(Folder) Then System.IO.Directory.CreateDirectory(Folder)
                Catch
                    ' With a logging delegate set, the error is logged, impersonation is undone
                    ' and the method returns. Without one, execution continues to the share and
                    ' redirect steps.
                    If Not PermissionManagementPlugin.LoggingDelegate Is Nothing Then
                        PermissionManagementPlugin.LoggingDelegate(ErrorImportance.MustSolve, ErrorType.Crash, ErrorSource.SystemError, "Fehler in Ordnerfreigabe: Virtueller Ordner """ & Folder & """ konnte nicht eingerichtet werden", "Geben Sie den " & Localization.CurrentSoftwareName & " Hauptordner ohne Schreibschutz frei.", 0, "Rechtemanagement", "Lokaler Computer")
                        If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Not _UserToken.Equals(IntPtr.Zero) Then MyIdentity.Undo()
                        Exit Sub
                    End If
                End Try

                ' Kept for LocalLogoff's share removal and as the target of the Personal redirect.
                _UserPath = Folder
                FolderSharer.AddShare(Folder, FolderAccessInfo.UserFolderName)
            End If

            'Group Folder
            If Me.HasGroupFolder AndAlso GroupFolder <> "" Then
                Folder = Me.ServerRootPath & FolderAccessInfo.GroupFolderName & "\" & GroupFolder
                Try
                    If Not System.IO.Directory.Exists(Folder) Then System.IO.Directory.CreateDirectory(Folder)
                Catch
                    If Not PermissionManagementPlugin.LoggingDelegate Is Nothing Then
                        PermissionManagementPlugin.LoggingDelegate(ErrorImportance.MustSolve, ErrorType.Crash, ErrorSource.SystemError, "Fehler in Ordnerfreigabe: Virtueller Ordner """ & Folder & """ konnte nicht eingerichtet werden", "Geben Sie den " & Localization.CurrentSoftwareName & " Hauptordner ohne Schreibschutz frei.", 0, "Rechtemanagement", "Lokaler Computer")
                        If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Not _UserToken.Equals(IntPtr.Zero) Then MyIdentity.Undo()
                        Exit Sub
                    End If
                End Try

                _GroupPath = Folder
                FolderSharer.AddShare(Folder, FolderAccessInfo.GroupFolderName)
            End If

        Else    'Windows 9x oder NT4

            ' On Windows 9x and NT4, only the user folder is created, whether or not
            ' HasPupilFolder is set. Nothing is shared here, because SetRights shared the whole
            ' root on these systems.
            If GroupFolder <> "" AndAlso UserFolder <> "" Then
                Folder = Me.ServerRootPath & FolderAccessInfo.UserFolderName & "\" & GroupFolder & "\" & UserFolder
                Try
                    If Not System.IO.Directory.Exists(Folder) Then System.IO.Directory.CreateDirectory(Folder)
                Catch
                    If Not PermissionManagementPlugin.LoggingDelegate Is Nothing Then
                        PermissionManagementPlugin.LoggingDelegate(ErrorImportance.MustSolve, ErrorType.Crash, ErrorSource.SystemError, "Fehler in Ordnerfreigabe: Virtueller Ordner """ & Folder & """ konnte nicht eingerichtet werden", "Geben Sie den " & Localization.CurrentSoftwareName & " Hauptordner ohne Schreibschutz frei.", 0, "Rechtemanagement", "Lokaler Computer")
                        If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Not _UserToken.Equals(IntPtr.Zero) Then MyIdentity.Undo()
                        Exit Sub
                    End If
                End Try

                _UserPath = Folder
            End If
        End If

        ' Runs even when no folder was created in this call; LinkMyDocuments then uses whatever
        ' _UserPath holds.
        Me.LinkMyDocuments(CurrentUserKey)

        If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Not _UserToken.Equals(IntPtr.Zero) Then
            MyIdentity.Undo()

        End If
    End Sub


    ''' <summary>
    ''' Undoes a LocalLogon. On Windows 2000 and later it removes the user and group shares under
    ''' the token. It then restores the Personal folder if linking is on, and clears the stored
    ''' group and user. It does nothing if no logon was recorded.
    ''' </summary>
    Public Sub LocalLogoff(ByVal CurrentUserKey As RegistryKey)
        Dim MyIdentity As System.Security.Principal.WindowsImpersonationContext
        If _Group Is Nothing OrElse _User Is Nothing Then
            Exit Sub
        End If

        If Me.HasAccess AndAlso Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso _
                                    Environment.OSVersion.Version.Major > 4 Then    'NT ab Windows 2000
            If Me.HasPupilFolder OrElse Me.HasGroupFolder Then

                If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Not _UserToken.Equals(IntPtr.Zero) Then
                    MyIdentity = System.Security.Principal.WindowsIdentity.Impersonate(_UserToken)
                End If

                If Me.HasPupilFolder Then FolderSharer.RemoveShare(_UserPath)
                If Me.HasGroupFolder Then FolderSharer.RemoveShare(_GroupPath)

                If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Not _UserToken.Equals(IntPtr.Zero) Then MyIdentity.Undo()

            End If
        End If
        If Me.LinkDocuments Then
            ' LinkMyDocuments picks linking or restoring from LinkDocuments. The flag is therefore
            ' cleared so this call takes the restore branch, then set back for the next logon.
            Me.LinkDocuments = False
            LinkMyDocuments(CurrentUserKey)
            Me.LinkDocuments = True
        End If
        ' The logon is over, so the next one, even of the same user, sets the folders up again.
        _Group = Nothing
        _User = Nothing
    End Sub


    ''' <summary>
    ''' Redirects or restores the user's Personal shell folder in the given user hive. Two values
    ''' under the DocLinking key carry state between calls: OrgFold is the folder to restore, and
    ''' LastFold is the path this method last recorded as linked.
    ''' </summary>
    Private Sub LinkMyDocuments(ByVal CurrentUser As RegistryKey)
        Dim CurrentDocumentPath As String
        Dim NewDocumentPath As String

        Dim PersonalFolders As RegistryKey 'Personal folder key, switched to the user folder at logon and back at logoff
        ' CreateSubKey opens the key and creates it on first use; the empty-string GetValue
        ' defaults then apply.
        Dim DocPath As RegistryKey = CurrentUser.CreateSubKey("Software\SolbeLio\CommTeaching\DocLinking")

        Dim OrgFolder As String = DocPath.GetValue("OrgFold", "").ToString
        NewDocumentPath = DocPath.GetValue("LastFold", "").ToString


        PersonalFolders = CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\User Shell Folders")
        CurrentDocumentPath = PersonalFolders.GetValue("Personal", "").ToString
        Dim LinkedDocumentPath As String = Me._UserPath

        If Me.LinkDocuments AndAlso Me.HasPupilFolder Then
            If CurrentDocumentPath <> "" Then
                ' If Personal differs from LastFold, the user's current folder is taken as the new
                ' original. If it equals LastFold, for example because a logoff restore never ran,
                ' OrgFold is kept, so a linked path left in place is not stored as the original.
                ' Example: with Personal C:\Docs and LastFold empty, OrgFold becomes C:\Docs and
                ' Personal and LastFold become the user folder. With Personal empty, both stored
                ' values stay.
                If CurrentDocumentPath <> NewDocumentPath Then
                    OrgFolder = CurrentDocumentPath
                    NewDocumentPath = LinkedDocumentPath
                Else
                    NewDocumentPath = LinkedDocumentPath
                End If
            End If

            ' Both User Shell Folders and Shell Folders get the same path, so readers of either
            ' key see the redirect.
            PersonalFolders.SetValue("Personal", LinkedDocumentPath)
            PersonalFolders.Close()

            PersonalFolders = CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders")
            PersonalFolders.SetValue("Personal", LinkedDocumentPath)
            PersonalFolders.Close()
            ' Tells the shell the Personal folder moved from the old path to the new one.
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then SHChangeNotify(SHCNE_RENAMEFOLDER, SHCNF_PATHA, CurrentDocumentPath, LinkedDocumentPath)

        Else

            ' Restores only when an original is known and differs from the current Personal.
            ' Example: OrgFold C:\Docs with Personal at the user folder writes C:\Docs back to
            ' both keys.
            If OrgFolder <> "" AndAlso OrgFolder <> CurrentDocumentPath Then

                PersonalFolders.SetValue("Personal", OrgFolder)
                PersonalFolders.Close()


                PersonalFolders = CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders")
                PersonalFolders.SetValue("Personal", OrgFolder)
                PersonalFolders.Close()

                If Environment.OSVersion.Platform = PlatformID.Win32NT Then SHChangeNotify(SHCNE_RENAMEFOLDER, SHCNF_PATHA, CurrentDocumentPath, OrgFolder)
            End If
        End If

        ' Written after either branch; in the restore branch LastFold keeps its stored value.
        DocPath.SetValue("OrgFold", OrgFolder)
        DocPath.SetValue("LastFold", NewDocumentPath)
        DocPath.Close()

    End Sub



    ''' <summary>
    ''' Folder flags, set by the caller or by FromString, that select which folders SetRights and
    ''' LocalLogon create and share. ToString serializes all of these fields.
    ''' </summary>
    Public HasPupilFolder As Boolean
    Public HasGeneralFolder As Boolean
    Public HasGroupFolder As Boolean
    Public HasTeacherFolder As Boolean

    ''' <summary>
    ''' LinkDocuments turns on the Personal redirect. DisallowFloppy and DisallowCDRoms drive the NT
    ''' drive locks in SetRights.
    ''' </summary>
    Public LinkDocuments As Boolean
    Public DisallowFloppy As Boolean
    Public DisallowDisks As Boolean
    Public DisallowCDRoms As Boolean

    ''' <summary>
    ''' Joins the settings with the separator Ü7, writing each Boolean through CInt, so True becomes
    ''' -1 and False 0. After splitting, the fields are: 0 empty, 1 group, 2 empty, 3 pupil, 4
    ''' general, 5 teacher, 6 link, 7 floppy, 8 disks, 9 CD, 10 root, and 11 to 14 empty. FromString
    ''' depends on exactly these positions.
    ''' </summary>
    Public Shadows Function ToString() As String
        Const SpacingString As String = "Ü7"
        Return SpacingString + CInt(HasGroupFolder).ToString(System.Globalization.NumberFormatInfo.InvariantInfo) _
            + SpacingString + SpacingString + CInt(HasPupilFolder).ToString(System.Globalization.NumberFormatInfo.InvariantInfo) _
            + SpacingString + CInt(HasGeneralFolder).ToString(System.Globalization.NumberFormatInfo.InvariantInfo) _
            + SpacingString + CInt(HasTeacherFolder).ToString(System.Globalization.NumberFormatInfo.InvariantInfo) _
            + SpacingString + CInt(LinkDocuments).ToString(System.Globalization.NumberFormatInfo.InvariantInfo) _
            + SpacingString + CInt(DisallowFloppy).ToString(System.Globalization.NumberFormatInfo.InvariantInfo) _
            + SpacingString + CInt(DisallowDisks).ToString(System.Globalization.NumberFormatInfo.InvariantInfo) _
            + SpacingString + CInt(DisallowCDRoms).ToString(System.Globalization.NumberFormatInfo.InvariantInfo) _
            + SpacingString + Me.ServerRootPath _
            + SpacingString + "" _
            + SpacingString + "" _
            + SpacingString + "" _
            + SpacingString

    End Function


    ''' <summary>
    ''' Splits on Ü7 and reads the fields by the indexes that ToString writes. Any non-zero number
    ''' means True, so the -1 from ToString round-trips. An empty group field leaves that flag
    ''' False. The other flag fields must parse as integers, and the string needs at least 11
    ''' fields.
    ''' </summary>
    Public Shared Function FromString(ByVal TheSTring As String) As FolderAccessInfo
        Const SpacingString As String = "Ü7"
        Dim StringArray As String() = Microsoft.VisualBasic.Split(TheSTring, SpacingString)
        Dim Result As New FolderAccessInfo
        If StringArray(1) <> "" Then Result.HasGroupFolder = (Integer.Parse(StringArray(1), System.Globalization.NumberFormatInfo.InvariantInfo) <> 0)


        Result.HasPupilFolder = (Integer.Parse(StringArray(3), System.Globalization.NumberFormatInfo.InvariantInfo) <> 0)
        Result.HasGeneralFolder = (Integer.Parse(StringArray(4), System.Globalization.NumberFormatInfo.InvariantInfo) <> 0)
        Result.HasTeacherFolder = (Integer.Parse(StringArray(5), System.Globalization.NumberFormatInfo.InvariantInfo) <> 0)

        Result.LinkDocuments = (Integer.Parse(StringArray(6), System.Globalization.NumberFormatInfo.InvariantInfo) <> 0)
        Result.DisallowFloppy = (Integer.Parse(StringArray(7), System.Globalization.NumberFormatInfo.InvariantInfo) <> 0)
        Result.DisallowDisks = (Integer.Parse(StringArray(8), System.Globalization.NumberFormatInfo.InvariantInfo) <> 0)
        Result.DisallowCDRoms = (Integer.Parse(StringArray(9), System.Globalization.NumberFormatInfo.InvariantInfo) <> 0)

        Result.ServerRootPath = StringArray(10)

        Return Result
    End Function

End Class


''' <summary>
''' Typed wrapper over CollectionBase holding ProcessRule items. Remove deletes the first equal item
''' and does nothing if none is found.
''' </summary>
Public NotInheritable Class ProcessRuleCollection
    Inherits CollectionBase

    Public Sub Add(ByVal ProcRule As ProcessRule)
        MyBase.InnerList.Add(ProcRule)
    End Sub

    Public Sub Remove(ByVal ProcRule As ProcessRule)
        MyBase.InnerList.Remove(ProcRule)
    End Sub

End Class

End Namespace
