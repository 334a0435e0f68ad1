' Shows a modal options dialog with three fixed tab pages plus one tab per option panel, and
' handles main-user credentials, plugin add and remove, user accounts and pushing the local plugin
' set to connected clients. ShowOptions is the entry point: it stores the option panels, fills the
' plugin and user lists, syncs the tabs, and applies and saves the options only when the dialog
' returns OK. Plugin synchronisation is asynchronous. Button4 snapshots the connected sockets, the
' InstallSuccess handler removes each socket that reports back, and a one-shot timer reports
' whichever sockets are still left. FreeForm resets the UI after success, timeout or close.
Imports Microsoft.Win32
Imports System.IO
Imports SolbeLio.CommTeaching.GUIExtensions
Imports SolbeLio.CommTeaching.PluginIFace
Imports SolbeLio.CommTeaching.Plugins
Imports SolbeLio.CommTeaching.GUIExtensions.MainCommGUI
Imports SolbeLio.CommTeaching.Plugins.CommBase
Imports SolbeLio.CommTeaching.Data.Encryption
Imports SolbeLio.CommTeaching.Docking
Imports SolbeLio.CommTeaching.Engine.Networking
Imports SolbeLio.CommTeaching.Extensions

Partial Friend NotInheritable Class frmOptions
    Inherits IconForm

    ''' <summary>
    ''' Connections is kept as the default plugin interface, but ShowOptions replaces it with the
    ''' interface it is given.
    ''' </summary>
    Public Sub New(ByVal Rootdirectory As String, ByVal Connections As PluginInterface, ByVal MyMaster2 As MasterMain)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Connection = Connections

        MyMaster = MyMaster2
        ' Assigning the WithEvents field connects InstallSuccess to this form, so sync results
        ' arrive here.
        TheSoftPlug = MyMaster.SoftPlugin

        TabControl1.SelectedIndex = 0
        TabControl1.ShowClose = False

        RootDir = Rootdirectory
    End Sub

    ''' <summary>
    ''' Its InstallSuccess event drives the progress of a running synchronisation, and it saves the
    ''' configuration after OK.
    ''' </summary>
    Private WithEvents TheSoftPlug As SolbeLio.CommTeaching.Plugins.SoftWare.SoftPlugin

    Dim RootDir As String
    Dim Connection As PluginInterface

    Dim MyMaster As MasterMain
    ''' <summary>
    ''' DockChild entries, each supplying a MainForm shown as its own tab and a SetupOptions call
    ''' applied on OK.
    ''' </summary>
    Dim OptionFields As ArrayList

    ''' <summary>
    ''' Each call adds TabPage1 to TabPage3 again before the lists and extra tabs are rebuilt.
    ''' </summary>
    Public Sub ShowOptions(ByVal PluginIface As PluginInterface, ByVal Contents As ArrayList)
        Connection = PluginIface
        OptionFields = Contents

        TabControl1.TabPages.Add(TabPage1)
        TabControl1.TabPages.Add(TabPage2)
        TabControl1.TabPages.Add(TabPage3)

        Dim DC As DockChild

        'Liste der Plugins generieren
        RefreshPlugList()
        RefreshUserList()

        RefreshTabs()

        ' SetupOptions and SaveCurrentConfig run only on OK, so Cancel discards all edits made in
        ' the option panels.
        If Me.ShowDialog() = DialogResult.OK Then
            For Each DC In OptionFields
                DC.SetupOptions()
            Next

            TheSoftPlug.SaveCurrentConfig()
        End If


    End Sub

    ''' <summary>
    ''' Makes the extra tabs match OptionFields in two passes: it drops pages whose control belongs
    ''' to no DockChild, then adds pages for DockChilds that have none. A DockChild is matched to a
    ''' page by reference to its MainForm, not by title.
    ''' </summary>
    Public Sub RefreshTabs()

        Dim FoundEntry As Boolean
        'first remove all tabs that are not valid anymore
        Dim ToDelItems As New ArrayList
        Dim MyPage As Crownwood.Magic.Controls.TabPage
        Dim MyDC As DockChild
        For Each MyPage In TabControl1.TabPages
            ' The three fixed pages are never checked or removed.
            If MyPage Is TabPage1 OrElse MyPage Is TabPage2 OrElse MyPage Is TabPage3 Then
                Continue For
            End If

            FoundEntry = False

            For Each MyDC In OptionFields
                If MyDC.MainForm Is MyPage.Control Then
                    FoundEntry = True
                    Exit For
                End If
            Next

            If FoundEntry = False Then
                ' Pages are only collected here and removed after the loop, because removing from
                ' TabPages while iterating it would break the enumeration.
                ToDelItems.Add(MyPage)
            End If
        Next

        Dim ToDel As Crownwood.Magic.Controls.TabPage
        For Each ToDel In ToDelItems
            TabControl1.TabPages.Remove(ToDel)
        Next

        ' The same list is reused, now to hold the DockChilds that still need a tab.
        ToDelItems.Clear()

        For Each MyDC In OptionFields
            FoundEntry = False
            For Each MyPage In TabControl1.TabPages
                If MyPage.Control Is MyDC.MainForm Then
                    FoundEntry = True
                End If
            Next

            If FoundEntry = False Then
                ToDelItems.Add(MyDC)
            End If
        Next

        Dim NewDC As DockChild
        For Each NewDC In ToDelItems
            ' Example: if OptionFields holds A and B and only A has a page, B gets a new page
            ' titled with its Text and hosting its MainForm.
            TabControl1.TabPages.Add(New Crownwood.Magic.Controls.TabPage(NewDC.Text, NewDC.MainForm))
        Next

        ToDelItems.Clear()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Both fields are required. With either one empty, nothing is written to the registry.
        If txtUserName.Text = "" OrElse txtUserPassword.Text = "" Then
            MsgBox("Sie haben nicht beide Felder ausgefüllt, das Passwort wird nicht gesetzt", MsgBoxStyle.Critical, "Ungültige Eingabe")
            Exit Sub
        End If

        Dim Key As RegistryKey

        'Hier mal nicht den Iface aufrufen :), sondern die Daten in die richtige Reihenfolge (Encrypt->Set) verbringen

        Dim UserName As Byte() = EncypherStringToBytes(txtUserName.Text)
        Dim UserPwd As Byte() = EncypherStringToBytes(txtUserPassword.Text)

        ' CreateSubKey opens the key, or creates it if it does not exist. Both values are stored
        ' as encrypted byte arrays in the current user's hive, and any existing values are
        ' overwritten.
        Key = Registry.CurrentUser.CreateSubKey("Software\SolbeLio\CommTeaching\2.0\Security\MainUser")
        Key.SetValue("UserName", UserName)
        Key.SetValue("UserPassword", UserPwd)
        Key.Close()

        MsgBox("Passwort wurde erfolgreich gesetzt.", MsgBoxStyle.Information, "Passwort erfolgreich gesetzt")
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        OpenFileDialog1.DefaultExt = "*.dll"
        OpenFileDialog1.CheckFileExists = True
        OpenFileDialog1.CheckPathExists = True

        ' Any exception from loading the assembly or from AddPlugin is reported as an invalid
        ' plugin. The list is refreshed even when the dialog was cancelled.
        If OpenFileDialog1.ShowDialog = DialogResult.OK Then
            Try
                Connection.AddPlugin(System.Reflection.Assembly.LoadFrom(OpenFileDialog1.FileName))
            Catch ex As Exception
                MsgBox("Das Plugin konnte nicht geladen werden.", MsgBoxStyle.Critical, "Plugin ungültig")
            End Try
        End If

        RefreshPlugList()

    End Sub

    'Hier eine Def. damits immer von unserem Code verwendet wird
    Sub RefreshPlugList()
        ListBox1.Items.Clear()

        ' Hard-linked plugins are left out, so the user can neither remove nor distribute them.
        ' Each entry has the form GUIName (Description) [Name], which Button3_Click relies on to
        ' find the name again.
        ListBox1.Sorted = True
        Dim Plug As Plugin
        For Each Plug In Connection.GetPlugins().Values
            If Not MyMaster.HardLinked.Contains(Plug) Then
                ListBox1.Items.Add(Plug.GUIName + " (" + Plug.Description + ") " + "[" + Plug.Name + "]")
            End If
        Next
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        If Not (ListBox1.SelectedItem Is Nothing) Then
            Dim Entry As String
            Entry = ListBox1.SelectedItem.ToString

            Dim Plug As Plugin
            Dim FoundSel As Boolean = False
            For Each Plug In Connection.Values
                ' Finds the plugin whose Name sits just before the closing bracket. For "Chat
                ' (Text) [ChatPlug]" (22 characters) and the name ChatPlug (8), Substring(13, 8)
                ' gives ChatPlug. The first match in enumeration order wins.
                If Entry.Length > Plug.Name.Length AndAlso Entry.Substring(Entry.Length - Plug.Name.Length - 1, Plug.Name.Length) = Plug.Name Then
                    Entry = Plug.Name
                    FoundSel = True
                    Exit For
                End If
            Next

            ' If no name matches, nothing is removed, but the list is still refreshed.
            If FoundSel = True Then Connection.RemovePlugin(Entry)
            RefreshPlugList()
        Else
            MsgBox("Sie müssen erst ein Plugin in der Liste auswählen, um ein Plugin zu entfernen.", MsgBoxStyle.Information, "Kein Plugin ausgewählt")
        End If

    End Sub

    ''' <summary>
    ''' A one-shot timeout for the synchronisation. Its Tick handler disables it immediately.
    ''' </summary>
    WithEvents TheTim As Timer
    ''' <summary>
    ''' A snapshot of the connected sockets. Entries are removed as clients confirm, so what remains
    ''' are the clients still pending.
    ''' </summary>
    Dim CurrentSocketList As CommSocketList
    Dim Progress As ProgressWindow
    ''' <summary>
    ''' The socket count when synchronisation started, kept to measure progress against.
    ''' </summary>
    Dim OrgCount As Integer
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        Dim PlugList As New PluginList

        'Die Liste kann sich jeder zeit ändern! Darum hier eine Momentliste erstellen
        CurrentSocketList = CType(Connection.GetPlugin(BasePlugin.DefaultName), BasePlugin).Connections.Clone

        If CurrentSocketList.Count = 0 Then
            MsgBox("Es befinden sich keine verbundenen Computer in der Raumansicht. Daher kann die Pluginliste nicht synchronisiert werden.", MsgBoxStyle.Exclamation, "Keine verbundenen Computer in der Raumansicht")
            Exit Sub
        Else
            MsgBox("Die Plugins werden jetzt auf allen verbundenen Client- Computern mit Ihren Plugins synchronisiert. Bitte haben Sie etwas Geduld. Sie erhalten eine Nachricht, wenn der Vorgang abgeschlossen wurde.", MsgBoxStyle.Information, "Synchronisation wird gestartet")
        End If

        Me.Cursor = Cursors.WaitCursor

        Dim Plug As Plugin
        For Each Plug In Connection.GetPlugins().Values
            If Not MyMaster.HardLinked.Contains(Plug) Then
                ' Only plugins that are not hard-linked are sent, the same set that
                ' RefreshPlugList shows.
                PlugList.Add(Plug.Name, Plug)
            End If
        Next

        ' The button stays disabled until FreeForm runs, which prevents a second sync from
        ' overwriting the snapshot and the timer.
        Button4.Enabled = False
        TheTim = New Timer()
        ' 20000 ms matches the 20 seconds named in the timeout message.
        TheTim.Interval = 20000
        TheTim.Start()

        Progress = New ProgressWindow
        Progress.SetStatusText("Die Pluginlisten werden gesendet.")
        Progress.SetProgress(1)
        OrgCount = CurrentSocketList.Count

        ' Only sends the list. Completion is reported later through InstallSuccess or the timer.
        MyMaster.SoftPlugin.DistributePlugins(PlugList)
        Progress.SetStatusText("Warte auf Antwort.")

    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Opens a support page whose address includes the current software name.
        ProgramLauncher.ShowURL("http://www.solbelio.example/" + CommBase.Localization.CurrentSoftwareName + "/support/3_updates.htm")
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        'Hier erstellen wir einen Benutzer!
        Dim UserName As String
        Dim UserPassword As String


        Dim Info As New UserInfo
        Dim MainTitle As String = "Neuen Benutzer erstellen"
        Dim SubTitle As String = "Bitte geben Sie hier den neuen Benutzernamen und ein dazugehöriges Passwort an."

        ' The name and password are passed to ShowInfo, and only the OK result is acted on.
        Select Case Info.ShowInfo(UserName, UserPassword, MainTitle, SubTitle)
            Case DialogResult.OK

                If UserName <> "" Then
                    If UserName = "" Then
                        MsgBox("Bitte geben Sie einen gültigen Namen ein.", MsgBoxStyle.Exclamation, "Ungültiger Name")
                        Exit Sub
                    ElseIf MasterLauncher.CheckIfExists(RootDir, UserName) = False Then
                        MasterLauncher.CreateUser(RootDir, UserName, UserPassword)
                        MsgBox("Der Benutzer """ & UserName & """ wurde erfolgreich erstellt.", MsgBoxStyle.Information, "Benutzer erfolgreich erstellt")
                    Else
                        MsgBox("Der Benutzer """ & UserName & """ existiert bereits. Bitte geben Sie einen anderen Namen an.", MsgBoxStyle.Exclamation, "Benutzer existiert bereits")
                        Exit Sub
                    End If
                End If
        End Select

        RefreshUserList()

    End Sub

    ''' <summary>
    ''' Lists users as the .ctc files in the application base directory with the four-character
    ''' extension removed, so Teacher.ctc appears as Teacher.
    ''' </summary>
    Private Sub RefreshUserList()
        ListBox2.Items.Clear()

        Dim FileNames As String() = System.IO. _
            Directory.GetFiles(System.AppDomain.CurrentDomain.BaseDirectory, "*.ctc")

        Dim Shortname As String

        If CType(FileNames.Length, Integer) > 0 Then
            For Each FileName As String In FileNames
                Shortname = New System.IO.FileInfo(FileName).Name
                Shortname = Microsoft.VisualBasic.Left(Shortname, Len(Shortname) - 4)
                ListBox2.Items.Add(Shortname)
            Next
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If Not ListBox2.SelectedItem Is Nothing Then
            Dim UserName As String

            UserName = ListBox2.SelectedItem.ToString

            ' The comparison ignores case, so the logged-in user cannot be deleted under a name
            ' that differs only in case.
            If MyMaster.MyConfig.UserName.ToLower = UserName.ToLower Then
                MsgBox("Sie sind momentan mit dem Benutzer """ & UserName & """ angemeldet. Deshalb kann dieser Benutzer nicht gelöscht werden.", MsgBoxStyle.Exclamation, "Löschen unmöglich")
                Exit Sub
            End If

            If MasterLauncher.DeleteUser(RootDir, UserName) = True Then
                MsgBox("Der Benutzer " & UserName & " wurde erfolgreich gelöscht.", MsgBoxStyle.Information, "Löschen erfolgreich")
            End If

            ' The list is refreshed whether or not DeleteUser succeeded.
            RefreshUserList()
        End If
    End Sub


    Private Sub TheSoftPlug_InstallSuccess(ByVal KeyUpdated As String) Handles TheSoftPlug.InstallSuccess
        Try


            ' Keys not in the snapshot, and repeated reports from a client already counted, are
            ' ignored. If no sync has started, CurrentSocketList is Nothing and the empty Catch
            ' swallows the resulting exception.
            If CurrentSocketList.Contains(KeyUpdated) Then
                CurrentSocketList.Remove(KeyUpdated)
            Else
                Exit Sub
            End If

            Progress.SetStatusText("Plugins erfolgreich synchronisiert auf: " & KeyUpdated)
            Progress.SetProgress((OrgCount - CurrentSocketList.Count) \ OrgCount)
            MyMaster.Logging.Log(Logging.LoggingPlugin.ErrorImportance.Verbose, Logging.LoggingPlugin.ErrorType.None, Logging.LoggingPlugin.ErrorSource.NotSet, "Die Plugins wurden auf dem Computer """ & KeyUpdated & """ erfolgreich mit den lokalen Plugins synchronisiert.", "", _
                0, MyMaster.SoftPlugin.Name, KeyUpdated)

            ' Once the last pending client has confirmed, FreeForm also disables the timer, so the
            ' timeout message never appears.
            If CurrentSocketList.Count = 0 Then
                FreeForm()
                MsgBox("Die Plugins wurden auf allen Computern erfolgreich angeglichen.", MsgBoxStyle.OKOnly Or MsgBoxStyle.Information, "Synchronisation erfolgreich")
            End If
        Catch ex As Exception

        End Try
    End Sub


    Private Sub TheTim_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TheTim.Tick
        ' Disabled first so the timeout is reported only once.
        TheTim.Enabled = False

        Dim CS As CommNetworking.CommSocket
        Dim Ret As String

        ' Collects the keys of the clients that never confirmed, for example "PC1, PC2, " before
        ' the trailing separator is trimmed. If none remain, Ret stays Nothing.
        For Each CS In CurrentSocketList
            Ret += CS.OwnKey & ", "
        Next

        If Not Ret Is Nothing AndAlso Ret.EndsWith(", ") Then
            Ret = Ret.Substring(0, Ret.Length - 2)
        End If

        FreeForm()
        MsgBox("Die Plugins konnten nach 20 Sekunden auf den folgenden Rechnern nicht erfolgreich synchronisiert werden: " & Ret, MsgBoxStyle.Critical, "Synchronisation nicht erfolgreich")
    End Sub

    ''' <summary>
    ''' Can run before any synchronisation has started, so Progress and TheTim may still be
    ''' Nothing. It is called on success, on timeout and when the form closes. The progress window
    ''' is disposed, as Mono ignores its Close while this modal dialog is the active form.
    ''' </summary>
    Private Sub FreeForm()
        If Not Progress Is Nothing Then Progress.Dispose()
        If Not TheTim Is Nothing Then TheTim.Enabled = False
        Me.Cursor = Cursors.Default
        Button4.Enabled = True
    End Sub

    ''' <summary>
    ''' Closing the dialog during a sync discards the progress window and timer, so no timeout
    ''' message appears after the form is gone.
    ''' </summary>
    Private Sub frmOptions_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        FreeForm()
    End Sub
End Class
