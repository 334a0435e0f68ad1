Imports System.ServiceProcess
Imports System.Threading
Imports Microsoft.Win32
Imports SolbeLio.CommTeaching.PluginIFace
Imports SolbeLio.CommTeaching.Plugins.CommBase
Imports SolbeLio.CommTeaching.Plugins.SoftWare
Imports SolbeLio.CommTeaching.Plugins.Logging

''' <summary>
''' Der Schülerdienst: hostet die Plugins im Schülermodus; BasePlugin wartet auf den
''' Lehrercomputer und beantwortet dessen Suchanfragen. Die Plugins leben auf einem eigenen Thread mit
''' Windows Forms Nachrichtenschleife, da sie Fenster öffnen.
''' </summary>
Public Class CommTechService
    Inherits ServiceBase

    ''' <summary>Die Plugins, die MasterMain aus CommPlugins.dll lädt, solange keine Liste gespeichert ist.</summary>
    Private Shared ReadOnly DefaultPlugins As String() = { _
        "SolbeLio.CommTeaching.Plugins.CommGroup.CommGroupPlugin", _
        "SolbeLio.CommTeaching.Plugins.Help.HelpPlugin", _
        "SolbeLio.CommTeaching.Plugins.Updater.UpdatePlugin", _
        "SolbeLio.CommTeaching.Plugins.RemoteControl.RemoteControlPlugin", _
        "SolbeLio.CommTeaching.Plugins.PermissionManagement.PermissionManagementPlugin", _
        "SolbeLio.CommTeaching.Plugins.CommLearning.CommLearningPlugin", _
        "SolbeLio.CommTeaching.Plugins.StandardCommands.StandardCommands", _
        "SolbeLio.CommTeaching.Plugins.Chat2.Chat2Plugin", _
        "SolbeLio.CommTeaching.Plugins.CommDiag.CommDiagPlugin"}

    Private WithEvents SoftPlugin As SoftPlugin
    Private PluginInterFace As PluginInterface
    Private BasePlugin As BasePlugin
    Private Logging As LoggingPlugin
    Private MyConfig As Extensions.Config.Config
    Private GlobalConfig As Extensions.Config.Config
    Private RootDirectory As String
    Private UIThread As Thread
    Private UIInvoker As Form
    Private UIContext As ApplicationContext

    Public Sub New()
        Me.ServiceName = "CommTechService"
        RootDirectory = (New IO.FileInfo(Me.GetType.Assembly.Location)).DirectoryName
        ' The system's own separator: under Mono a path with "\" still opens, but the runtime then
        ' misses the file beside an assembly loaded from it (CommPlugins.dll.config).
        If Not RootDirectory.EndsWith(IO.Path.DirectorySeparatorChar) Then RootDirectory &= IO.Path.DirectorySeparatorChar
        ' mono-service runs the service in a domain of its own, where Mono ignores the exe's binding
        ' redirects: the designers' resources ask for System.Resources.Extensions 4.0.0.0, which is the
        ' newer one beside the exe.
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf ResolveBesideExe
    End Sub

    Private Function ResolveBesideExe(ByVal sender As Object, ByVal e As ResolveEventArgs) As Reflection.Assembly
        Dim File As String = RootDirectory & New Reflection.AssemblyName(e.Name).Name & ".dll"
        If IO.File.Exists(File) Then Return Reflection.Assembly.LoadFrom(File)
        Return Nothing
    End Function

    <MTAThread()> Shared Sub Main()
        ServiceBase.Run(New CommTechService)
    End Sub

    ''' <summary>Die Konfiguration des Dienstes, neben der exe.</summary>
    Public ReadOnly Property ConfigPath() As String
        Get
            Return RootDirectory & "CommTechService.ctu"
        End Get
    End Property

    ''' <summary>Die globale Konfiguration des Dienstes, neben der exe.</summary>
    Public ReadOnly Property GlobalConfigPath() As String
        Get
            Return RootDirectory & "CommTechService.ctg"
        End Get
    End Property

#Region " Start und Stop "

    ''' <summary>
    ''' Startet den Thread der Plugins und kehrt zurück, sobald die Plugins laufen. Ein Fehler
    ''' beim Start lässt den Dienst nicht starten.
    ''' </summary>
    Protected Overrides Sub OnStart(ByVal args() As String)
        Dim Ready As New ManualResetEvent(False), Failure As Exception = Nothing
        UIContext = New ApplicationContext
        UIThread = New Thread(Sub()
                                  UIInvoker = New Form
                                  UIInvoker.Handle.ToInt64()
                                  UIInvoker.BeginInvoke(New MethodInvoker(Sub()
                                                                              Try
                                                                                  StartSoftware()
                                                                              Catch ex As Exception
                                                                                  Failure = ex
                                                                                  ExitUIThread()
                                                                              End Try
                                                                              Ready.Set()
                                                                          End Sub))
                                  Application.Run(UIContext)
                              End Sub)
        UIThread.SetApartmentState(ApartmentState.STA)
        UIThread.IsBackground = True
        UIThread.Start()
        Ready.WaitOne()
        If Failure IsNot Nothing Then Throw New InvalidOperationException("Der Dienst konnte nicht gestartet werden.", Failure)
    End Sub

    Protected Overrides Sub OnStop()
        If UIThread Is Nothing OrElse Not UIThread.IsAlive Then Return
        UIInvoker.Invoke(New MethodInvoker(Sub()
                                               ShutDownSoftware()
                                               ExitUIThread()
                                           End Sub))
        UIThread.Join()
    End Sub

    ''' <summary>
    ''' Beendet die Nachrichtenschleife über ein eigenes (nie angezeigtes) Hauptfenster: unter Mono
    ''' beendet Application.ExitThread ohne Hauptfenster die Schleife des Threads, der das erste
    ''' Fenster geöffnet hat, nicht unbedingt diese.
    ''' </summary>
    Private Sub ExitUIThread()
        UIContext.MainForm = UIInvoker
        UIContext.ExitThread()
    End Sub

    Private Sub StartSoftware()
        MyConfig = New Extensions.Config.Config
        GlobalConfig = New Extensions.Config.Config
        If IO.File.Exists(GlobalConfigPath) Then GlobalConfig.LoadFromFile(GlobalConfigPath, False)
        MyConfig.LoadFromFile(ConfigPath, False)

        PluginInterFace = New PluginInterface
        SoftPlugin = New SoftPlugin(False, True)
        BasePlugin = New BasePlugin
        Logging = New LoggingPlugin
        PluginInterFace.AddPluginByReference(SoftPlugin)
        PluginInterFace.AddPluginByReference(BasePlugin)
        PluginInterFace.AddPluginByReference(Logging)

        ' Die gespeicherte Liste enthält auch die Plugins, die der Lehrer mit "Plugins angleichen"
        ' geschickt hat. Ohne Liste kommt der Standardsatz aus CommPlugins.dll, wenn die Datei da ist.
        Dim SoftData() As Byte = MyConfig.GetConfigPart(SoftPlugin.DefaultName, "Plugins")
        If SoftData IsNot Nothing AndAlso BitConverter.ToInt32(SoftData, 0) > 0 Then
            PluginInterFace.LoadPluginsFromRestoreData(SoftData)
        ElseIf IO.File.Exists(RootDirectory & "CommPlugins.dll") Then
            Dim InitialAssembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(RootDirectory & "CommPlugins.dll")
            For Each TypeName As String In DefaultPlugins
                If TypeName.EndsWith("CommLearningPlugin") AndAlso Not Localization.IsCommTeaching Then Continue For
                PluginInterFace.AddPlugin(InitialAssembly, TypeName)
            Next
        End If

        SoftPlugin.OnSoftwareLoaded()

        ' Der angemeldete Benutzer ist hier der des Prozesses; ein Token gibt es unter Linux nicht.
        SoftPlugin.CurrentUserToken = IntPtr.Zero
        SoftPlugin.CurrentUser = Environment.UserName
        SoftPlugin.OnUIStateChanged(True)
    End Sub

    Private Sub ShutDownSoftware()
        PrepareSaving()
        PluginInterFace.Destroy()
        ' Nach Destroy, damit auch das gespeichert wird, was die Plugins beim Entfernen ablegen.
        SaveToDisk()
    End Sub

#End Region

#Region " Konfiguration "

    Private Sub PrepareSaving()
        MyConfig.AddConfigPart(SoftPlugin.DefaultName, "Plugins", PluginInterFace.GetPluginRestoreData)
        SoftPlugin.OnBeforeConfigSave()
    End Sub

    Private Function SaveToDisk() As Boolean
        Return MyConfig.SaveToFile(ConfigPath, False) And GlobalConfig.SaveToFile(GlobalConfigPath, False)
    End Function

    Private Sub SoftPlugin_OnSaveUser() Handles SoftPlugin.OnSaveUser
        PrepareSaving()
        SaveToDisk()
    End Sub

    Private Sub SoftPlugin_OnDoLoadFromConfig(ByRef data() As Byte, ByVal Name As String, ByVal objkey As String) Handles SoftPlugin.OnDoLoadFromConfig
        data = MyConfig.GetConfigPart(Name, objkey)
    End Sub

    Private Sub SoftPlugin_OnDoSaveIntoConfig(ByVal Name As String, ByVal objkey As String, ByVal data() As Byte) Handles SoftPlugin.OnDoSaveIntoConfig
        MyConfig.AddConfigPart(Name, objkey, data)
    End Sub

    Private Sub SoftPlugin_OnDoRemoveFromConfig(ByVal Name As String, ByVal objkey As String) Handles SoftPlugin.OnDoRemoveFromConfig
        MyConfig.RemoveConfigPart(Name, objkey)
    End Sub

    Private Sub SoftPlugin_OnDoLoadFromGlobalConfig(ByRef data() As Byte, ByVal Name As String, ByVal objkey As String) Handles SoftPlugin.OnDoLoadFromGlobalConfig
        data = GlobalConfig.GetConfigPart(Name, objkey)
    End Sub

    Private Sub SoftPlugin_OnDoSaveIntoGlobalConfig(ByVal Name As String, ByVal objkey As String, ByVal data() As Byte) Handles SoftPlugin.OnDoSaveIntoGlobalConfig
        GlobalConfig.AddConfigPart(Name, objkey, data)
    End Sub

    Private Sub SoftPlugin_OnDoRemoveFromGlobalConfig(ByVal Name As String, ByVal objkey As String) Handles SoftPlugin.OnDoRemoveFromGlobalConfig
        GlobalConfig.RemoveConfigPart(Name, objkey)
    End Sub

    Private Sub SoftPlugin_OnDoGetApplicationPath(ByRef Path As String) Handles SoftPlugin.OnDoGetApplicationPath
        Path = RootDirectory
    End Sub

    ''' <summary>
    ''' Auf dem Schülercomputer gibt es keinen Anmeldedialog für den Administrator: die Prüfung
    ''' gelingt nur, solange kein Administrator- Passwort gesetzt ist (wie in CheckAdminPasswort).
    ''' </summary>
    Private Sub SoftPlugin_OnCheckAdminPassword(ByRef Success As Boolean) Handles SoftPlugin.OnCheckAdminPassword
        Dim RegEntries As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\SolbeLio\CommTeaching\2.0\Security\MainUser")
        Success = RegEntries.GetValue("UserName", Nothing) Is Nothing OrElse RegEntries.GetValue("UserPassword", Nothing) Is Nothing
        RegEntries.Close()
    End Sub

#End Region

End Class
