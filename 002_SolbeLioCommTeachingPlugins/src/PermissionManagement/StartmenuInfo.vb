' Holds a start-menu policy, made of a StartmenuFolder tree in RootEntry plus three flags, and
' moves it between disk and text. LoadLocalStartmenu reads the current-user, all-users and, on NT,
' default-user menus from disk and merges them into the tree. SetupLocalStartmenu applies the
' stored tree to each of those menus, and ResetLocalStartmenu calls FreeSubDirs on each. When
' UserToken is nonzero on NT, the current user's path lookup and its scan or change run while
' impersonating that token, each followed by Undo; the shared menus are handled under the process
' identity. toString and FromString store the tree and flags as separator-joined text.
Namespace PermissionManagement
    Public NotInheritable Class StartmenuInfo
        Private _RootEntry As StartmenuFolder
        Private _AllowExtra As Boolean
        Private _EnableCustomization As Boolean
        Private _DontCopyFileNamesFromStartMenu As Boolean

        ReadOnly Property RootEntry() As StartmenuFolder
            Get
                Return _RootEntry
            End Get
        End Property

        Property AllowExtra() As Boolean
            Get
                Return _AllowExtra
            End Get
            Set(ByVal Value As Boolean)
                _AllowExtra = Value
            End Set
        End Property

        Property EnableCustomization() As Boolean
            Get
                Return _EnableCustomization
            End Get
            Set(ByVal Value As Boolean)
                _EnableCustomization = Value
            End Set
        End Property

        Property DontCopyFileNamesFromStartMenu() As Boolean
            Get
                Return _DontCopyFileNamesFromStartMenu
            End Get
            Set(ByVal Value As Boolean)
                _DontCopyFileNamesFromStartMenu = Value
            End Set
        End Property

#Region "Startmenu Import/Setup"
        ''' <summary>
        ''' Scans with no availability check and Hash False, so ScanSubDirs receives True as its
        ''' last argument.
        ''' </summary>
        Sub LoadLocalStartmenu(ByVal UserToken As IntPtr)
            LoadLocalStartmenu(UserToken, False, False)
        End Sub

        Sub LoadLocalStartmenu(ByVal UserToken As IntPtr, ByVal CheckAvailability As Boolean, ByVal Hash As Boolean)
            Dim v_CurrentUserStartMenu, v_AllUsersStartmenu, v_DefaultStartMenu As String

            Dim v_CurrentImp As Security.Principal.WindowsImpersonationContext
            ' v_CurrentImp is assigned only under this condition, and each Undo below tests the
            ' same condition, so Undo only runs after a matching Impersonate.
            If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Not UserToken.Equals(IntPtr.Zero) Then
                v_CurrentImp = Security.Principal.WindowsIdentity.Impersonate(UserToken)
            End If
            v_CurrentUserStartMenu = ShellDirectoryRetriever.GetUserStartmenu()
            If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Not UserToken.Equals(IntPtr.Zero) Then
                v_CurrentImp.Undo()
            End If
            v_AllUsersStartmenu = ShellDirectoryRetriever.GetAllUsersStartmenu()
            v_DefaultStartMenu = ShellDirectoryRetriever.GetDefaultStartmenu()

            ' Compares paths case-insensitively. Equal paths, or the empty all-users path returned
            ' on Unix, mean there is one menu folder, which is scanned into the existing RootEntry
            ' instead of replacing it.
            If v_CurrentUserStartMenu.ToLower = v_AllUsersStartmenu.ToLower OrElse v_AllUsersStartmenu = "" Then
                ' Is in Win9x-Style
                If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Not UserToken.Equals(IntPtr.Zero) Then
                    v_CurrentImp = Security.Principal.WindowsIdentity.Impersonate(UserToken)
                End If
                RootEntry.ScanSubDirs(v_CurrentUserStartMenu, CheckAvailability, Not Hash)
                If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Not UserToken.Equals(IntPtr.Zero) Then
                    v_CurrentImp.Undo()
                End If
            Else
                ' Is in 2000/XP
                Dim v_AllUsersDirEntry, v_CurrentUserDirEntry, v_UsedEntry As StartmenuFolder

                v_AllUsersDirEntry = New StartmenuFolder
                v_AllUsersDirEntry.ScanSubDirs(v_AllUsersStartmenu, CheckAvailability, Not Hash)
                v_CurrentUserDirEntry = New StartmenuFolder
                If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Not UserToken.Equals(IntPtr.Zero) Then
                    v_CurrentImp = Security.Principal.WindowsIdentity.Impersonate(UserToken)
                End If
                v_CurrentUserDirEntry.ScanSubDirs(v_CurrentUserStartMenu, CheckAvailability, Not Hash)
                If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Not UserToken.Equals(IntPtr.Zero) Then
                    v_CurrentImp.Undo()
                End If

                ' The shared and per-user scans are combined first. On NT that result is then
                ' merged with a scan of the default-user menu, and the final tree replaces
                ' RootEntry.
                v_UsedEntry = StartmenuFolder.Merge(v_AllUsersDirEntry, v_CurrentUserDirEntry)

                If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                    v_AllUsersDirEntry = v_UsedEntry
                    v_UsedEntry = New StartmenuFolder
                    v_UsedEntry.ScanSubDirs(v_DefaultStartMenu, CheckAvailability, Not Hash)
                    v_UsedEntry = StartmenuFolder.Merge(v_UsedEntry, v_AllUsersDirEntry)
                End If

                _RootEntry = v_UsedEntry
            End If
        End Sub

        Sub SetupLocalStartmenu(ByVal UserToken As IntPtr)
            SetupLocalStartmenu(UserToken, Nothing)
        End Sub

        ''' <summary>
        ''' Set only while SetupLocalStartmenu runs its ApplyPolicy calls, so FileAllowed writes to
        ''' the caller's list only during a setup.
        ''' </summary>
        Private CurrentTempList As ArrayList

        ''' <summary>
        ''' AdditionalItemList, if given, receives the link targets of files that ApplyPolicy
        ''' accepts through FileAllowed; pass Nothing to collect none.
        ''' </summary>
        Sub SetupLocalStartmenu(ByVal UserToken As IntPtr, ByVal AdditionalItemList As ArrayList)
            Dim v_FileAllower As New StartmenuFolder.FileAllowedHandler(AddressOf FileAllowed)
            Dim v_ItemNameList As ArrayList

            Dim v_CurrentImp As Security.Principal.WindowsImpersonationContext
            If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Not UserToken.Equals(IntPtr.Zero) Then
                v_CurrentImp = Security.Principal.WindowsIdentity.Impersonate(UserToken)
            End If
            Dim v_CurrentUserStartMenu As String = ShellDirectoryRetriever.GetUserStartmenu
            If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Not UserToken.Equals(IntPtr.Zero) Then
                v_CurrentImp.Undo()
            End If
            Dim v_AllUsersStartmenu As String = ShellDirectoryRetriever.GetAllUsersStartmenu
            Dim v_DefaultStartMenu As String = ShellDirectoryRetriever.GetDefaultStartmenu

            Dim v_DontSave As New ArrayList ' The items of the currently logged on user which are not yet present in the start menu but allowed for all users (we keep the items/settings for user because they wouldn't get anymore if they would stay and change while logout (single exchange))
            v_ItemNameList = New ArrayList

            ' FillInNames fills v_DontSave and v_ItemNameList from the stored tree, and all three
            ' ApplyPolicy calls below share these lists.
            StartmenuFolder.FillInNames(RootEntry, v_DontSave, v_ItemNameList)

            Dim v_CurrentUserDirEntry, v_AllUsersDirEntry, v_DefaultUserDirEntry As StartmenuFolder
            ' These folders are built from paths and scanned fresh from disk, so the policy is
            ' applied to what is there now rather than to RootEntry.
            v_CurrentUserDirEntry = New StartmenuFolder(v_CurrentUserStartMenu)
            v_AllUsersDirEntry = New StartmenuFolder(v_AllUsersStartmenu)
            If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Not UserToken.Equals(IntPtr.Zero) Then
                v_CurrentImp = Security.Principal.WindowsIdentity.Impersonate(UserToken)
            End If
            v_CurrentUserDirEntry.ScanSubDirs(False, True)
            If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Not UserToken.Equals(IntPtr.Zero) Then
                v_CurrentImp.Undo()
            End If
            v_AllUsersDirEntry.ScanSubDirs(False, True)
            ' v_DefaultUserDirEntry is created and used only under this same NT test.
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                v_DefaultUserDirEntry = New StartmenuFolder(v_DefaultStartMenu)
                v_DefaultUserDirEntry.ScanSubDirs(False, True)
            End If

            CurrentTempList = AdditionalItemList

            If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Not UserToken.Equals(IntPtr.Zero) Then
                v_CurrentImp = Security.Principal.WindowsIdentity.Impersonate(UserToken)
            End If

            ' The Finally undoes impersonation even if ApplyPolicy throws, so the shared and
            ' default menus below are not changed under the user's identity.
            Try
                ' The third argument is False only when EnableCustomization is True and AllowExtra
                ' is False. Customization on with extras off gives Not (True And True) = False;
                ' every other combination gives True.
                v_CurrentUserDirEntry.ApplyPolicy(v_DontSave, v_ItemNameList, Not (EnableCustomization AndAlso Not AllowExtra), True, False, v_FileAllower)
            Finally
                If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Not UserToken.Equals(IntPtr.Zero) Then
                    v_CurrentImp.Undo()
                End If
            End Try
            v_AllUsersDirEntry.ApplyPolicy(v_DontSave, v_ItemNameList, Not (EnableCustomization AndAlso Not AllowExtra), True, False, v_FileAllower)
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                v_DefaultUserDirEntry.ApplyPolicy(v_DontSave, v_ItemNameList, Not (EnableCustomization AndAlso Not AllowExtra), True, False, v_FileAllower)
            End If

            ' Cleared so the caller's list is no longer written to after the method returns.
            CurrentTempList = Nothing
        End Sub

        ''' <summary>
        ''' Resolves the same three menus as SetupLocalStartmenu and calls FreeSubDirs on each, the
        ''' current user's while impersonating. The default-user menu is handled only on NT.
        ''' </summary>
        Sub ResetLocalStartmenu(ByVal UserToken As IntPtr)
            Dim v_CurrentImp As Security.Principal.WindowsImpersonationContext
            If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Not UserToken.Equals(IntPtr.Zero) Then
                v_CurrentImp = Security.Principal.WindowsIdentity.Impersonate(UserToken)
            End If
            Dim v_CurrentUserStartMenu As String = ShellDirectoryRetriever.GetUserStartmenu
            If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Not UserToken.Equals(IntPtr.Zero) Then
                v_CurrentImp.Undo()
            End If
            Dim v_AllUsersStartmenu As String = ShellDirectoryRetriever.GetAllUsersStartmenu
            Dim v_DefaultStartMenu As String = ShellDirectoryRetriever.GetDefaultStartmenu

            Dim v_CurrentUserDirEntry, v_AllUsersDirEntry, v_DefaultStartMenuDirEntry As StartmenuFolder
            v_CurrentUserDirEntry = New StartmenuFolder(v_CurrentUserStartMenu)
            v_AllUsersDirEntry = New StartmenuFolder(v_AllUsersStartmenu)
            If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Not UserToken.Equals(IntPtr.Zero) Then
                v_CurrentImp = Security.Principal.WindowsIdentity.Impersonate(UserToken)
            End If
            v_CurrentUserDirEntry.FreeSubDirs()
            If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Not UserToken.Equals(IntPtr.Zero) Then
                v_CurrentImp.Undo()
            End If
            v_AllUsersDirEntry.FreeSubDirs()
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                v_DefaultStartMenuDirEntry = New StartmenuFolder(v_DefaultStartMenu)
                v_DefaultStartMenuDirEntry.FreeSubDirs()
            End If
        End Sub

        ''' <summary>
        ''' Callback passed to ApplyPolicy. It resolves the link file through GetLinkExecutable,
        ''' discards the parameters and working directory, and adds the resolved target to
        ''' CurrentTempList once. A Nothing target, a Nothing list or a target already in the list
        ''' adds nothing, and DontCopyFileNamesFromStartMenu skips the whole step.
        ''' </summary>
        Private Sub FileAllowed(ByVal Entry As StartmenuEntry, ByVal File As IO.FileInfo)
            If Not DontCopyFileNamesFromStartMenu Then
                Dim v_RealName As String
                Dim v_Params, v_WorkDir As String
                v_RealName = PermissionManagementPlugin.GetLinkExecutable(File.FullName, v_Params, v_WorkDir)
                If Not v_RealName Is Nothing AndAlso Not CurrentTempList Is Nothing AndAlso Not CurrentTempList.Contains(v_RealName) Then
                    CurrentTempList.Add(v_RealName)
                End If
            End If
        End Sub
#End Region

#Region "String Conversion"
        ''' <summary>
        ''' Expects up to six separator-joined fields: the root (or all-users) tree, the
        ''' current-user tree, the default-user tree, AllowExtra, EnableCustomization and an
        ''' optional DontCopyFileNamesFromStartMenu. When tree fields 1 and 2 are both filled, the
        ''' three trees are merged. toString leaves them empty, so its own output takes the
        ''' single-tree branch.
        ''' </summary>
        Shared Function FromString(ByVal TheString As String) As StartmenuInfo
            ' Any parse failure, such as too few fields or a non-numeric flag, yields a new
            ' StartmenuInfo with an empty root and all flags False instead of an exception.
            Try
                Dim v_Restrs() As String = Split(TheString, "!§§$%%&§!")
                Dim v_RootInfo As StartmenuInfo

                If v_Restrs(1) <> "" AndAlso v_Restrs(2) <> "" Then
                    Dim v_AllUsers, v_CurrentUser, v_DefaultStartMenu As StartmenuFolder

                    v_AllUsers = StartmenuFolder.FromString(v_Restrs(0))
                    v_CurrentUser = StartmenuFolder.FromString(v_Restrs(1))
                    v_DefaultStartMenu = StartmenuFolder.FromString(v_Restrs(2))
                    v_RootInfo = New StartmenuInfo(StartmenuFolder.Merge(StartmenuFolder.Merge(v_AllUsers, v_CurrentUser), v_DefaultStartMenu))
                Else
                    v_RootInfo = New StartmenuInfo(StartmenuFolder.FromString(v_Restrs(0)))
                End If

                ' Any nonzero number reads as True, matching the -1 that CInt(True) writes in
                ' toString. For example, fields -1 and 0 give AllowExtra True and
                ' EnableCustomization False.
                v_RootInfo.AllowExtra = Integer.Parse(v_Restrs(3), Globalization.NumberFormatInfo.InvariantInfo) <> 0
                v_RootInfo.EnableCustomization = Integer.Parse(v_Restrs(4), Globalization.NumberFormatInfo.InvariantInfo) <> 0
                ' Text without a sixth field leaves DontCopyFileNamesFromStartMenu False, and only
                ' the exact value 1 sets it.
                v_RootInfo.DontCopyFileNamesFromStartMenu = v_Restrs.Length > 5 AndAlso v_Restrs(5) = "1"

                Return v_RootInfo
            Catch ex As Exception
                Return New StartmenuInfo
            End Try
        End Function

        Overloads Function toString() As String
            ' Writes two empty fields after the root so the layout matches FromString's six
            ' positions. IIf returns Object, hence the ToString call.
            Return RootEntry.toString + "!§§$%%&§!!§§$%%&§!!§§$%%&§!" + CInt(AllowExtra).ToString(Globalization.NumberFormatInfo.InvariantInfo) + "!§§$%%&§!" + CInt(EnableCustomization).ToString(Globalization.NumberFormatInfo.InvariantInfo) + "!§§$%%&§!" + IIf(DontCopyFileNamesFromStartMenu, "1", "0").ToString
        End Function
#End Region

#Region "Constructors"
        Sub New(ByVal Root As StartmenuFolder)
            _RootEntry = Root
        End Sub

        ''' <summary>
        ''' The default root is a folder built from an empty path; FromString also uses this as its
        ''' fallback.
        ''' </summary>
        Sub New()
            _RootEntry = New StartmenuFolder("")
        End Sub
#End Region
    End Class
End Namespace
