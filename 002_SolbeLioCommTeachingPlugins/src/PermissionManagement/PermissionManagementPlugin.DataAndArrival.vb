Imports SolbeLio.CommTeaching.Proxy
Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking
Imports SolbeLio.CommTeaching.Extensions
Imports SolbeLio.CommTeaching.Plugins.CommBase
Imports SolbeLio.CommTeaching.Plugins.CommBase.PluginPrototypes
Imports SolbeLio.CommTeaching.Plugins.CommandList
Imports SolbeLio.CommTeaching.Plugins.Help
Imports SolbeLio.CommTeaching.Plugins.Logging
Imports SolbeLio.CommTeaching.Plugins.Roomview
Imports SolbeLio.CommTeaching.Plugins.SoftWare

Namespace PermissionManagement
    Partial Public NotInheritable Class PermissionManagementPlugin
        Inherits CommPluginPrototype

        Friend QuickTasks As QuickTaskCollection
        Friend PMGeneralInfo, SetSetsWithGroupMgr, SetupInternet, SetupFolderSharing As HelpContent
        ''' <summary>
        ''' The lock screen while this computer is locked.
        ''' </summary>
        Private LockForm As frmLockPC
        ''' <summary>
        ''' The program each computer runs through the program starter, by its key (teacher side).
        ''' </summary>
        Friend ReadOnly LaunchedPrograms As New Hashtable
        Friend Event RightSetChanged As RightSetChangedEventHandler
        Friend Event ProgramChanged As ProgramChangedEventHandler

        Friend Declare Ansi Function FindExecutable Lib "shell32.dll" Alias "FindExecutableA" (ByVal lpFile As String, ByVal lpDirectory As String, ByVal lpResult As String) As Integer

#Region " Plugin data "
        Public Shared ReadOnly Property DefaultName() As String
            Get
                Return "SolbeLio.CommTeaching.Plugins.PermissionManagement.PermissionManagementPlugin"
            End Get
        End Property

        Public Overrides ReadOnly Property Name() As String
            Get
                Return DefaultName
            End Get
        End Property

        Public Overrides ReadOnly Property GUIName() As String
            Get
                Return "Rechtemanagement"
            End Get
        End Property

        Public Overrides ReadOnly Property Description() As String
            Get
                Return "Berechtigungen für die Computer der Teilnehmer, Sperren der Computer und der Programmstarter"
            End Get
        End Property

        Friend ReadOnly Property RightSets() As RightSetCollection
            Get
                Return _RightSets
            End Get
        End Property

        ''' <summary>
        ''' The system right presets (PolicyCollection); those with a hash below 11 are built in.
        ''' </summary>
        Friend ReadOnly Property PolicyCollections() As ArrayList
            Get
                Return _PolicyCollections
            End Get
        End Property

        Friend Function GetFreeHash() As Integer
            Dim Hash As Integer = 10
            For Each Collection As PolicyCollection In _PolicyCollections
                Hash = Math.Max(Hash, Collection.Hash)
            Next
            Return Hash + 1
        End Function
#End Region

        Public Overrides Sub OnInsert()
            SoftPlug = CType(PluginInterface.GetPlugin(SoftPlugin.DefaultName), SoftPlugin)
            BasePlug = CType(PluginInterface.GetPlugin(BasePlugin.DefaultName), BasePlugin)
            Logging = CType(PluginInterface.GetPlugin(LoggingPlugin.DefaultName), LoggingPlugin)
            If Logging IsNot Nothing Then LoggingDelegate = AddressOf Logging.Log
            ProgramLauncher = New ProgramLauncher
            _RightSets = New RightSetCollection
            _PolicyCollections = New ArrayList
            LoadSettings()

            If SoftPlug.IsAdminSoftware Then
                Roomview = CType(PluginInterface.GetPlugin(RoomviewPlugin.DefaultName), RoomviewPlugin)
                CommandList = CType(PluginInterface.GetPlugin(CommandListPlugin.DefaultName), CommandListPlugin)
                MyfrmSetCmdPanel = New frmSetCmdPanel(Me)
                MyfrmLockComputerPanel = New frmLockComputerPanel(Me)
                MyfrmStartProgramForm = New frmStartProgramForm(Me)
                MyForm = New frmPermissionManagementMain(Me)
                MyOptionContent = New frmSettingsPanel(Me)
                SoftPlug.AddContent(SoftPlugin.ContentTypeEnum.OptionPanel, MyOptionContent)
                MyFirstComputerScreen = New RoomviewPropPanel(Me)
                MySecondComputerScreen = New ProgStarterPanel(Me)
                Roomview.RegisterComputerScreen(MyFirstComputerScreen)
                Roomview.RegisterComputerScreen(MySecondComputerScreen)
                SetupCmds()
            End If
        End Sub

#Region " Commands from the other side "
        Public Overrides Sub ItemArrival(ByVal Item As CommTeachingSendableType, ByVal SenderSocket As CommSocket)
            If TypeOf Item Is CommData Then
                ' A start menu a computer sent: for the program starter or for the open wizard.
                Dim Menu As StartmenuInfo = StartmenuInfo.FromString(System.Text.Encoding.Unicode.GetString(CType(Item, CommData).Buffer))
                If Item.ExtraInfo = "Startmenu|Programmstarter" Then
                    StartmenuArrivedEx(Menu, SenderSocket.StandardRemoteEndPoint)
                ElseIf Item.ExtraInfo = "Startmenu|" AndAlso Basenode IsNot Nothing Then
                    StartmenuArrived(SenderSocket.OwnKey, Menu)
                End If
                Exit Sub
            End If
            If Not TypeOf Item Is Command Then Exit Sub
            Dim Cmd As Command = CType(Item, Command)

            If SoftPlug.IsAdminSoftware Then
                Select Case Cmd.CommandCode
                    Case "GetDefaultUser"
                        Dim Reply As Command = GetUpdateCommand(DefaultUser)
                        Reply.CommandCode = "GetDefaultUserReply"
                        SenderSocket.SendSomething(Reply, SenderSocket.StandardRemoteEndPoint, Name)
                    Case "GetCurUserReply"
                        ComputerReported(SenderSocket, Cmd.Arguments("LocalUser").Value, Cmd.Arguments.ContainsKey("IsGroupUser"), Cmd.Arguments("CurLaunchedFile").Value)
                    Case "CouldntLoadProgram"
                        If LoggingDelegate IsNot Nothing Then LoggingDelegate(LoggingPlugin.ErrorImportance.Warning, LoggingPlugin.ErrorType.FuntionNotAvaiable, LoggingPlugin.ErrorSource.Plugin, "Das Programm """ & Cmd.Arguments("Prog").Value & """ konnte auf dem Computer nicht gestartet werden.", "Wählen Sie ein Programm, das im Startmenü des Computers vorhanden ist.", 0, GUIName, SenderSocket.OwnKey)
                    Case "CurrentInternetSettings"
                        ' A computer's internet rights go to the proxy, and its browser is pointed at the proxy.
                        Dim Computer As New Hashtable
                        Computer.Add(SenderSocket.OwnKey, SenderSocket)
                        UpdateRightToProxy(InternetAccessInfo.FromString(Cmd.ExtraInfo, ""), Computer)
                        UpdateBrowser(Computer)
                End Select
                Exit Sub
            End If

            Select Case Cmd.CommandCode
                Case "LogonUser"
                    ' The set for this computer; a course's set stays in force until the course ends.
                    Dim NewSet As RightSet = RightSet.FromString(Cmd.Arguments("UserInfo").Value)
                    If NewSet.Name = DefaultUser.Name Then
                        DefaultUser = NewSet
                        ComputerUser = Nothing
                    Else
                        ComputerUser = NewSet
                    End If
                    If GroupUser Is Nothing Then LogonLocalComplete(NewSet)
                    SaveSettings()
                Case "GetDefaultUserReply"
                    Dim WasDefault As Boolean = CurrentUser Is Nothing OrElse CurrentUser Is DefaultUser
                    DefaultUser = RightSet.FromString(Cmd.Arguments("UserInfo").Value)
                    If WasDefault AndAlso GroupUser Is Nothing AndAlso ComputerUser Is Nothing Then LogonLocalComplete(DefaultUser)
                    SaveSettings()
                Case "LockPC"
                    LockComputer(Cmd.Arguments("Show").Value = "1")
                Case "UnLockPC"
                    LockNextTime = False
                    If LockForm IsNot Nothing Then LockForm.Dispose()
                    LockForm = Nothing
                Case "RefreshProxySettings", "RefreshProxySettingsIfNotStarted"
                    ' This computer is the internet computer; IfNotStarted leaves a running proxy as it is.
                    If Cmd.CommandCode = "RefreshProxySettings" OrElse MyProxy Is Nothing Then
                        ProxySettings = ProxyServerSettings.FromString(Cmd.Arguments("Settings").Value)
                        ProxyComputer = LocalPCText
                        InitializeLocalProxy()
                        SaveSettings()
                    End If
                Case "UpdateRightToProxy"
                    For Each IP As String In Split(Cmd.Arguments("IPs").Value, ";")
                        If IP <> "" Then MyProxy.AddRight(InternetAccessInfo.FromString(Cmd.Arguments("Rights").Value, IP))
                    Next
                Case "UpdateBrowser"
                    UpdateBrowserSettings(ProxyServerSettings.FromString(Cmd.Arguments("ProxySettings").Value), SoftPlug.CurrentUserToken)
                Case "GetInternetSettings"
                    SendInternetRightsToProxy()
                Case "LoadStartMenu"
                    Dim Menu As New StartmenuInfo
                    ' The program starter lists only programs that exist; the wizard wants their hashes.
                    Menu.LoadLocalStartmenu(SoftPlug.CurrentUserToken, Cmd.ExtraInfo <> "", Cmd.ExtraInfo = "")
                    SendSomething(New CommData(Name, System.Text.Encoding.Unicode.GetBytes(Menu.toString), "Startmenu|" & Cmd.ExtraInfo), BasePlug.Teacher)
                Case "StartProgram"
                    LoadLauncher(Cmd.Arguments("Prog").Value, BasePlug.Teacher, Cmd.Arguments("ForbidOthers").Value = "1", Cmd.Arguments("SaveSettings").Value = "1", Cmd.Arguments("Restart").Value = "1")
                    SendSomething(GetCurrentUserCommand, BasePlug.Teacher)
                Case "ReleaseWindows"
                    ProgramLauncher.StopControl()
                    If CurForbidOthers Then
                        ProgramChecker.StopChecking()
                        If CurrentUser IsNot Nothing AndAlso CurrentUser.RightsSet AndAlso CurrentUser.ProgramAccessRights.Enabled Then
                            ProgramChecker.CheckProcesses(New ArrayList, CurrentUser.ProgramAccessRights.Items, CurrentUser.ProgramAccessRights.AllowExtra)
                        End If
                    End If
                    CurLaunchedFile = ""
                    CurLauncherEnabled = False
                    CurForbidOthers = False
                    LauncherWasstarted = False
                    SaveSettings()
                    SendSomething(GetCurrentUserCommand, BasePlug.Teacher)
                Case "ExecuteCommand"
                    ' A single word (program, document or address) is opened with the shell; otherwise
                    ' the first word is the program and the rest its parameters. The program starter's
                    ' own program stays under its control.
                    Dim Line As String = Cmd.Arguments("Command").Value.Trim
                    Dim Split As Integer = Line.IndexOf(" "c)
                    Try
                        If Split < 0 Then
                            ProgramLauncher.ShellExecute(SoftPlug.CurrentUserToken, Line, "", "", False)
                        Else
                            Dim Runner As New ProgramLauncher
                            Runner.LaunchAndControl(SoftPlug.CurrentUserToken, Line.Substring(0, Split), "", Line.Substring(Split + 1), False, Nothing)
                        End If
                    Catch ex As Exception
                        If LoggingDelegate IsNot Nothing Then LoggingDelegate(LoggingPlugin.ErrorImportance.Warning, LoggingPlugin.ErrorType.FuntionNotAvaiable, LoggingPlugin.ErrorSource.Plugin, "Das Kommando """ & Line & """ konnte nicht ausgeführt werden.", ex.Message, 0, GUIName, "Lokaler Computer")
                    End Try
            End Select
        End Sub

        ''' <summary>
        ''' Notes which set (unless a course's) and which program a computer reports.
        ''' </summary>
        Private Sub ComputerReported(ByVal Socket As CommSocket, ByVal SetName As String, ByVal IsGroupUser As Boolean, ByVal Program As String)
            Dim Current As RightSet = Nothing
            If RightSets.Contains(SetName) Then
                Current = RightSets(SetName)
            ElseIf SetName = DefaultUser.Name Then
                Current = DefaultUser
            End If
            If Not IsGroupUser AndAlso Current IsNot Nothing Then
                For Each K As RightSet In RightSets
                    If K IsNot Current Then K.ComputersLoadedOn.Remove(Socket.OwnKey)
                Next
                If DefaultUser IsNot Current Then DefaultUser.ComputersLoadedOn.Remove(Socket.OwnKey)
                If Not Current.ComputersLoadedOn.ContainsKey(Socket.OwnKey) Then Current.ComputersLoadedOn.Add(Socket.OwnKey, Socket)
            End If
            LaunchedPrograms(Socket.OwnKey) = Program
            RaiseEvent RightSetChanged(Socket, Current)
            RaiseEvent ProgramChanged(Socket, Program)
        End Sub

        ''' <summary>
        ''' Shows the lock screen (Show) or only blocks keyboard and mouse; without a user session
        ''' the lock waits for the next one.
        ''' </summary>
        Private Sub LockComputer(ByVal Show As Boolean)
            If Not SoftPlug.UIIsAvailable Then
                LockNextTime = True
                LockNextTimeShow = Show
                Exit Sub
            End If
            LockNextTime = False
            If LockForm IsNot Nothing Then LockForm.Dispose()
            LockForm = New frmLockPC
            If Show Then LockForm.Show()
            LockForm.Start(Show)
        End Sub
#End Region

#Region " Settings "
        ''' <summary>
        ''' Saves the folder and internet sharing, the default set, the system right presets, this
        ''' computer's own set and the program starter's state.
        ''' </summary>
        Friend Sub SaveSettings()
            SaveText("RootFolder", RootFolder)
            SaveText("ProxyComputer", ProxyComputer)
            SaveText("ProxySettings", ProxySettings.ToString)
            SaveText("ProxyRestoreString", ProxyRestoreString)
            SaveText("DefaultUser", DefaultUser.ToString)
            SaveText("ComputerUser", If(ComputerUser Is Nothing, "", ComputerUser.ToString))
            SaveText("Launcher", String.Join("|", New String() {CInt(LauncherWasstarted).ToString, CInt(CurLauncherEnabled).ToString, CInt(CurForbidOthers).ToString, CInt(CurSaveSettings2).ToString, CInt(CurRestart).ToString, CurLaunchedFile}))
            Dim Presets As New IO.MemoryStream
            For Each Collection As PolicyCollection In _PolicyCollections
                Dim Data() As Byte = Collection.Save
                Presets.Write(BitConverter.GetBytes(Data.Length), 0, 4)
                Presets.Write(Data, 0, Data.Length)
            Next
            SoftPlug.SaveIntoConfig(Name, "PolicyCollections", Presets.ToArray)
        End Sub

        Private Sub LoadSettings()
            RootFolder = LoadText("RootFolder")
            ProxyComputer = LoadText("ProxyComputer")
            ProxySettings = ProxyServerSettings.FromString(LoadText("ProxySettings"))
            ProxyRestoreString = LoadText("ProxyRestoreString")
            DefaultUser = RightSet.FromString(LoadText("DefaultUser"))
            If DefaultUser.Name = "" Then DefaultUser.Name = "(Standard)"
            If LoadText("ComputerUser") <> "" Then ComputerUser = RightSet.FromString(LoadText("ComputerUser"))
            If Not SoftPlug.IsAdminSoftware Then CurrentUser = If(ComputerUser, DefaultUser)

            Dim Launcher() As String = Split(LoadText("Launcher"), "|", 6)
            If Launcher.Length = 6 Then
                LauncherWasstarted = Launcher(0) <> "0"
                CurLauncherEnabled = Launcher(1) <> "0"
                CurForbidOthers = Launcher(2) <> "0"
                CurSaveSettings2 = Launcher(3) <> "0"
                CurRestart = Launcher(4) <> "0"
                CurLaunchedFile = Launcher(5)
            End If

            Dim Presets() As Byte
            SoftPlug.LoadFromConfig(Presets, Name, "PolicyCollections")
            If Presets Is Nothing Then
                Dim Builtin As New PolicyCollection(1, "Standardvorlage")
                Builtin.LoadDefault()
                _PolicyCollections.Add(Builtin)
            Else
                Dim i As Integer
                While i < Presets.Length
                    Dim Data(BitConverter.ToInt32(Presets, i) - 1) As Byte
                    Array.Copy(Presets, i + 4, Data, 0, Data.Length)
                    Dim Collection As New PolicyCollection(0, "")
                    Collection.Restore(Data)
                    _PolicyCollections.Add(Collection)
                    i += 4 + Data.Length
                End While
            End If

            Dim Users As String = LoadText("Users")
            If Users <> "" Then
                For Each User As String In Split(Users, "/[]zuiopü+")
                    _RightSets.Add(RightSet.FromString(User))
                Next
            End If
            InitializeLocalProxy()
        End Sub

        Private Sub SaveText(ByVal Key As String, ByVal Text As String)
            SoftPlug.SaveIntoConfig(Name, Key, System.Text.Encoding.Unicode.GetBytes(If(Text, "")))
        End Sub

        Private Function LoadText(ByVal Key As String) As String
            Dim Data() As Byte
            SoftPlug.LoadFromConfig(Data, Name, Key)
            If Data Is Nothing Then Return ""
            Return System.Text.Encoding.Unicode.GetString(Data)
        End Function
#End Region

    End Class
End Namespace
