' Pushes internet-access rights and proxy settings either to a remote proxy computer or into the
' local proxy, sends browser proxy settings to client computers, writes those settings into a
' user's Internet Settings registry key, and adds or removes group tasks and help content as other
' plugins come and go. ProxyComputer is the shared switch: an empty value means no proxy,
' LocalPCText means this machine, and any other value is matched as text against the remote
' addresses in BasePlug.Connections. UpdateRightToProxy and UpdateBrowser both locate the proxy
' that way before sending commands, and RefreshProxySettings sends settings first, then
' reinitializes the local proxy, then asks each right set's computers for their internet settings.
' Plugin insertion and removal are paired, so tasks and help items registered on insertion are
' taken back down before the other plugin goes.
Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking
Imports SolbeLio.CommTeaching.Plugins.CommBase
Imports SolbeLio.CommTeaching.Plugins.Logging.LoggingPlugin
Imports SolbeLio.CommTeaching.Extensions

Namespace PermissionManagement

    Partial Public NotInheritable Class PermissionManagementPlugin
        Inherits SolbeLio.CommTeaching.Plugins.CommBase.PluginPrototypes.CommPluginPrototype

        ''' <summary>
        ''' Transfers one rights object to the proxy for every computer in ComputersLoadedOn and
        ''' does nothing while ProxyComputer is empty. For a remote proxy, the proxy's connection
        ''' receives two commands. For the local proxy, ProxyComm stays Nothing and the rights go
        ''' straight into MyProxy, one entry per address. If a remote proxy has no open connection,
        ''' only a warning is logged.
        ''' </summary>
        Public Sub UpdateRightToProxy(ByVal Rights As InternetAccessInfo, ByVal ComputersLoadedOn As IDictionary)
            Dim CanFindProxy As Boolean = False
            Dim ProxyComm As CommSocket = Nothing
            ' Left as Nothing on purpose; VB's & treats Nothing as an empty string, so the first
            ' concatenation needs no seed.
            Dim IPs As String

            If ProxyComputer <> "" Then
                If ProxyComputer <> LocalPCText Then
                    For Each Comm As CommSocket In BasePlug.Connections
                        ' Matching is by exact text, so ProxyComputer must hold the address in the
                        ' same form that IPAddress.ToString produces.
                        If Comm.StandardRemoteEndPoint.Address.ToString = ProxyComputer Then
                            ProxyComm = Comm
                            CanFindProxy = True
                            Exit For
                        End If
                    Next
                Else
                    CanFindProxy = True
                End If

                If Not CanFindProxy AndAlso ProxyComputer <> LocalPCText Then
                    If LoggingDelegate IsNot Nothing Then LoggingDelegate(ErrorImportance.Warning, ErrorType.FuntionNotAvaiable, ErrorSource.Plugin, "Fehler in Internetfreigabe: Internet- Computer mit der IP """ & ProxyComputer & """ ist nicht vorhanden. Die Internetrechte konnten nicht auf die Computer, auf denen die Berechtigung gesetzt ist, übertragen werden.", "Setzen Sie den Proxy erneut im Menü ""Extras"" unter ""Optionen...""", 0, "Rechtemanagement", ProxyComputer)
                Else
                    For Each Comm As CommSocket In ComputersLoadedOn.Values
                        IPs &= Comm.StandardRemoteEndPoint.Address.ToString & ";"
                    Next

                    If ProxyComm IsNot Nothing Then
                        ' The settings go out before the rights on the same connection, and the
                        ' rights command carries the whole semicolon list built above.
                        ProxyComm.SendSomething(Command.FromData("RefreshProxySettingsIfNotStarted", Name, New Argument("Settings", ProxySettings.ToString)), ProxyComm.StandardRemoteEndPoint, Name)
                        ProxyComm.SendSomething(Command.FromData("UpdateRightToProxy", Name, New Argument("Rights", Rights.ToString), New Argument("IPs", IPs)), ProxyComm.StandardRemoteEndPoint, Name)
                    Else
                        Dim IPList() As String = Split(IPs, ";")
                        If IPList Is Nothing OrElse IPList.Length > 0 Then
                            For i As Integer = 0 To UBound(IPList) - 1
                                ' The rights are re-parsed from their string form together with
                                ' one address, so each computer gets its own InternetAccessInfo
                                ' rather than a shared instance.
                                MyProxy.AddRight(InternetAccessInfo.FromString(Rights.ToString, IPList(i)))
                            Next
                        End If
                    End If
                End If
            End If
        End Sub

#Region "Internal for Constants"
        ''' <summary>
        ''' Marker value that ProxyComputer holds when this computer itself is the proxy. It is
        ''' compared by exact string equality everywhere, so any change to the text changes which
        ''' branch runs.
        ''' </summary>
        Friend Shared ReadOnly Property LocalPCText As String
            Get
                Return "(lokaler Computer)"
            End Get
        End Property
#End Region

        ''' <summary>
        ''' Unlike UpdateRightToProxy, there is no Exit For here, so every connection whose address
        ''' matches receives the settings. InitializeLocalProxy runs whether or not a remote proxy
        ''' was reached.
        ''' </summary>
        Public Sub RefreshProxySettings()
            'update remote version:
            If ProxyComputer <> "" AndAlso ProxyComputer <> LocalPCText Then
                For Each Comm As CommSocket In BasePlug.Connections
                    If Comm.StandardRemoteEndPoint.Address.ToString = ProxyComputer Then
                        Comm.SendSomething(Command.FromData("RefreshProxySettings", Name, New Argument("Settings", ProxySettings.ToString)), Comm.StandardRemoteEndPoint, Name)
                    End If
                Next
            End If

            InitializeLocalProxy()

            'and reset browser settings:
            For Each R As RightSet In RightSets
                ' Each right set's computers are asked for their current internet settings after
                ' the proxy has been refreshed.
                RequestInternetSettings(R)
            Next
        End Sub

        Private Sub RequestInternetSettings(ByVal RightSet As RightSet)
            RequestInternetSettings(RightSet.ComputersLoadedOn)
        End Sub

        Private Sub RequestInternetSettings(ByVal Computers As IDictionary)
            For Each Comm As CommSocket In Computers.Values
                ' The request goes to each socket's own remote endpoint. An empty dictionary sends
                ' nothing.
                Comm.SendSomething(Command.FromData("GetInternetSettings", "", Name, True), Comm.StandardRemoteEndPoint, Name)
            Next
        End Sub

        ''' <summary>
        ''' Writes proxy values into the Internet Settings key of the user behind UserToken. If the
        ''' user's hive or the subkey cannot be opened, it returns without change, and every path
        ''' closes whatever keys it opened.
        ''' </summary>
        Private Sub UpdateBrowserSettings(ByVal Settings As ProxyServerSettings, ByVal UserToken As IntPtr)
            Dim UserKey As Microsoft.Win32.RegistryKey = UserToken.GetRegKeyForUser

            If UserKey Is Nothing Then
                Exit Sub
            End If

            ' CreateSubKey opens the key if it exists and creates it otherwise.
            Dim IEKey As Microsoft.Win32.RegistryKey = UserKey.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Internet Settings")
            If IEKey Is Nothing Then
                UserKey.Close()
                Exit Sub
            End If

            If Settings.EnableProxy Then
                IEKey.SetValue("ProxyEnable", 1)
                IEKey.SetValue("ProxyHttp1.1", 1)
                Dim ServerSettingsString As String = _
                    "https=" & Settings.ProxyIP & ":" & Settings.HTTPListenPort.ToString(System.Globalization.NumberFormatInfo.InvariantInfo) & ";http=" & Settings.ProxyIP & ":" & Settings.HTTPListenPort
                ' A port of zero or below leaves out the socks entry entirely.
                If Settings.FTPListenPort > 0 Then
                    ServerSettingsString &= ";socks=" & Settings.ProxyIP & ":" & Settings.FTPListenPort.ToString(System.Globalization.NumberFormatInfo.InvariantInfo)
                End If
                IEKey.SetValue("ProxyServer", ServerSettingsString)
                ' Marks the values as written by this code, so disabling can later tell them apart
                ' from a proxy the user configured.
                IEKey.SetValue("ProxySettingsSetByCT", 1)
            Else
                Dim WasCT As Boolean = False
                ' A missing marker defaults to 0. A value that cannot be converted is swallowed
                ' and leaves WasCT False, so the user's own proxy configuration is left untouched.
                Try
                    WasCT = (Convert.ToInt32(IEKey.GetValue("ProxySettingsSetByCT", 0)) = 1)
                Catch
                End Try
                If WasCT Then
                    IEKey.SetValue("ProxyEnable", 0)
                    IEKey.SetValue("ProxyHttp1.1", 0)
                    IEKey.SetValue("ProxyServer", "")
                    IEKey.SetValue("ProxySettingsSetByCT", 0)
                End If
            End If

            IEKey.Close()
            UserKey.Close()
        End Sub

        Public Overloads Sub UpdateBrowser(ByVal User As RightSet)
            UpdateBrowser(User.ComputersLoadedOn)
        End Sub

        ''' <summary>
        ''' Sends browser proxy settings to each computer in List. With no proxy configured, default
        ''' ProxyServerSettings are sent to turn the proxy off. ProxySettings is shared state that
        ''' this method rewrites before serializing it.
        ''' </summary>
        Public Overloads Sub UpdateBrowser(ByVal List As IDictionary)
            If ProxyComputer <> "" Then
                Dim CanFindProxy As Boolean = False
                If ProxyComputer <> LocalPCText Then 'Bullets 01 Get Proxy (via Socket, should be cached) 
                    For Each Comm As CommSocket In BasePlug.Connections
                        If Comm.StandardRemoteEndPoint.Address.ToString = ProxyComputer Then
                            ' For a remote proxy, the address every client is told comes from the
                            ' live connection to that proxy.
                            ProxySettings.ProxyIP = Comm.StandardRemoteEndPoint.Address.ToString
                            CanFindProxy = True
                            Exit For
                        End If
                    Next
                Else
                    CanFindProxy = True
                End If

                If Not CanFindProxy Then
                    If LoggingDelegate IsNot Nothing Then _
                        LoggingDelegate(ErrorImportance.Warning, ErrorType.FuntionNotAvaiable, ErrorSource.Plugin, "Der Computer mit der IP """ & ProxyComputer & """, welcher als Proxy dienen sollte, ist nicht vorhanden. Die Browsereinstellungen konnten nicht auf den Computer gesetzt werden.", "Setzen Sie den Proxy erneut", 0, "Rechtemanagement", ProxyComputer)

                    'not found -> nothing we can do
                Else
                    For Each Comm As CommSocket In List.Values
                        ' With the local computer as proxy, ProxyIP is overwritten from each
                        ' connection's LocalIP before that connection's command is built.
                        ' Computers can therefore receive different addresses, and ProxySettings
                        ' keeps the last one afterwards.
                        If ProxyComputer = LocalPCText Then 'Bullets 02 If PC is Admin set Proxy Settings (to Send the UI-Manager Real proxy settings in own UI Manager only!!!) 
                            ProxySettings.ProxyIP = Comm.LocalIP.ToString
                        End If
                        Comm.SendSomething(Command.FromData("UpdateBrowser", Name, New Argument("ProxySettings", ProxySettings.ToString)), Comm.StandardRemoteEndPoint, Name)
                    Next
                    'Bullets 05 done, remote computers receive their setting
                End If
            Else
                'deactivate proxy
                Dim EmptySetting_Com As Command = Command.FromData("UpdateBrowser", Name, New Argument("ProxySettings", New ProxyServerSettings().ToString()))
                For Each Comm As CommSocket In List.Values
                    Comm.SendSomething(EmptySetting_Com, Comm.StandardRemoteEndPoint, Name)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Its IsAdminSoftware flag decides whether group tasks are registered and removed, so it
        ''' must be set before a CommGroup plugin is inserted or removed.
        ''' </summary>
        Friend WithEvents SoftPlug As Plugins.SoftWare.SoftPlugin

        ''' <summary>
        ''' Supplies the open connections searched to find the proxy computer.
        ''' </summary>
        Friend WithEvents BasePlug As BasePlugin

#Region "CommGroup tasks"
        ''' <summary>
        ''' These eight tasks exist only in admin software while a CommGroup plugin is attached.
        ''' They are created on insertion and set back to Nothing on removal.
        ''' </summary>
        Friend WithEvents LockGroupTask As Plugins.CommGroup.CommGroupTask
        Friend WithEvents LockMemberTask As Plugins.CommGroup.CommGroupTask
        Friend WithEvents UnLockGroupTask As Plugins.CommGroup.CommGroupTask
        Friend WithEvents UnLockMemberTask As Plugins.CommGroup.CommGroupTask

        Friend WithEvents SetForGroupTask As Plugins.CommGroup.CommGroupTask
        Friend WithEvents SetForMemberTask As Plugins.CommGroup.CommGroupTask
        Friend WithEvents UnSetGroupTask As Plugins.CommGroup.CommGroupTask
        Friend WithEvents UnSetMemberTask As Plugins.CommGroup.CommGroupTask
#End Region

#Region "Attachement/Detachement - core"
        ''' <summary>
        ''' Reacts to other plugins being added. A CommGroup plugin gets four group tasks and four
        ''' member tasks, but only in admin software. A Help plugin is stored and given this
        ''' plugin's help content.
        ''' </summary>
        Public Overrides Sub OnOtherPluginInserted(ByVal Plugin As PluginIFace.Plugin)
            If TypeOf Plugin Is Plugins.CommGroup.CommGroupPlugin Then
                CommGroup = Plugin
                If SoftPlug.IsAdminSoftware Then
                    LockGroupTask = New Plugins.CommGroup.CommGroupTask("Computer der Gruppe sperren")
                    LockMemberTask = New Plugins.CommGroup.CommGroupTask("Computer des Mitglieds sperren")
                    UnLockGroupTask = New Plugins.CommGroup.CommGroupTask("Computer der Gruppe freigeben")
                    UnLockMemberTask = New Plugins.CommGroup.CommGroupTask("Computer des Mitglieds freigeben")
                    CommGroup.AddGroupTask(LockGroupTask)
                    CommGroup.AddGroupTask(UnLockGroupTask)
                    CommGroup.AddMemberTask(LockMemberTask)
                    CommGroup.AddMemberTask(UnLockMemberTask)

                    SetForGroupTask = New Plugins.CommGroup.CommGroupTask("Berechtigungen für Gruppe setzen")
                    UnSetGroupTask = New Plugins.CommGroup.CommGroupTask("Berechtigungen der Gruppe zurücksetzen")
                    SetForMemberTask = New Plugins.CommGroup.CommGroupTask("Berechtigungen für Mitglied setzen")
                    UnSetMemberTask = New Plugins.CommGroup.CommGroupTask("Berechtigungen für Mitglied zurücksetzen")
                    CommGroup.AddGroupTask(SetForGroupTask)
                    CommGroup.AddGroupTask(UnSetGroupTask)
                    CommGroup.AddMemberTask(SetForMemberTask)
                    CommGroup.AddMemberTask(UnSetMemberTask)
                End If
            End If


            If TypeOf Plugin Is SolbeLio.CommTeaching.Plugins.Help.HelpPlugin Then
                HelpPlug = Plugin
                Call AddHelp()
            End If
        End Sub

        ''' <summary>
        ''' Mirrors the insertion handler: the same IsAdminSoftware check removes the same eight
        ''' tasks before the fields are cleared. CommGroup is released in either mode.
        ''' </summary>
        Public Overrides Sub OnOtherPluginBeforeRemove(ByVal plugin As PluginIFace.Plugin)
            If plugin Is HelpPlug Then
                ' The Nothing check keeps a second removal notice from calling RemoveHelp on a
                ' cleared reference.
                If HelpPlug IsNot Nothing Then Call RemoveHelp()
            End If

            If plugin Is CommGroup Then
                If SoftPlug.IsAdminSoftware Then
                    CommGroup.RemoveGroupTask(LockGroupTask)
                    CommGroup.RemoveGroupTask(UnLockGroupTask)
                    CommGroup.RemoveMemberTask(LockMemberTask)
                    CommGroup.RemoveMemberTask(UnLockMemberTask)

                    CommGroup.RemoveGroupTask(SetForGroupTask)
                    CommGroup.RemoveGroupTask(UnSetGroupTask)
                    CommGroup.RemoveMemberTask(SetForMemberTask)
                    CommGroup.RemoveMemberTask(UnSetMemberTask)

                    LockGroupTask = Nothing
                    UnLockGroupTask = Nothing
                    LockMemberTask = Nothing
                    UnLockMemberTask = Nothing

                    SetForGroupTask = Nothing
                    UnSetGroupTask = Nothing
                    SetForMemberTask = Nothing
                    UnSetMemberTask = Nothing

                End If
                CommGroup = Nothing
            End If
        End Sub
#End Region

#Region "Help"
        ''' <summary>
        ''' Takes every help item and the quick tasks back out of the Help plugin. The list is
        ''' handed to RemoveQuickTasks before it is cleared and released.
        ''' </summary>
        Private Sub RemoveHelp()
            HelpPlug.RemoveContent(UseProgramLauncher)
            HelpPlug.RemoveContent(PMGeneralInfo)
            HelpPlug.RemoveContent(CreateSets)
            HelpPlug.RemoveContent(SetSets)
            HelpPlug.RemoveContent(SetSetsWithGroupMgr)
            HelpPlug.RemoveContent(SetupInternet)
            HelpPlug.RemoveContent(SetupFolderSharing)
            HelpPlug.RemoveContent(LockComputerHelp)
            HelpPlug.RemoveContent(ViewFiles)
            HelpPlug.RemoveQuickTasks(QuickTasks)
            QuickTasks.Clear()

            QuickTasks = Nothing
            UseProgramLauncher = Nothing
            PMGeneralInfo = Nothing
            CreateSets = Nothing
            SetSets = Nothing
            SetSetsWithGroupMgr = Nothing
            SetupInternet = Nothing
            SetupFolderSharing = Nothing
            LockComputerHelp = Nothing
            ViewFiles = Nothing
            ' Cleared last, because every call above still goes through HelpPlug.
            HelpPlug = Nothing
        End Sub
#End Region
    End Class

End Namespace
