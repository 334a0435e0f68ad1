' Applies per-user right sets on a workstation, reports the current user and any teacher-launched
' program back to the teacher, and pushes right sets to remote computers while keeping group and
' member extra data in step. LogonLocalComplete swaps CurrentUser, applies its local rights under
' the interactive user's token, raises LocalPolicyApplied and answers the teacher with
' GetCurrentUserCommand. LoadLauncher resolves a Start menu link name through GetLinkFile,
' FindFile and GetLinkExecutable before ProgramLauncher starts it, and ProgramExited clears that
' launch state. Incoming Start menus are merged into a flat ListBox by StartmenuArrivedEx or into
' a TreeNode hierarchy by StartmenuArrived. SetRights and RefreshComputersLoadedOn share the
' ComputersLoadedOn bookkeeping of each RightSet.
Imports SolbeLio.CommTeaching.Proxy
Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking
Imports SolbeLio.CommTeaching.Plugins.PermissionManagement.Win32
Imports System.IO
Imports System.Security.Principal
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports SolbeLio.CommTeaching.Plugins.CommGroup
Imports SolbeLio.CommTeaching.Extensions
Imports SolbeLio.CommTeaching.Plugins.CommBase
Imports SolbeLio.CommTeaching.Plugins.Logging
Imports SolbeLio.CommTeaching.Plugins.Logging.LoggingPlugin
Imports SolbeLio.CommTeaching.Plugins.SoftWare
Imports System.Windows.Forms

Namespace PermissionManagement
Partial Public NotInheritable Class PermissionManagementPlugin
    Inherits PluginPrototypes.CommPluginPrototype

    ''' <summary>
    ''' Holds proxy rules separated by "°|~". Each rule is split by "°|#" into two parts, and
    ''' InitializeLocalProxy hands these to InternetAccessInfo.FromString in reverse order.
    ''' </summary>
    Friend ProxyRestoreString As String
    ''' <summary>
    ''' InitializeLocalProxy builds a proxy engine only when this equals LocalPCText.
    ''' </summary>
    Friend ProxyComputer As String
    Friend ProxySettings As ProxyServerSettings
    ''' <summary>
    ''' The right set currently applied on this machine. LogonLocalComplete replaces it, and
    ''' GetCurrentUserCommand and SendInternetRightsToProxy read it.
    ''' </summary>
    Private CurrentUser As RightSet
    ''' <summary>
    ''' Compared by reference with CurrentUser, so IsGroupUser is reported only when the very same
    ''' object is applied.
    ''' </summary>
    Private GroupUser As RightSet
    ''' <summary>
    ''' SetRights drops computers from this set's ComputersLoadedOn, and RefreshComputersLoadedOn
    ''' sends this set when a right set is being removed.
    ''' </summary>
    Friend DefaultUser As RightSet
    Friend MyProxy As ProxyEngine

    Private Sub CheckCurrentLogon()
        ' A logon is reported only when the group plugin exists, a local member is known and it is
        ' logged on; the member's parent name and its own name are passed.
        If Not CommGroup Is Nothing AndAlso Not CommGroup.LocalMember Is Nothing AndAlso CommGroup.LocalLoggedOn Then
            CurrentUser.MemberLogon(CommGroup.LocalMember.Parent.Name, CommGroup.LocalMember.Name)
        End If
    End Sub

    ''' <summary>
    ''' Raised with the newly applied right set, after its local rights are set and before the logon
    ''' check.
    ''' </summary>
    Private Event LocalPolicyApplied As LocalPolicyAppliedEventHandler

    Private Sub LogonLocalComplete(ByVal K As RightSet)

        ' The empty branch is intentional: with no current set, or one whose rights are not set, K
        ' is always applied. Re-applying the same object that is already active is skipped.
        If Me.CurrentUser Is Nothing OrElse Not Me.CurrentUser.RightsSet Then

        ElseIf Me.CurrentUser Is K Then
            Exit Sub
        End If
        ' The previous set is logged off and its rights undone before switching, but only when a
        ' UI session exists. Without one, CurrentUser is still replaced, but nothing is applied.
        If SoftPlug.UIIsAvailable AndAlso Not Me.CurrentUser Is Nothing AndAlso (Not K Is CurrentUser) Then
            Me.CurrentUser.MemberLogoff()
            Me.CurrentUser.UnsetRights()
        End If

        Me.CurrentUser = K
        If SoftPlug.UIIsAvailable Then
            ' Rights are applied for the interactive user's token from SoftPlug, not for the
            ' process account.
            Me.CurrentUser.SetLocalRights(SoftPlug.CurrentUserToken)
            RaiseEvent LocalPolicyApplied(K)
            CheckCurrentLogon()

            ' Runs after the logon check, so the teacher gets the new set's internet rights once
            ' the local policy is in place.
            SendInternetRightsToProxy()
        End If

        ' The teacher is updated whether or not a UI session was available.
        If Not BasePlug.TeacherIsAvailable Then Exit Sub
        SendSomething(GetCurrentUserCommand, BasePlug.Teacher)
    End Sub

    ''' <summary>
    ''' sends the rights the current object has on the Internet to the proxy
    ''' </summary>
    Private Sub SendInternetRightsToProxy()
        ' Nothing is sent without a teacher, a current set or internet rights on that set.
        If Not BasePlug.TeacherIsAvailable OrElse CurrentUser Is Nothing OrElse CurrentUser.InternetAccessRights Is Nothing Then
            Exit Sub
        End If
        Dim Setting As New Command("CurrentInternetSettings", CurrentUser.InternetAccessRights.ToString(), Name, True)
        SendSomething(Setting, BasePlug.Teacher)
    End Sub


    Private Function GetCurrentUserCommand() As Command
        ' The reply always carries LocalUser and CurLaunchedFile, using empty strings when
        ' unknown. For example, with no current set and no launcher, both are "" and IsGroupUser
        ' is absent.
        Dim ReplyCommand As Command = Command.FromData("GetCurUserReply", "", Name, Now, Nothing, False, "")
        ReplyCommand.Arguments = New Args()
        If Not Me.CurrentUser Is Nothing Then
            ReplyCommand.Arguments.AddArg(CurrentUser.Name, "LocalUser")
        Else
            ReplyCommand.Arguments.AddArg("", "LocalUser")
        End If
        If Not GroupUser Is Nothing AndAlso CurrentUser Is GroupUser Then
            ReplyCommand.Arguments.AddArg("1", "IsGroupUser")
        End If
        If CurLauncherEnabled Then
            ReplyCommand.Arguments.AddArg(CurLaunchedFile, "CurLaunchedFile")
        Else
            ReplyCommand.Arguments.AddArg("", "CurLaunchedFile")
        End If
        Return ReplyCommand
    End Function


    ''' <summary>
    ''' Depth-first search: a match directly in BaseDir wins, and GetFiles treats File as a pattern.
    ''' Otherwise subdirectories are tried in order and the first non-empty result is returned.
    ''' Without a match the function ends with no Return and yields Nothing, which VB string
    ''' comparison treats as equal to "".
    ''' </summary>
    Private Shared Function FindFile(ByVal File As String, ByVal BaseDir As String) As String
        'Aktuelles Verzeichnis holen
        Dim K As DirectoryInfo = New DirectoryInfo(BaseDir)

        Dim L() As FileInfo = K.GetFiles(File)

        If L.Length > 0 Then
            Return L(0).FullName
        Else
            Dim E As DirectoryInfo() = K.GetDirectories
            For I As Integer = 0 To UBound(E)
                Dim C As String = FindFile(File, E(I).FullName)
                If C <> "" Then Return C
            Next
        End If
    End Function

    ''' <summary>
    ''' Looks up a shortcut by name in the user's Start menu, then in the all-users menu, then (on
    ''' NT only) in the default menu. Returns the resolved executable and fills WorkingDirectory and
    ''' Args from the shortcut, or returns Nothing when no menu holds it.
    ''' </summary>
    Friend Function GetLinkFile(ByVal LinkPath As String, ByRef WorkingDirectory As String, ByRef Args As String) As String

        ' IMPORTANT: DO NOT Use new "Startmenu" service as this breaks compability with ibt! (OR fix ShellDirectoryRetriever)

        Dim DefaultMenu As String
        Dim AllUsersMenu As String
        Dim UserMenu As String
        Dim Context As WindowsImpersonationContext
        Dim WhereIsMyFile As String

        ' Impersonation is used only on NT with a non-zero user token, and every Impersonate is
        ' paired with an Undo under the same condition.
        Dim CurrentToken As IntPtr = SoftPlug.CurrentUserToken
        If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Not CurrentToken.Equals(IntPtr.Zero) Then
            Context = WindowsIdentity.Impersonate(CurrentToken)
        End If
        ' The user Start menu path is read while impersonating, so it resolves for the logged-on
        ' user. The all-users and default paths are read after reverting.
        UserMenu = ShellDirectoryRetriever.GetUserStartmenu()
        If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Not CurrentToken.Equals(IntPtr.Zero) Then
            Context.Undo()
        End If
        AllUsersMenu = ShellDirectoryRetriever.GetAllUsersStartmenu()
        DefaultMenu = ShellDirectoryRetriever.GetDefaultStartmenu()

        ' The check ignores case: "Word" becomes "Word.lnk", while "Word.LNK" is left as is.
        If LCase(Right(LinkPath, 4)) <> ".lnk" Then LinkPath &= ".lnk"

        If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Not CurrentToken.Equals(IntPtr.Zero) Then
            Context = WindowsIdentity.Impersonate(CurrentToken)
        End If

        Dim MyFile As String
        ' Finally ends the impersonation even if the search or the shortcut reading throws.
        Try
            WhereIsMyFile = FindFile(LinkPath, UserMenu)

            If WhereIsMyFile <> "" Then
                MyFile = GetLinkExecutable(WhereIsMyFile, WorkingDirectory, Args)
            End If
        Finally
            If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Not CurrentToken.Equals(IntPtr.Zero) Then
                Context.Undo()
            End If
        End Try
        ' A user-menu link that resolves returns at once. If it was found but did not resolve,
        ' WhereIsMyFile stays set, so the other menus are skipped and that same link is resolved
        ' again outside impersonation.
        If MyFile IsNot Nothing Then
            Return MyFile
        End If
        If WhereIsMyFile = "" AndAlso AllUsersMenu <> "" Then
            WhereIsMyFile = FindFile(LinkPath, AllUsersMenu)
        End If

        ' The default menu is searched only on NT.
        If WhereIsMyFile = "" AndAlso Environment.OSVersion.Platform = PlatformID.Win32NT Then
            WhereIsMyFile = FindFile(LinkPath, DefaultMenu)
        End If
        If WhereIsMyFile = "" Then Return Nothing
        Return GetLinkExecutable(WhereIsMyFile, WorkingDirectory, Args)
    End Function

    ''' <summary>
    ''' pcchBuf is passed by reference and starts as the length of the path buffer.
    ''' </summary>
    Friend Declare Unicode Function MsiGetComponentPath Lib "MSI.dll" Alias "MsiGetComponentPathW" (ByVal szProduct As String, ByVal szComponent As String, ByVal lpPathBuf As String, ByRef pcchBuf As Integer) As Integer

    ''' <summary>
    ''' Returns 0 on success. The caller then uses the product and component codes to look up the
    ''' installed path.
    ''' </summary>
    Friend Declare Unicode Function MsiGetShortcutTarget Lib "MSI.dll" Alias "MsiGetShortcutTargetW" (ByVal szShortcutPath As String, ByVal szProductCode As String, ByVal szFeatureId As String, ByVal szComponentCode As String) As Integer

    ''' <summary>
    ''' Arguments and working directory always come from the shortcut. When MsiGetShortcutTarget
    ''' succeeds on NT, the target path comes from the installer component. Otherwise it is the
    ''' shortcut's own Path.
    ''' </summary>
    Friend Shared Function GetLinkExecutable(ByVal MyFile As String, ByRef WorkingDirectory As String, ByRef Args As String) As String

        ' Null-filled buffers handed to the MSI calls. Trailing nulls are trimmed from the path
        ' afterwards.
        Dim szProduct As String = New String(Chr(0), 39)
        Dim szFeature As String = New String(Chr(0), 39)
        Dim szComponent As String = New String(Chr(0), 39)
        Dim szPathBuf As String = New String(Chr(0), 261)
        Dim ShellFileInfo As Shell32FileInfo.SHFILEINFOA
        Dim PathBufLen As Integer = szPathBuf.Length
        Dim K As ShellShortcut = New ShellShortcut(MyFile)
        Args = K.Arguments
        WorkingDirectory = K.WorkingDirectory
        Dim Result As String
        If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso MsiGetShortcutTarget(MyFile, szProduct, szFeature, szComponent) = 0 Then
            MsiGetComponentPath(szProduct, szComponent, szPathBuf, PathBufLen)
            Result = szPathBuf.TrimEnd(Chr(0))
        Else
            Result = K.Path
        End If
        ' On NT, a zero return from SHGetFileInfoA with these flags makes the method return
        ' Nothing instead of the path.
        If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Equals(Shell32FileInfo.SHGetFileInfoA(Result, 0, ShellFileInfo, CInt(Marshal.SizeOf(ShellFileInfo)), &H2000), IntPtr.Zero) Then
            Return Nothing
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Cleared by ProgramExited together with the other launcher state.
    ''' </summary>
    Dim CurLaunchedFileTitle As String

    Private ProgramLauncher As ProgramLauncher
    Friend MyfrmStartProgramForm As frmStartProgramForm
    Dim LauncherWasstarted As Boolean

    Friend Logging As LoggingPlugin


    ''' <summary>
    ''' State of the last launch request. CurLauncherEnabled controls whether GetCurrentUserCommand
    ''' reports CurLaunchedFile, and CurSaveSettings2 decides whether ProgramExited keeps it.
    ''' </summary>
    Private CurLaunchedFile As String,
    CurLauncherEnabled As Boolean,
    CurForbidOthers As Boolean,
    CurSaveSettings2 As Boolean, CurRestart As Boolean


    Private Function LoadLauncher(ByVal FileToLaunch As String, ByVal Sender As System.Net.IPEndPoint, ByVal ForbidOthers As Boolean, ByVal SaveSettings2 As Boolean, ByVal Restart As Boolean) As Boolean
        ' Any previously controlled program is stopped before the new request is resolved.
        Me.ProgramLauncher.StopControl()
        Dim Args As String, WorkingDirectory As String
        Dim AbsPath As String = FileToLaunch
        AbsPath = GetLinkFile(AbsPath, WorkingDirectory, Args)
        CurLaunchedFile = FileToLaunch

        ' The flags are stored before resolution, so they persist even when the link cannot be
        ' found.
        CurForbidOthers = ForbidOthers
        CurRestart = Restart
        CurSaveSettings2 = SaveSettings2
        ' If resolution fails, the launched file is cleared, the sender (if any) gets
        ' CouldntLoadProgram naming the requested program, and the method returns False.
        If AbsPath Is Nothing Then
            CurLaunchedFile = ""
            If Not Sender Is Nothing Then
                SendSomething(Command.FromData("CouldntLoadProgram", Name, New Argument("Prog", FileToLaunch)), Sender)
            End If
            Return False
        End If
        CurLauncherEnabled = True
        LauncherWasstarted = True
        If ForbidOthers Then
            Dim MyRegKey As RegistryKey
            Dim Explorer As String
            ' The shell name comes from the Winlogon Shell value on NT. It falls back to
            ' explorer.exe on other platforms or when reading fails.
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                Try
                    MyRegKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows NT\CurrentVersion\Winlogon", False)
                    Explorer = MyRegKey.GetValue("Shell", "explorer.exe").ToString()
                    MyRegKey.Close()
                Catch
                    Explorer = "explorer.exe"
                End Try
            Else
                Explorer = "explorer.exe"
            End If
            ' Strips the extension and upper-cases the name, e.g. "explorer.exe" becomes
            ' "EXPLORER", to match the ProcName rule.
            Explorer = Explorer.Substring(0, Explorer.LastIndexOf(".")).ToUpper()
            Dim Rules As New ProcessRuleCollection
            ' The rules name the launched file and the shell process, and
            ' ProgramChecker.CheckProcesses then checks the running processes against them.
            Rules.Add(New ProcessRule(ProcessRule.ProcessRuleConstants.FileName, True, AbsPath, ""))
            Rules.Add(New ProcessRule(ProcessRule.ProcessRuleConstants.ProcName, True, Explorer.ToUpper, ""))


            ProgramChecker.CheckProcesses(New ArrayList(), Rules, False)
        End If

        ' Launches under the interactive user's token with the shortcut's working directory and
        ' arguments, and calls ProgramExited when the program ends.
        ProgramLauncher.LaunchAndControl(SoftPlug.CurrentUserToken, AbsPath, WorkingDirectory, Args, Restart, AddressOf ProgramExited)
        ' The requested name, not the resolved path, is what gets stored and reported to the
        ' teacher.
        CurLaunchedFile = FileToLaunch
        SaveSettings()

        Return True
    End Function

    ''' <summary>
    ''' called after a program the teacher starts exited
    ''' </summary>
    Private Sub ProgramExited()
        ' With CurSaveSettings2 set, the launch state is kept after exit and the teacher is not
        ' notified.
        If Not CurSaveSettings2 Then
            CurLaunchedFile = ""
            CurLaunchedFileTitle = ""
            CurLauncherEnabled = False
            If Not BasePlug.TeacherIsAvailable Then Exit Sub
            SendSomething(GetCurrentUserCommand, BasePlug.Teacher)
        End If
    End Sub


    Friend Sub InitializeLocalProxy()
        ' The engine is built only for the local computer, and the old one is disposed first.
        If ProxyComputer <> LocalPCText Then Exit Sub
        If Not MyProxy Is Nothing Then MyProxy.Dispose()
        MyProxy = New ProxyEngine(ProxySettings, Logging)
        If ProxyRestoreString = "" Then Exit Sub
        ' For example, "A°|#B°|~C°|#D" adds FromString("B","A") and FromString("D","C"). A piece
        ' without exactly two parts is skipped.
        Dim AllRules() As String = Split(ProxyRestoreString, "°|~")
        Dim MyRule() As String
        For I As Integer = 0 To UBound(AllRules)
            MyRule = Split(AllRules(I), "°|#")
            If MyRule.Length = 2 Then 'Only one of these possibilities exists, just to be 100% sure, check length
                MyProxy.AddRight(InternetAccessInfo.FromString(MyRule(1), MyRule(0)))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Copied into each right set's FolderAccessRights.ServerRootPath by GetUpdateCommand.
    ''' </summary>
    Friend Shared RootFolder As String

    Friend Sub StartmenuArrivedEx(ByVal Startmenu As StartmenuInfo, ByVal sender As System.Net.IPEndPoint)
        Try
            ' Locking on the form serializes concurrent arrivals, which share NumsLoaded and the
            ' list.
            SyncLock MyfrmStartProgramForm
                Dim ShouldClear As Boolean = False

                With MyfrmStartProgramForm
                    Dim List As New ListBox
                    ' Link names from the whole menu tree are collected into a temporary ListBox
                    ' and then merged into ListBox1.
                    AddToList(List, Startmenu.RootEntry)

                    .NumsLoaded += 1
                    Dim lb As ListBox = .ListBox1
                    lb.Sorted = True
                    AddListToListbox(lb, List)
                    .ListBox1 = lb
                    If .NumsLoaded >= .NumsToLoad Then
                        .ProgressBar1.Value = 100
                    Else
                        ' Integer division gives the percentage: with NumsToLoad 4, the second
                        ' arrival shows 100*2\4 = 50.
                        .ProgressBar1.Value = 100 * .NumsLoaded \ .NumsToLoad
                    End If
                End With


            End SyncLock
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' An empty target gets every item. Otherwise items missing from ListToAdd are removed and
    ''' nothing is added, so {A,B,C} merged with {B,C,D} leaves {B,C}.
    ''' </summary>
    Private Shared Sub AddListToListbox(ByVal ListBox As ListBox, ByVal ListToAdd As ListBox)

        Dim I As String

        If ListBox.Items.Count = 0 Then
            For Each I In ListToAdd.Items
                ListBox.Items.Add(I)
            Next
        Else
            Try
                ' Removals are collected first because the Items collection cannot change during
                ' its own For Each.
                Dim ToRemove As New ArrayList

                For Each I In ListBox.Items
                    If Not ListToAdd.Items.Contains(I) Then
                        ToRemove.Add(I)
                    End If
                Next

                For Each I In ToRemove
                    ListBox.Items.Remove(I)
                Next
            Catch ex As Exception
                'Ignore silent
            End Try


        End If
    End Sub

    ''' <summary>
    ''' Recursively flattens the folder tree into link names. Folders themselves are not listed, and
    ''' duplicate names are added once.
    ''' </summary>
    Private Sub AddToList(ByRef ListBox As ListBox, ByVal Item As StartmenuFolder)


        Dim I As StartmenuEntry

        If Item.Items Is Nothing Then Exit Sub

        For Each I In Item.Items
            If I.Type = EntryType.Link Then
                If Not ListBox.Items.Contains(I.Name) Then ListBox.Items.Add(I.Name)
            Else
                AddToList(ListBox, I.SubFolder)

            End If

        Next
    End Sub


    ''' <summary>
    ''' Root of the Start menu tree that StartmenuArrived fills.
    ''' </summary>
    Friend Basenode As TreeNode

    Friend Sub StartmenuArrived(ByVal Sender As String, ByVal Startmenu As StartmenuInfo)

        Try
            ' Yes merges the remote menu into the current tree. No clears the tree and marks the
            ' root checked with the folder image before filling it.
            If MsgBox("Das Startmenü vom Computer """ & Sender & """ wurde erfolgreich geladen. Soll es zum aktuellen Startmenü hinzugefügt werden (Ja) oder soll das aktuelle Startmenü durch das Startmenü des Computers ersetzt werden (Nein)? Startmenü hinzufügen?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Startmenü hinzufügen?") = MsgBoxResult.Yes Then
                AddSubFolder(Basenode, Startmenu.RootEntry)
                Basenode.Expand()
            Else
                Basenode.Nodes.Clear()
                Basenode.Checked = True
                Basenode.ImageIndex = 1
                Basenode.SelectedImageIndex = 1
                AddSubFolder(Basenode, Startmenu.RootEntry)
                Basenode.Expand()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        ' The form is notified whether the merge succeeded or its exception was shown.
        MyForm.StartmenuArrived()


    End Sub

    ''' <summary>
    ''' Merges a folder into the tree. Each entry becomes a node checked unless hidden, with image 0
    ''' for links and 1 for folders, and with the entry as Tag.
    ''' </summary>
    Friend Shared Sub AddSubFolder(ByVal BaseNode As TreeNode, ByVal Subfolder As StartmenuFolder)
        Dim MyEntry As StartmenuEntry, NewNode As TreeNode, Found As Boolean
        BaseNode.Tag = Subfolder
        With Subfolder
            If .Items Is Nothing Then Exit Sub
            For Each MyEntry In .Items
                If MyEntry.Type = EntryType.Link Then
                    NewNode = New TreeNode(MyEntry.Name)
                    NewNode.Checked = Not MyEntry.Hide
                    NewNode.ImageIndex = 0
                    NewNode.Tag = MyEntry
                    NewNode.SelectedImageIndex = 0
                    Dim I As TreeNode
                    Found = False

                    For Each I In BaseNode.Nodes
                        ' Duplicates are matched by text plus image index, so a link and a folder
                        ' with the same name both stay. An existing match keeps its own Checked
                        ' state and Tag.
                        If I.Text = NewNode.Text And I.ImageIndex = NewNode.ImageIndex Then
                            Found = True
                            Exit For
                        End If
                    Next
                    If Not Found Then
                        BaseNode.Nodes.Add(NewNode)
                    End If
                Else
                    NewNode = New TreeNode(MyEntry.Name)
                    NewNode.Checked = Not MyEntry.Hide
                    NewNode.ImageIndex = 1
                    NewNode.Tag = MyEntry
                    NewNode.SelectedImageIndex = 1
                    Dim I As TreeNode
                    Found = False

                    For Each I In BaseNode.Nodes
                        If I.Text = NewNode.Text And I.ImageIndex = NewNode.ImageIndex Then
                            Found = True
                            Exit For
                        End If
                    Next
                    If Not Found Then
                        BaseNode.Nodes.Add(NewNode)
                        AddSubFolder(NewNode, MyEntry.SubFolder)
                        NewNode.Expand()
                    Else
                        AddSubFolder(I, MyEntry.SubFolder)
                        I.Expand()
                    End If
                End If
            Next
        End With

    End Sub


    Friend Function GetLockCommand(ByVal ShowForm As Boolean) As Command
        Dim Sure As String = "0"
        If ShowForm Then
            Sure = "1"
        End If
        ' The Show argument is "1" when the form should be shown on the locked computer and "0"
        ' otherwise.
        Return Command.FromData("LockPC", Name, Argument.FromData("Show", Sure))
    End Function

    Friend Function GetUnLockCommand() As Command
        Return Command.FromData("UnLockPC", "", Name)
    End Function

    Friend Function GetUpdateCommand(ByVal User As RightSet) As Command

        ' This changes the passed set itself, so later serializations of it also carry RootFolder.
        User.FolderAccessRights.ServerRootPath = RootFolder

        Dim UpdateCommand As Command = Command.FromData("LogonUser", Name, New Argument("UserInfo", User.ToString()))
        Return UpdateCommand
    End Function



    Public Sub SetRights(ByVal Computers As IDictionary, ByVal RightSetToLoad As RightSet)
        ' Each value must be a CommSocket. The LogonUser command is sent, then the computer's key
        ' is removed from every other set in RightSets and from DefaultUser.
        For Each MyComp As CommSocket In Computers.Values
            MyComp.SendSomething(GetUpdateCommand(RightSetToLoad), MyComp.StandardRemoteEndPoint, Name)
            For Each K As RightSet In RightSets
                If K IsNot RightSetToLoad AndAlso K.ComputersLoadedOn.ContainsKey(MyComp.OwnKey) Then
                    K.ComputersLoadedOn.Remove(MyComp.OwnKey)
                End If
            Next
            If DefaultUser IsNot RightSetToLoad AndAlso DefaultUser.ComputersLoadedOn.ContainsKey(MyComp.OwnKey) Then
                DefaultUser.ComputersLoadedOn.Remove(MyComp.OwnKey)
            End If
            ' Skips computers already recorded, so their keys are never added twice.
            If RightSetToLoad.ComputersLoadedOn.ContainsKey(MyComp.OwnKey) Then Continue For
            RightSetToLoad.ComputersLoadedOn.Add(MyComp.OwnKey, MyComp)
        Next
    End Sub


    Public Overloads Sub RefreshComputersLoadedOn(ByVal RightSet As RightSet)
        RefreshComputersLoadedOn(RightSet, False)
    End Sub
    ''' <summary>
    ''' refreshes the computers loaded on for this rightset; Remove will remove this right set from the computers
    ''' </summary>
    Public Overloads Sub RefreshComputersLoadedOn(ByVal RightSet As RightSet, ByVal Remove As Boolean)
        ' The snapshot is taken before any group edits, so SetRights later targets exactly the
        ' computers that had this set.
        Dim LoadWithGroup As SolbeLio.CommTeaching.Extensions.Collections.List = RightSet.ComputersLoadedOn.Clone()
        If CommGroup IsNot Nothing Then
            For Each MyGroup As CommGroupPlugin.Group In CommGroup.Groups.Values
                Dim Removed As Boolean = False
                Dim ME_is_removed As Boolean = False
                If MyGroup.ExtraData.ContainsField(Name, "RightsData") Then
                    Dim GroupData As Byte() = MyGroup.ExtraData.ReadField(Name, "RightsData")
                    ' A field holding exactly the bytes 255, 0, 255 is not parsed as a right set.
                    ' Any other content is decoded as Unicode text and matched by name.
                    If GroupData.Length <> 3 OrElse GroupData(0) <> 255 OrElse GroupData(1) <> 0 OrElse GroupData(2) <> 255 Then
                        Dim GroupRights As RightSet = RightSet.FromString(System.Text.Encoding.Unicode.GetString(GroupData))
                        If GroupRights.Name = RightSet.Name Then
                            ' A matching group entry is deleted on Remove or rewritten with the
                            ' current serialization otherwise.
                            If Remove Then
                                MyGroup.ExtraData.RemoveField(Name, "RightsData")
                            Else
                                MyGroup.ExtraData.AddField(Name, "RightsData", System.Text.Encoding.Unicode.GetBytes(RightSet.ToString()))
                            End If
                            ME_is_removed = True
                        End If
                    End If
                End If
                For Each Mem As CommGroupPlugin.Group.Member In MyGroup.Members.Values
                    If Mem.ExtraData.ContainsField(Name, "RightsData") Then
                        Dim GroupData As Byte() = Mem.ExtraData.ReadField(Name, "RightsData")
                        If GroupData.Length <> 3 OrElse GroupData(0) <> 255 OrElse GroupData(1) <> 0 OrElse GroupData(2) <> 255 Then
                            Dim MemRights As RightSet = RightSet.FromString(System.Text.Encoding.Unicode.GetString(GroupData))

                            If MemRights.Name = RightSet.Name Then
                                If Remove Then
                                    Mem.ExtraData.RemoveField(Name, "RightsData")
                                Else
                                    Mem.ExtraData.AddField(Name, "RightsData", System.Text.Encoding.Unicode.GetBytes(RightSet.ToString()))
                                End If
                                Removed = True
                            End If
                        End If
                    End If
                    ' Member data is pushed to the remote side whenever its group or the member
                    ' itself matched.
                    If Removed OrElse ME_is_removed Then
                        CommGroup.RefreshMemberOnRemote(Mem)
                    End If
                Next
            Next
        End If
        ' On Remove, computers that had this set get DefaultUser. Otherwise the updated set is
        ' sent to them again.
        If Remove Then
            SetRights(LoadWithGroup, DefaultUser)
        Else
            SetRights(LoadWithGroup, RightSet)
        End If
    End Sub

    Public Sub UpdateRightToProxy(ByVal User As RightSet)
        ' Uses the set's internet rights and the computers it is loaded on.
        UpdateRightToProxy(User.InternetAccessRights, User.ComputersLoadedOn)
    End Sub

End Class

End Namespace
