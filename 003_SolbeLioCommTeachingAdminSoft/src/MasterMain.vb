' Runs the program's main window for one logged-on user. StartSoftware loads the per-user and
' global configuration, registers the built-in plugins and then either a default plugin set or the
' saved plugin list, applies the saved docking layout and shows the window. While it runs, the
' form answers SoftPlugin events: it places plugin forms, menus and option pages, reads and writes
' both configurations, and sets title and status text. Saving always refreshes the docking and
' plugin parts through PrepareUserSaving before writing files. Exit, logoff, lock and window
' closing all end in ExitMnu_Click or LogoffMenu_Click, which hand shutdown to MasterLauncher.
Imports System.Runtime.InteropServices
Imports System.Text
Imports Microsoft.Win32
Imports System.Reflection
Imports SolbeLio.CommTeaching.Extensions.Dialog
Imports SolbeLio.CommTeaching.GUIExtensions.Browser
Imports SolbeLio.CommTeaching.PluginIFace
Imports SolbeLio.CommTeaching.Extensions.Misc
Imports SolbeLio.CommTeaching.Data
Imports SolbeLio.CommTeaching.Docking
Imports SolbeLio.CommTeaching.Plugins.BaseExtensions.CreativePainting
Imports SolbeLio.CommTeaching.Plugins
Imports SolbeLio.CommTeaching.Plugins.CommBase
Imports SolbeLio.CommTeaching.Extensions
Imports SolbeLio.CommTeaching.GUIExtensions
Imports SolbeLio.CommTeaching.Plugins.SoftWare
Imports System.ComponentModel
Imports SolbeLio.CommTeaching.Plugins.Roomview
Imports SolbeLio.CommTeaching.Plugins.CommandList
Imports SolbeLio.CommTeaching.Plugins.Logging
''' <summary>
''' Das Hauptfenster des SoftWare.
''' </summary>
Partial Friend NotInheritable Class MasterMain
    Inherits IconForm
#Region " Ben. Konstruktor "
    ''' <summary>
    ''' Konstruktor, der auch die Komponenten initialisiert.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' The window's first Show would scale everything the plugins and the saved layout have
        ' placed by then to the font, so the layout would grow at every logon.
        AutoScale = False
        ' RootDirectory is the folder of the running assembly, which is where CommPlugins.dll is
        ' looked for.
        RootDirectory = (New IO.FileInfo(Me.GetType.Assembly.Location)).DirectoryName

        ' The trailing backslash lets later code append file names directly, as in RootDirectory &
        ' "CommPlugins.dll".
        If Not RootDirectory.EndsWith("\") Then RootDirectory &= "\"

        ' StartSoftware replaces both instances, so these only keep the fields non-null before the
        ' first start.
        MyConfig = New Config.Config
        GlobalConfig = New Config.Config
    End Sub
#End Region

#Region " Variablen "
    ''' <summary>
    ''' The Handles clauses below are bound only while this field holds an instance, so setting it
    ''' to Nothing in ShutDownSoftware detaches them.
    ''' </summary>
    Friend WithEvents SoftPlugin As SoftPlugin
#End Region

#Region " Interne HTML Browser funktionen"
    ''' <summary>
    ''' Created on first use in SoftPlugin_OnDoShowBrowser and then reused by later calls.
    ''' </summary>
    Private WithEvents Browser As HelpTopic

#End Region

#Region " Benutzerdefinierte Eigenschaften "
    Friend PluginInterFace As PluginInterface
    Friend BasePlugin As BasePlugin
    Friend Roomview As RoomviewPlugin
    Friend CommandList As CommandListPlugin
    Friend Logging As LoggingPlugin
    ''' <summary>
    ''' Created in StartSoftware after CreateControl and cleared in ShutDownSoftware.
    ''' </summary>
    Dim MyDocking As DockingEngine
    ''' <summary>
    ''' MyConfig is read from and written to _ConfigPath, and GlobalConfig to _GlobalConfigPath;
    ''' plugins reach both through the SoftPlugin config events below.
    ''' </summary>
    Friend MyConfig As Config.Config
    Private GlobalConfig As Config.Config
    ''' <summary>
    ''' Holds the DockChild pages that plugins registered as options content, without duplicates,
    ''' and is handed to frmOptions.
    ''' </summary>
    Public OptionContents As New ArrayList
    ''' <summary>
    ''' HardLinked lists the five plugins created in code rather than loaded from an assembly.
    ''' </summary>
    Friend HardLinked As New ArrayList
    Friend RootDirectory As String
    Private _GlobalConfigPath As String
    Private _ConfigPath As String
#End Region

#Region " Startsoftware "
    ''' <summary>
    ''' The order of steps matters: plugins are registered only after both configurations are
    ''' loaded, and the saved docking layout is applied only after plugins have been told the
    ''' software is loaded. The UserName parameter only feeds the window title.
    ''' </summary>
    Public Function StartSoftware(ByVal ConfigPath As String, ByVal GlobalConfigPath As String, ByVal UserName As String) As Boolean

        ' These paths are kept for SaveUserToDisk.
        _GlobalConfigPath = GlobalConfigPath
        _ConfigPath = ConfigPath

        ' Fresh instances mean a second logon does not carry over parts left from the previous
        ' user's configuration.
        MyConfig = New Config.Config
        GlobalConfig = New Config.Config

        PluginInterFace = New PluginInterface
        SoftPlugin = New SoftPlugin(True, False)
        SoftPlugin.CurrentUser = Environment.UserName
        BasePlugin = New BasePlugin
        Roomview = New RoomviewPlugin
        CommandList = New CommandListPlugin
        Logging = New LoggingPlugin

        ' Forces the window and its child controls to be created while the form is still hidden,
        ' so the docking engine can attach to DockingContainer.
        CreateControl()
        MyDocking = New DockingEngine(Me.DockingContainer, SystemColors.Control, _
                                      ControlPaint.Light(SystemColors.Control))

        ' The global file is optional, while the per-user file is loaded without an existence
        ' check.
        If IO.File.Exists(_GlobalConfigPath) Then GlobalConfig.LoadFromFile(_GlobalConfigPath, True)

        MyConfig.LoadFromFile(_ConfigPath, True)

        ' The built-in plugins are registered before any plugin loaded from an assembly.
        PluginInterFace.AddPluginByReference(SoftPlugin)
        PluginInterFace.AddPluginByReference(BasePlugin)
        PluginInterFace.AddPluginByReference(Logging)
        PluginInterFace.AddPluginByReference(Roomview)
        PluginInterFace.AddPluginByReference(CommandList)


        HardLinked.Add(SoftPlugin)
        HardLinked.Add(BasePlugin)
        HardLinked.Add(Roomview)
        HardLinked.Add(CommandList)
        HardLinked.Add(Logging)

        'Add Plugins
        Dim SoftData() As Byte = MyConfig.GetConfigPart(SoftPlugin.DefaultName, "Plugins")
        ' SoftText is only used to test whether a plugin list was stored; the restore itself works
        ' on the raw bytes.
        Dim SoftText As String
        If SoftData IsNot Nothing Then SoftText = Encoding.Unicode.GetString(SoftData)
        ' With no stored plugin list, the default set is loaded from CommPlugins.dll if it is
        ' there (without it only the hard-linked plugins run); otherwise the list written by
        ' PrepareUserSaving is restored.
        If SoftText Is Nothing AndAlso IO.File.Exists(Me.RootDirectory & "CommPlugins.dll") Then
            Dim InitialAssembly As Assembly
            Dim iAssemblyName As New AssemblyName()
            ' Öffentlicher Schlüssel von CommPlugins.dll (Platzhalter)
            iAssemblyName.SetPublicKey(New Byte(159) {})
            iAssemblyName.CodeBase = Me.RootDirectory & "CommPlugins.dll"
            ' The assembly is loaded through its code base in the program folder.
            InitialAssembly = Assembly.Load(iAssemblyName)

            ' Each call names a plugin type by its fully qualified name inside the loaded
            ' assembly.
            PluginInterFace.AddPlugin(InitialAssembly, "SolbeLio.CommTeaching.Plugins.CommGroup.CommGroupPlugin")
            PluginInterFace.AddPlugin(InitialAssembly, "SolbeLio.CommTeaching.Plugins.Help.HelpPlugin")
            PluginInterFace.AddPlugin(InitialAssembly, "SolbeLio.CommTeaching.Plugins.Updater.UpdatePlugin")
            PluginInterFace.AddPlugin(InitialAssembly, "SolbeLio.CommTeaching.Plugins.RemoteControl.RemoteControlPlugin")
            PluginInterFace.AddPlugin(InitialAssembly, "SolbeLio.CommTeaching.Plugins.PermissionManagement.PermissionManagementPlugin")
            ' The CommLearning plugin is only part of the default set when
            ' Localization.IsCommTeaching is set.
            If Localization.IsCommTeaching Then
                PluginInterFace.AddPlugin(InitialAssembly, "SolbeLio.CommTeaching.Plugins.CommLearning.CommLearningPlugin")
            End If

            PluginInterFace.AddPlugin(InitialAssembly, "SolbeLio.CommTeaching.Plugins.StandardCommands.StandardCommands")
            PluginInterFace.AddPlugin(InitialAssembly, "SolbeLio.CommTeaching.Plugins.Chat2.Chat2Plugin")

            PluginInterFace.AddPlugin(InitialAssembly, "SolbeLio.CommTeaching.Plugins.CommDiag.CommDiagPlugin")

        ElseIf SoftText IsNot Nothing Then
            PluginInterFace.LoadPluginsFromRestoreData(SoftData)
        End If

        ' Trial builds record a first-use time and, on later starts, show at most one prompt based
        ' on how many days have passed since then.
        If Localization.IsTrial Then
            SoftData = MyConfig.GetConfigPart(SoftPlugin.DefaultName, "UsedForFree")
            If SoftData Is Nothing Then
                ' On the first start, the current UTC time is stored as an 8-byte file time.
                MyConfig.AddConfigPart(SoftPlugin.Name, "UsedForFree", BitConverter.GetBytes(Now.ToUniversalTime.ToFileTime))
            Else

                ' Any failure while reading the stored time, such as an array shorter than 8
                ' bytes, is swallowed, so startup continues without a prompt.
                Try
                    Dim iNow As Date = Date.FromFileTime(BitConverter.ToInt64(SoftData, 0))
                    Dim iVerEnd As Date = iNow.ToUniversalTime

                    ' Example: a stored time 6 days back gives the purchase prompt, 3 days gives
                    ' the feedback prompt, and 1 day gives neither.
                    If (Now - iVerEnd).TotalDays > 5 Then
                        If MsgBox("Sie benutzen die Trial Edition von " & Localization.CurrentSoftwareName & _
                                  " nun seit mehr als 5 Tagen. Diese Software ist nur für Testzwecke und den " & _
                                  "nicht-kommerziellen Einsatz lizenziert." & vbCrLf & vbCrLf & _
                                  "Unter http://www.vendor.example können Sie eine gewerblich nutzbare, unlimitierte Vollversion " & _
                                  "erwerben. Möchten Sie sich nun auf der SolbeLio- Homepage nach Kaufmöglichkeiten umsehen?", _
                                  MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Trial Edition") = MsgBoxResult.Yes Then

                            ProgramLauncher.ShowURL("http://www.vendor.example/content/shop.htm")
                        End If
                    ElseIf (Now - iVerEnd).TotalDays > 2 Then
                        If MsgBox("Sie benutzen die Trial Edition seit mehr als 2 Tagen. " & _
                                  "Wir möchten Sie darum bitten, uns zur Verbesserung unserer Produkte " & _
                                  "Feedback zu geben. Sie können dies jederzeit unter http://feedback.vendor.example tun." & vbCrLf & vbCrLf & _
                                  "Möchten Sie nun Feedback abgeben?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Feedback") = MsgBoxResult.Yes Then

                            ProgramLauncher.ShowURL("http://feedback.vendor.example/")
                        End If
                    End If

                Catch
                End Try
            End If
        End If


        ' Menu commands that plugins added before this point come before these two in the main
        ' menu.
        MainMenu.MenuCommands.Add(ExtrasMnu)
        MainMenu.MenuCommands.Add(QMenu)

        ' This title includes the logged-on user; SoftPlugin_OnDoResetAppTitle later sets it
        ' without the user part.
        Me.Text = "SolbeLio " & Localization.CurrentSoftwareName & " " & Localization.CurrentEditionName & _
                  " - [Angemeldet als: " & UserName & "]"

        'Create Docking
        SoftData = MyConfig.GetConfigPart(SoftPlugin.DefaultName, "Docking")
        ' OnSoftwareLoaded runs before the saved layout is applied, so content that plugins add in
        ' response is already known to the docking engine when LoadFromArray arranges it.
        SoftPlugin.OnSoftwareLoaded()
        If SoftData IsNot Nothing Then
            MyDocking.LoadFromArray(SoftData)
        End If

        ' The window is shown only at the end, and the function returns True whenever it gets this
        ' far.
        Me.Show()
        Return True
    End Function

    ''' <summary>
    ''' The browser is removed while SoftPlugin still exists, because the removal travels through
    ''' its OnDoRemoveContent event to MyDocking. Only then are the plugins destroyed and the
    ''' references dropped. The Browser field is kept.
    ''' </summary>
    Public Sub ShutDownSoftware()
        SoftPlugin.RemoveContent(SoftWare.SoftPlugin.ContentTypeEnum.MDIForm, Browser)
        PluginInterFace.Destroy()
        Me.Hide()

        HardLinked.Clear()
        ' The list is emptied and replaced, so a new start begins with an empty list.
        HardLinked = New ArrayList

        MyDocking = Nothing

        Logging = Nothing
        Roomview = Nothing
        CommandList = Nothing
        BasePlugin = Nothing
        SoftPlugin = Nothing

        PluginInterFace = Nothing
    End Sub
#End Region

#Region " Konfiguration Speichern"
    ''' <summary>
    ''' Runs the same steps as the Save menu and the plugins' save request: refresh the parts, then
    ''' write only if either configuration reports a change.
    ''' </summary>
    Private Sub CompleteSave()
        PrepareUserSaving()
        If MyConfig.HasChanged OrElse GlobalConfig.HasChanged Then SaveUserToDisk()
    End Sub

    ''' <summary>
    ''' Stores the current docking layout and the plugin restore list in MyConfig; StartSoftware
    ''' reads exactly these two parts on the next start. OnBeforeConfigSave then lets plugins store
    ''' their own parts through the save events before any file is written.
    ''' </summary>
    Private Sub PrepareUserSaving()

        MyConfig.AddConfigPart(SoftPlugin.DefaultName, "Docking", _
                               MyDocking.SaveToArray)

        MyConfig.AddConfigPart(SoftPlugin.DefaultName, "Plugins", _
                               PluginInterFace.GetPluginRestoreData)

        SoftPlugin.OnBeforeConfigSave()

    End Sub

    ''' <summary>
    ''' Both files are written before the results are combined, so a failed per-user save does not
    ''' skip the global one; the result is True only when both succeed.
    ''' </summary>
    Public Function SaveUserToDisk() As Boolean
        Dim iSuccess1 As Boolean = MyConfig.SaveToFile(_ConfigPath, True)
        Dim iSuccess2 As Boolean = GlobalConfig.SaveToFile(_GlobalConfigPath, True)
        Return iSuccess1 And iSuccess2
    End Function
#End Region

#Region " SoftPlugin Events "

    ''' <summary>
    ''' Plugins ask for content through SoftPlugin, and the content type picks where it goes: the
    ''' docking engine, the main menu, or the options pages.
    ''' </summary>
    Private Sub SoftPlugin_OnDoAddContent(ByVal ContentType As SoftWare.SoftPlugin.ContentTypeEnum, _
              ByVal Content As Object) Handles SoftPlugin.OnDoAddContent
        Select Case ContentType
            Case Software.SoftPlugin.ContentTypeEnum.Form
                MyDocking.AddForm(Content)
            Case Software.SoftPlugin.ContentTypeEnum.MDIForm
                MyDocking.AddMDIForm(Content)
            Case SoftWare.SoftPlugin.ContentTypeEnum.MenuItem
                ' The cast throws if a plugin sends a non-menu object as MenuItem content.
                Dim iMnu As Crownwood.Magic.Menus.MenuCommand = CType(Content, Crownwood.Magic.Menus.MenuCommand)
                MainMenu.MenuCommands.Add(iMnu)
            Case Software.SoftPlugin.ContentTypeEnum.OptionsContent
                Dim iDoc As Docking.DockChild = CType(Content, Docking.DockChild)
                ' A page that is already registered is ignored.
                If Not OptionContents.Contains(iDoc) Then OptionContents.Add(iDoc)
                ' OptionForm is non-null only while the options dialog is open, so an open dialog
                ' picks up the new page at once.
                If OptionForm IsNot Nothing Then OptionForm.RefreshTabs()
        End Select
    End Sub

    ''' <summary>
    ''' Resets the title to software and edition names only, without the user part set in
    ''' StartSoftware.
    ''' </summary>
    Private Sub SoftPlugin_OnDoResetAppTitle() Handles SoftPlugin.OnDoResetAppTitle
        Me.Text = "SolbeLio " & Localization.CurrentSoftwareName & _
                  " " & Localization.CurrentEditionName
    End Sub

    ''' <summary>
    ''' Mirrors SoftPlugin_OnDoAddContent; removing an options page that was never added changes
    ''' nothing.
    ''' </summary>
    Private Sub SoftPlugin_OnDoRemoveContent(ByVal ContentType As SoftPlugin.ContentTypeEnum, ByVal Content As Object) Handles SoftPlugin.OnDoRemoveContent
        Select Case ContentType
            Case SoftWare.SoftPlugin.ContentTypeEnum.Form
                MyDocking.RemoveForm(Content)
            Case SoftWare.SoftPlugin.ContentTypeEnum.MDIForm
                MyDocking.RemoveMDIForm(Content)
            Case SoftWare.SoftPlugin.ContentTypeEnum.MenuItem
                Dim iMnu As Crownwood.Magic.Menus.MenuCommand = CType(Content, Crownwood.Magic.Menus.MenuCommand)
                MainMenu.MenuCommands.Remove(iMnu)
            Case SoftWare.SoftPlugin.ContentTypeEnum.OptionsContent
                Dim iDoc As Docking.DockChild = CType(Content, Docking.DockChild)
                If OptionContents.Contains(iDoc) Then OptionContents.Remove(iDoc)
                If OptionForm IsNot Nothing Then OptionForm.RefreshTabs()
        End Select
    End Sub

    Private Sub SoftPlugin_OnDoResetStatusText() Handles SoftPlugin.OnDoResetStatusText
        Me.MasterStatus.Text = "Bereit"
    End Sub

    Private Sub SoftPlugin_OnDoSetAppTitle(ByVal NewTitle As String) Handles SoftPlugin.OnDoSetAppTitle
        Me.Text = NewTitle
    End Sub

    Private Sub SoftPlugin_OnDoSetStatusText(ByVal NewText As String) Handles SoftPlugin.OnDoSetStatusText
        ' Long text is cut to fit the status bar: a 300-character text becomes its first 252
        ' characters plus "...", 255 in all.
        If NewText.Length > 252 Then
            Me.MasterStatus.Text = NewText.Substring(0, 252) & "..."
        Else
            Me.MasterStatus.Text = NewText
        End If
    End Sub


#End Region

#Region " Menü Events "
    ''' <summary>
    ''' Also reached with a Nothing sender from MasterMain_Closing and WndProc. Cancel keeps the
    ''' program running, Yes saves first, and No exits without saving.
    ''' </summary>
    Private Sub ExitMnu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExitMnu.Click
        PrepareUserSaving()

        If MyConfig.HasChanged OrElse GlobalConfig.HasChanged Then
            Select Case MsgBox("Wollen Sie die Konfiguration vor dem Beenden " _
                               & "sichern?", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, _
                               "Sichern vor dem Beenden?")
                Case MsgBoxResult.Cancel
                    Exit Sub
                Case MsgBoxResult.Yes
                    SaveUserToDisk()
            End Select
        End If
        ' After the launcher stops the software, ExitThread ends the message loop on this thread.
        MasterLauncher.StopSoft(False)
        Application.ExitThread()
    End Sub

    Private Sub SaveMnu_Clicked(ByVal sender As Object, ByVal e As EventArgs) Handles SaveMnu.Click
        CompleteSave()
    End Sub


    ''' <summary>
    ''' A Nothing sender skips the question and saves straight away; LockSftMnu_Click relies on this
    ''' when the administrator unlocks.
    ''' </summary>
    Private Sub LogoffMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LogoffMenu.Click

        PrepareUserSaving()

        If MyConfig.HasChanged OrElse GlobalConfig.HasChanged Then
            Dim iResult As MsgBoxResult
            If sender IsNot Nothing Then
                iResult = MsgBox("Wollen Sie die Konfiguration vor dem Abmelden " & _
                                  "sichern?", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, "Sichern?")
            Else
                iResult = MsgBoxResult.Yes
            End If
            Select Case iResult
                Case MsgBoxResult.Cancel
                    Exit Sub
                Case MsgBoxResult.Yes
                    SaveUserToDisk()
            End Select
        End If

        ' Unlike exit, the launcher stops the software and then shows the logon screen again, so
        ' the process keeps running.
        MasterLauncher.StopSoft(True)
        MasterLauncher.ShowLogonScreen()

    End Sub

    ''' <summary>
    ''' A new About dialog is created on every click; K keeps the last one.
    ''' </summary>
    Dim K As frmAbout
    Private Sub InfoMnu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles InfoMnu.Click
        K = Nothing
        K = New frmAbout()
        K.ShowDialog(Me)

    End Sub
    ''' <summary>
    ''' Set only for the time the options dialog is open, which SoftPlugin_OnDoAddContent and
    ''' SoftPlugin_OnDoRemoveContent check.
    ''' </summary>
    Dim OptionForm As frmOptions
    Private Sub OptionsMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptionsMenu.Click
        ' OK opens the options, Retry means the credentials were wrong, and any other result, such
        ' as a cancel, does nothing.
        Dim iResult As DialogResult = MasterLauncher.CheckAdminPasswort("Um die Optionen zu verändern, müssen Sie Administrator sein. " & _
                                                                        "Vervollständigen deswegen Sie bitte das Formular mit den Daten des Administratorbenutzers. (Standard: ""admin"" und ""admin"")")
        If iResult = DialogResult.OK Then
            OptionForm = New frmOptions(RootDirectory, PluginInterFace, Me)
            OptionForm.ShowOptions(PluginInterFace, OptionContents)
            ' Clearing the pages detaches them from the TabControl before Dispose, so disposing
            ' the dialog does not dispose those pages with it.
            OptionForm.TabControl1.TabPages.Clear()
            OptionForm.Dispose()
            OptionForm = Nothing
        ElseIf iResult = DialogResult.Retry Then
            MsgBox("Das angegebene Passwort oder der Benutzername waren falsch.", MsgBoxStyle.Exclamation, "Falscher Benutzername oder falsches Passwort")
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Message &amp;H11 is answered by running the exit path and returning 1, without passing it on
    ''' to the base class; every other message is handled normally.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If m.Msg = &H11 Then
            Me.ExitMnu_Click(Nothing, Nothing)
            m.Result = New IntPtr(1)
        Else
            MyBase.WndProc(m)
        End If

    End Sub

    ''' <summary>
    ''' Closing is always cancelled, and ExitMnu_Click decides what happens next; it ends the
    ''' program through ExitThread, not through the close.
    ''' </summary>
    Private Sub MasterMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        e.Cancel = True
        ExitMnu_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Hides the window and loops until either the logged-on user's credentials are entered or the
    ''' administrator confirms a logoff.
    ''' </summary>
    Private Sub LockSftMnu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LockSftMnu.Click
        Me.Hide()
        Dim iRes As DialogResult
        Dim iUserName, iPassword As String
Retry:
        Dim iUinfo As New UserInfo
        ' With cancel disabled, and with every non-OK result going back to Retry, the dialog
        ' cannot be dismissed; each pass creates a new UserInfo.
        iUinfo.DialogControl1.CancelEnabled = False
        iRes = iUinfo.ShowInfo(iUserName, iPassword, "Software ist gesperrt", _
                               Localization.CurrentSoftwareName & " wurde gesperrt. " _
                               & "Geben Sie zur Freigabe das Passwort und den Namen " _
                               & "des angemeldeten Benutzers oder des Administrators an.", _
                               "Name:", "Passwort:")
        If iRes <> DialogResult.OK Then GoTo Retry
        ' A match with the name and password in MyConfig falls through to Me.Show and unlocks the
        ' window.
        If iPassword <> MyConfig.UserPassword OrElse iUserName <> MyConfig.UserName Then
            Dim iMainKey As RegistryKey
            Dim iUser, iPass As String
            ' CreateSubKey opens the key or creates it, so on a machine with no stored
            ' administrator the values read as Nothing instead of failing.
            iMainKey = Registry.CurrentUser.CreateSubKey("Software\SolbeLio\CommTeaching\2.0\Security\MainUser")
            Dim iName() As Byte = CType(iMainKey.GetValue("UserName", Nothing), Byte())
            Dim iPW() As Byte = CType(iMainKey.GetValue("UserPassword", Nothing), Byte())
            iMainKey.Close()
            ' If either stored value is missing, the fallback pair written here is compared
            ' instead.
            If iName Is Nothing OrElse iPW Is Nothing Then
                iUser = "admin"
                iPass = "admin"
            Else
                iUser = Encryption.DecypherBytesToString(iName)
                iPass = Encryption.DecypherBytesToString(iPW)
            End If

            ' An administrator match followed by Yes logs off and saves without asking, and the
            ' window is not shown again. Any other outcome asks again.
            If iPassword = iPass AndAlso iUserName = iUser Then
                If MsgBox("Wenn Sie " & Localization.CurrentSoftwareName & " mit dem Administratorbenutzer freischalten, wird der angemeldete Benutzer aufgrund des Datenschutzes abgemeldet. Wollen Sie fortfahren?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Fortfahren?") = MsgBoxResult.Yes Then
                    LogoffMenu_Click(Nothing, Nothing)
                    Exit Sub
                End If
            End If
            GoTo Retry
        End If

        Me.Show()
    End Sub

    ''' <summary>
    ''' Lets a plugin hide or show the whole main window.
    ''' </summary>
    Private Sub SoftPlugin_DoShowSoftware(ByVal Show As Boolean) Handles SoftPlugin.OnDoShowSoftware
        If Show Then
            Me.Show()
        Else
            Me.Hide()
        End If
    End Sub


    Private Sub SoftPlugin_OnDoShowBrowser(ByVal Url As String) Handles SoftPlugin.OnDoShowBrowser
        Try

            ' Reusing one HelpTopic keeps a single browser window however often plugins ask for
            ' one.
            If Browser Is Nothing Then Browser = New HelpTopic
            ' Adding goes through SoftPlugin_OnDoAddContent, which places the browser in the
            ' docking engine as MDI content.
            SoftPlugin.AddContent(SoftPlugin.ContentTypeEnum.MDIForm, Browser)
            ' Navigation happens only when the URL differs, so asking again for the page already
            ' shown does not reload it.
            If Browser.HTMLPage.URL <> Url Then Browser.HTMLPage.Navigate(Url)
        Catch ex As Exception
            ' Any failure while creating, adding or navigating is shown as a message, not passed
            ' on to the plugin.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Browser")
        End Try
    End Sub

    Private Delegate Sub Browser_BeforeNavigate_Del(ByVal DestURL As String, ByRef Cancel As Boolean)
    ''' <summary>
    ''' Cancel is passed by reference to SoftPlugin, so a plugin handling the event can stop the
    ''' navigation.
    ''' </summary>
    Private Sub Browser_BeforeNavigate(ByVal DestURL As String, ByRef Cancel As Boolean) Handles Browser.BeforeNavigate
        SoftPlugin.FireBeforeBrowserNavigate(DestURL, Cancel)
    End Sub

    ''' <summary>
    ''' If no browser was ever created, there is nothing to remove.
    ''' </summary>
    Private Sub SoftPlugin_OnDoHideMDIBrowser() Handles SoftPlugin.OnDoHideMDIBrowser
        If Browser Is Nothing Then Exit Sub
        SoftPlugin.RemoveContent(SoftWare.SoftPlugin.ContentTypeEnum.MDIForm, Browser)
    End Sub

    ''' <summary>
    ''' Plugins read, write and remove their own parts of the per-user configuration by name and key
    ''' through these three handlers; the ByRef parameter carries the read data back to the plugin
    ''' that raised the event.
    ''' </summary>
    Private Sub SoftPlugin_OnDoLoadFromConfig(ByRef data() As Byte, ByVal Name As String, ByVal objkey As String) Handles SoftPlugin.OnDoLoadFromConfig
        data = MyConfig.GetConfigPart(Name, objkey)
    End Sub

    Private Sub SoftPlugin_OnDoSaveIntoConfig(ByVal Name As String, ByVal objkey As String, ByVal data() As Byte) Handles SoftPlugin.OnDoSaveIntoConfig
        MyConfig.AddConfigPart(Name, objkey, data)
    End Sub

    Private Sub SoftPlugin_OnDoRemoveFromConfig(ByVal Name As String, ByVal objkey As String) Handles SoftPlugin.OnDoRemoveFromConfig
        MyConfig.RemoveConfigPart(Name, objkey)
    End Sub

    ''' <summary>
    ''' Same bridge for the global configuration, which SaveUserToDisk writes to _GlobalConfigPath.
    ''' </summary>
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
        ' The path handed out ends with a backslash, as set in the constructor.
        Path = RootDirectory
    End Sub

    Private Sub SoftPlugin_OnSaveUser() Handles SoftPlugin.OnSaveUser
        ' A save requested by a plugin runs the same steps as the Save menu.
        CompleteSave()
    End Sub

    Private Sub SoftPlugin_OnGetAdminForm(ByRef t As System.Windows.Forms.Form) Handles SoftPlugin.OnGetAdminForm
        ' Gives plugins this window, for example as the owner for their dialogs.
        t = Me
    End Sub

    Private Sub SoftPlugin_OnCheckAdminPassword(ByRef Success As Boolean) Handles SoftPlugin.OnCheckAdminPassword
        ' Only an OK result from the launcher's check counts as success.
        Success = (MasterLauncher.CheckAdminPasswort("Bitte vervollständigen Sie die Angaben des Administrator- Benutzers.") = DialogResult.OK)
    End Sub


    ''' <summary>
    ''' First checks the current name and password against MyConfig, then asks for the new password.
    ''' </summary>
    Private Sub ChangePassMnu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangePassMnu.Click
        Dim iUInfo As New UserInfo
        Dim iResult As DialogResult
        Dim un As String
        Dim pw As String
        iResult = iUInfo.ShowInfo(un, pw, "Passwort eingeben", _
                                  "Bitte geben Sie Ihren momentanen " _
                                  & "Benutzernamen und das dazugehörige " _
                                  & "Passwort an.", "Name:", "Passwort:")
        ' Cancelling the first dialog leaves everything unchanged.
        If iResult <> DialogResult.OK Then Exit Sub
        If pw <> MyConfig.UserPassword OrElse un <> MyConfig.UserName Then
            MsgBox("Ihre Angaben waren fehlerhaft. Das Passwort wird nicht " _
                   & "geändert.", MsgBoxStyle.Exclamation, "Fehlerhafte " _
                   & "Angaben")
        Else
            ' The second prompt reuses the dialog with the name field disabled and both fields
            ' cleared, since only the password is taken from it.
            iUInfo.txtUserName.Enabled = False
            iUInfo.txtUserName.Text = ""
            iUInfo.txtPassword.Text = ""
            iResult = iUInfo.ShowInfo(un, pw, "Neues Passwort eingeben.", _
                                      "Ihre Angaben waren richtig. " _
                                      & "Geben Sie hier Ihr neues " _
                                      & "Passwort an.")
            If iResult = DialogResult.OK Then
                ' The new password is only changed in memory; it lasts only if the configuration
                ' is saved afterwards.
                MyConfig.UserPassword = pw
                MsgBox("Das neue Passwort wird übernommen, nachdem Sie die " _
                       & "Konfiguration abgespeichert haben. Klicken Sie " _
                       & "dazu im Menü 'Datei' auf 'Speichern'.", MsgBoxStyle.Exclamation, _
                       "Speichern erforderlich")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Paints the status bar text itself: the background is cleared and the text is drawn with a
    ''' 2-pixel inset.
    ''' </summary>
    Private Sub MasterStatus_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MasterStatus.Paint
        e.Graphics.Clear(MasterStatus.BackColor)
        ' The text rectangle is Width - 2 by Height - 2, so this guard keeps its size positive; a
        ' 100 by 20 bar draws into 98 by 18 pixels starting at (2, 2).
        If MasterStatus.Width > 2 AndAlso MasterStatus.Height > 2 Then
            Using iBrush As New SolidBrush(MasterStatus.ForeColor)
                e.Graphics.DrawString(MasterStatus.Text, MasterStatus.Font, _
                                      iBrush, _
                                      New RectangleF(2, 2, MasterStatus.Width - 2, MasterStatus.Height - 2), _
                                      StringFormat.GenericTypographic)
            End Using
        End If
    End Sub
End Class
