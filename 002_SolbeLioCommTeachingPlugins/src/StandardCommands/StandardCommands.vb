Option Strict On

Imports SolbeLio.CommTeaching.PluginIFace
Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking

Namespace StandardCommands
    ''' <summary>
    ''' Plays both sides of three remote tasks. On admin software it registers commands and group
    ''' tasks that send "SetPW", "SetPower" and "Message" items to selected computers. ItemArrival,
    ''' which has no admin check, carries those items out on the receiving computer. The argument
    ''' names and the "Message" tag used when sending must match the ones ItemArrival reads, or the
    ''' receiving side finds nothing to act on.
    ''' </summary>
    Public NotInheritable Class StandardCommands
        Inherits CommBase.PluginPrototypes.CommPluginPrototype

        ''' <summary>
        ''' Fetched first in OnInsert because IsAdminSoftware decides whether any forms, commands or
        ''' group tasks are created. OnOtherPluginInserted and OnBeforeRemove test the same flag, so
        ''' it must stay set until OnBeforeRemove clears it last.
        ''' </summary>
        Friend SoftPlug As SoftWare.SoftPlugin
        Private LogPlug As Logging.LoggingPlugin
        Private BasePlug As CommBase.BasePlugin
        ''' <summary>
        ''' Only assigned on admin software. The OKClicked handlers and SelectionChanged read the
        ''' room-view selection through it, so they rely on OnInsert having run on admin software.
        ''' </summary>
        Private RV As Roomview.RoomviewPlugin
        Private CmdList As CommandList.CommandListPlugin
        Private CommGroupPlug As CommGroup.CommGroupPlugin
        ''' <summary>
        ''' Set when the help plugin is inserted and cleared by RemoveHelp. The ShowHelp handlers
        ''' test it for Nothing because help may never be present.
        ''' </summary>
        Friend HelpPlug As Help.HelpPlugin
        ''' <summary>
        ''' The help entries are created in AddHelp and kept in fields for two reasons: RemoveHelp
        ''' can remove exactly the same instances, and the ShowHelp handlers and quick tasks can
        ''' point at them.
        ''' </summary>
        Friend ChangePassword As Help.HelpContent
        Friend SendMessage As Help.HelpContent
        Friend ShutdownPC As Help.HelpContent
        Private StandbyPC As Help.HelpContent
        ''' <summary>
        ''' Kept so RemoveHelp can pass the same collection back to RemoveQuickTasks.
        ''' </summary>
        Private QuickTasks As Help.QuickTaskCollection

#Region "Form-Properties"

        ''' <summary>
        ''' Created in OnInsert on admin software only. Each form's MainForm is handed to its
        ''' command, and its OKClicked event is handled below to send the command to the selected
        ''' computers.
        ''' </summary>
        Private WithEvents PasswordForm As PasswordForm

        Private WithEvents PowerForm As PowerForm

        Private WithEvents MessageForm As MessageEditor

#End Region

#Region "Commands"

        ''' <summary>
        ''' Commands shown in the command list. Each raises SelectionChanged before use and ShowHelp
        ''' for its help page, both handled near the end of the class.
        ''' </summary>
        Friend WithEvents ChPWCmd As CommandList.CommandListPlugin.Command

        Friend WithEvents SetPower As CommandList.CommandListPlugin.Command

        Private WithEvents ShowMessage As CommandList.CommandListPlugin.Command

#End Region

        ''' <summary>
        ''' Looks up the plugins this one depends on by their DefaultName. On admin software it
        ''' builds the three forms before the commands, because each command is constructed with its
        ''' form's MainForm, and then registers the commands with the command list.
        ''' </summary>
        Public Overrides Sub OnInsert()
            SoftPlug = CType(PluginInterface.GetPlugin(SoftWare.SoftPlugin.DefaultName), SoftWare.SoftPlugin)
            BasePlug = CType(PluginInterface.GetPlugin(CommBase.BasePlugin.DefaultName), CommBase.BasePlugin)
            LogPlug = CType(PluginInterface.GetPlugin(Logging.LoggingPlugin.DefaultName), Logging.LoggingPlugin)

            If SoftPlug.IsAdminSoftware Then

                PasswordForm = New PasswordForm(Me)

                PowerForm = New PowerForm(Me)

                MessageForm = New MessageEditor(Me)

                ' Only looked up on admin software; OnBeforeRemove removes the commands under the
                ' same IsAdminSoftware test.
                CmdList = CType(PluginInterface.GetPlugin(CommandList.CommandListPlugin.DefaultName), CommandList.CommandListPlugin)

                ChPWCmd = New CommandList.CommandListPlugin.Command("Sicherheitspasswort ändern", _
                                                                    "Sicherheit", _
                                                                    "Ändert das Sicherheitspasswort auf den in der Raumansicht markierten Computer.", _
                                                                    CommandList.CommandListPlugin.Command.IconTypeConstants.ItemSpecific, _
                                                                    PasswordForm.MainForm)

                SetPower = New CommandList.CommandListPlugin.Command("Computer ausschalten", _
                                                                     "System", _
                                                                     "Fährt die in der Raumansicht markieren Computer herunter, startet sie neu oder versetzt sie in den Ruhezustand.", _
                                                                     CommandList.CommandListPlugin.Command.IconTypeConstants.ItemSpecific, _
                                                                     PowerForm.MainForm)

                ShowMessage = New CommandList.CommandListPlugin.Command("Nachricht senden", _
                                                                        "Kommunikation", _
                                                                        "Sendet eine Nachricht, einen Hinweis oder eine Information an die Benutzer an den in der Raumansicht markierten Computer.", _
                                                                        CommandList.CommandListPlugin.Command.IconTypeConstants.ItemSpecific, _
                                                                        MessageForm.MainForm)

                CmdList.AddCommand(ChPWCmd)
                CmdList.AddCommand(SetPower)
                CmdList.AddCommand(ShowMessage)

                RV = CType(PluginInterface.GetPlugin(Roomview.RoomviewPlugin.DefaultName), Roomview.RoomviewPlugin)

            End If
        End Sub

#Region "Group Tasks"

        ''' <summary>
        ''' Created only when a CommGroup plugin is inserted on admin software. Their click events
        ''' are handled by the four task handlers further down.
        ''' </summary>
        Private WithEvents SetPWGroupTask As CommGroup.CommGroupTask

        Private WithEvents SetPWMemberTask As CommGroup.CommGroupTask

        Private WithEvents SendMessageGroupTask As CommGroup.CommGroupTask

        Private WithEvents SendMessageMemberTask As CommGroup.CommGroupTask

#End Region

        ''' <summary>
        ''' Reacts to another plugin being inserted. Group tasks are added only on admin software,
        ''' while help content is added whenever the help plugin appears, without an admin check.
        ''' </summary>
        Public Overrides Sub OnOtherPluginInserted(ByVal Plugin As PluginIFace.Plugin)
            If TypeOf Plugin Is CommGroup.CommGroupPlugin AndAlso SoftPlug.IsAdminSoftware Then
                ' Keeps the reference so OnOtherPluginBeforeRemove can recognize this plugin by
                ' identity and remove the same task objects it added here.
                CommGroupPlug = CType(Plugin, CommGroup.CommGroupPlugin)

                SetPWGroupTask = New CommGroup.CommGroupTask("Sicherheitspasswort für Gruppe ändern")
                SetPWMemberTask = New CommGroup.CommGroupTask("Sicherheitspasswort für Mitglied ändern")
                CommGroupPlug.AddGroupTask(SetPWGroupTask)
                CommGroupPlug.AddMemberTask(SetPWMemberTask)

                SendMessageGroupTask = New CommGroup.CommGroupTask("Meldung an Gruppe senden")
                SendMessageMemberTask = New CommGroup.CommGroupTask("Meldung an Mitglied senden")
                CommGroupPlug.AddGroupTask(SendMessageGroupTask)
                CommGroupPlug.AddMemberTask(SendMessageMemberTask)
            End If

            If TypeOf Plugin Is Help.HelpPlugin Then
                HelpPlug = CType(Plugin, Help.HelpPlugin)
                AddHelp()
            End If
        End Sub

        ''' <summary>
        ''' Creates four help entries from files under the application path and registers them. It
        ''' then builds a quick-task set whose entries all point at the SendMessage help page; which
        ''' four entries are added depends on Localization.IsCommTeaching.
        ''' </summary>
        Private Sub AddHelp()
            ChangePassword = New Help.HelpContent("Sicherheitspasswort ändern", _
                                                  "Aufgaben\Sicherheit\Sicherheitspasswort ändern", _
                                                  SolbeLio.CommTeaching.Plugins.Help.HelpContent.GetSupportFilesForFileName(SoftPlug.GetApplicationPath(), "Help\ChangePassword.htm"))

            ShutdownPC = New Help.HelpContent("Computer ausschalten, neustarten oder den angemeldeten Benutzer abmelden", _
                                              "Aufgaben\System\Computer ausschalten, neustarten...", _
                                              SolbeLio.CommTeaching.Plugins.Help.HelpContent.GetSupportFilesForFileName(SoftPlug.GetApplicationPath(), "Help\ShutdownComputer.htm"))

            StandbyPC = New Help.HelpContent("Computer in den Standby- Modus oder Ruhezustand versetzen", _
                                             "Aufgaben\System\Computer in den Standby oder Ruhezustand versetzen", _
                                             SolbeLio.CommTeaching.Plugins.Help.HelpContent.GetSupportFilesForFileName(SoftPlug.GetApplicationPath(), "Help\SuspendComputer.htm"))

            SendMessage = New Help.HelpContent("Nachrichten senden", _
                                               "Aufgaben\Kommunikation\Nachricht senden", _
                                               SolbeLio.CommTeaching.Plugins.Help.HelpContent.GetSupportFilesForFileName(SoftPlug.GetApplicationPath(), "Help\SendMessage.htm"))


            'Content hinzufügen
            HelpPlug.AddContent(ChangePassword)

            HelpPlug.AddContent(ShutdownPC)

            HelpPlug.AddContent(StandbyPC)

            HelpPlug.AddContent(SendMessage)


            ' A fresh collection on each call, so a later RemoveHelp removes only the tasks added
            ' here.
            QuickTasks = New Help.QuickTaskCollection

            If CommBase.Localization.IsCommTeaching Then
                QuickTasks.Add(New Help.QuickTask("Unterricht", "Betreuung", "Nachricht senden", SendMessage, 105))
                QuickTasks.Add(New Help.QuickTask("Helpdesk", "Kommunikation", "Nachricht senden", SendMessage, 105))
                QuickTasks.Add(New Help.QuickTask("Training", "Betreuung", "Nachricht senden", SendMessage, 105))
                QuickTasks.Add(New Help.QuickTask("Seminar", "Betreuung", "Nachricht senden", SendMessage, 105))

            Else
                QuickTasks.Add(New Help.QuickTask("Administration", "Kommunikation", "Nachricht senden", SendMessage, 200))
                QuickTasks.Add(New Help.QuickTask("Meeting", "Kommunikation", "Nachricht senden", SendMessage, 105))
                QuickTasks.Add(New Help.QuickTask("Teamwork", "Kommunikation", "Nachricht senden", SendMessage, 105))
                QuickTasks.Add(New Help.QuickTask("Kommunikation", "Kommunikation", "Nachricht senden", SendMessage, 105))

            End If

            HelpPlug.AddQuickTasks(QuickTasks)
        End Sub

        ''' <summary>
        ''' Undoes AddHelp with the same instances, then clears every help field. Because HelpPlug
        ''' becomes Nothing, the ShowHelp handlers do nothing afterwards.
        ''' </summary>
        Private Sub RemoveHelp()
            HelpPlug.RemoveContent(ChangePassword)

            HelpPlug.RemoveContent(ShutdownPC)

            HelpPlug.RemoveContent(StandbyPC)

            HelpPlug.RemoveContent(SendMessage)

            HelpPlug.RemoveQuickTasks(QuickTasks)
            QuickTasks = Nothing

            ChangePassword = Nothing
            ShutdownPC = Nothing
            StandbyPC = Nothing
            SendMessage = Nothing
            HelpPlug = Nothing
        End Sub

        ''' <summary>
        ''' Receives items from other computers. A Command is dispatched by CommandCode: "SetPW"
        ''' writes the credentials locally and "SetPower" changes the power state. A CommData tagged
        ''' "Message" is shown as a rich-text window. Items of other types, other command codes and
        ''' other tags are ignored.
        ''' </summary>
        Public Overrides Sub ItemArrival(ByVal Item As CommTeachingSendableType, ByVal SenderSocket As CommSocket)
            If TypeOf Item Is Command Then
                Dim Cmd As Command = CType(Item, Command)

                Select Case Cmd.CommandCode
                    Case "SetPW"
                        SetPW(Cmd.Arguments("Username").Value, Cmd.Arguments("Passwort").Value)

                    Case "SetPower"
                        ' The sender writes CInt of a Boolean, so True arrives as "-1" and False
                        ' as "0". CBool turns "-1" back into True and "0" into False.
                        Dim Force As Boolean = CBool(Cmd.Arguments("Force").Value)

                        ' State codes come from PowerForm_OKClicked: 1 shutdown, 2 restart, 3 log
                        ' off, 4 standby, 5 hibernate. Any other value, such as the 0 sent when no
                        ' radio button was checked, matches no case and nothing happens.
                        Select Case Integer.Parse(Cmd.Arguments("State").Value)
                            Case 3
                                ' Each case logs the announcement before calling ExitWindows, so
                                ' the entry is written while the system is still running. If the
                                ' call throws, a second entry is logged and the method returns.
                                LogPlug.Log(Logging.LoggingPlugin.ErrorImportance.Warning, Logging.LoggingPlugin.ErrorType.Information, Logging.LoggingPlugin.ErrorSource.LogicalError, "Benutzer wird abgemeldet.", "Interaktive Aufgaben stehen erst wieder zur Verfügung, wenn eine Benutzer angemeldet wurde.", 0, GUIName, "N/A")
                                Try
                                    WindowsController.ExitWindows(RestartOptions.LogOff, Force)
                                Catch
                                    LogPlug.Log(Logging.LoggingPlugin.ErrorImportance.Warning, Logging.LoggingPlugin.ErrorType.MissingArguments, Logging.LoggingPlugin.ErrorSource.OSError, "Fehler beim Neustarten.", "-", 0, GUIName, "N/A")
                                    Exit Sub
                                End Try

                            Case 1
                                LogPlug.Log(Logging.LoggingPlugin.ErrorImportance.Warning, Logging.LoggingPlugin.ErrorType.Information, Logging.LoggingPlugin.ErrorSource.LogicalError, "Computer wird nun heruntergefahren.", "Computer nicht weiter verfügbar.", 0, GUIName, "N/A")
                                Try
                                    WindowsController.ExitWindows(CType(&H9, RestartOptions), Force)
                                Catch
                                    LogPlug.Log(Logging.LoggingPlugin.ErrorImportance.Warning, Logging.LoggingPlugin.ErrorType.MissingArguments, Logging.LoggingPlugin.ErrorSource.OSError, "Fehler beim Herunterfahren.", "-", 0, GUIName, "N/A")
                                    Exit Sub
                                End Try

                            Case 2
                                LogPlug.Log(Logging.LoggingPlugin.ErrorImportance.Warning, Logging.LoggingPlugin.ErrorType.Information, Logging.LoggingPlugin.ErrorSource.LogicalError, "Computer wird nun neugestartet.", "Computer bald wieder verfügbar.", 0, GUIName, "N/A")
                                Try
                                    WindowsController.ExitWindows(RestartOptions.Reboot, Force)
                                Catch
                                    LogPlug.Log(Logging.LoggingPlugin.ErrorImportance.Warning, Logging.LoggingPlugin.ErrorType.MissingArguments, Logging.LoggingPlugin.ErrorSource.OSError, "Fehler beim Neustarten.", "-", 0, GUIName, "N/A")
                                    Exit Sub
                                End Try

                            Case 4
                                LogPlug.Log(Logging.LoggingPlugin.ErrorImportance.Warning, Logging.LoggingPlugin.ErrorType.Information, Logging.LoggingPlugin.ErrorSource.LogicalError, "Computer wird in Standby-Modus versetzt.", "Computer nicht verfügbar, bis reaktiviert.", 0, GUIName, "N/A")
                                Try
                                    WindowsController.ExitWindows(RestartOptions.Suspend, Force)
                                Catch
                                    LogPlug.Log(Logging.LoggingPlugin.ErrorImportance.Warning, Logging.LoggingPlugin.ErrorType.MissingArguments, Logging.LoggingPlugin.ErrorSource.OSError, "Unter diesem Betriebssystem wird der Standby- Modus nicht unterstützt.", "Aktualisieren Sie das Betriebssystem.", 0, GUIName, "N/A")
                                    Exit Sub
                                End Try

                            Case 5
                                LogPlug.Log(Logging.LoggingPlugin.ErrorImportance.Warning, Logging.LoggingPlugin.ErrorType.Information, Logging.LoggingPlugin.ErrorSource.LogicalError, "Computer wird in Ruhezustand versetzt.", "Computer nicht verfügbar, bis reaktiviert.", 0, GUIName, "N/A")
                                Try
                                    WindowsController.ExitWindows(RestartOptions.Hibernate, Force)
                                Catch
                                    LogPlug.Log(Logging.LoggingPlugin.ErrorImportance.Warning, Logging.LoggingPlugin.ErrorType.MissingArguments, Logging.LoggingPlugin.ErrorSource.OSError, "Unter diesem Betriebssystem wird der Standby- Modus nicht unterstützt.", "Aktualisieren Sie das Betriebssystem.", 0, GUIName, "N/A")
                                    Exit Sub
                                End Try
                        End Select
                End Select

            ElseIf TypeOf Item Is CommData Then
                Dim CommData As CommData = CType(Item, CommData)

                ' "Message" is the ExtraInfo tag set by every message sender in this class; other
                ' CommData is ignored.
                If CommData.ExtraInfo = "Message" Then

                    Dim MsgBox As New RichTextBox
                    Dim Balloon As New GUIExtensions.CommFrame
                    ' The buffer holds the rich-text bytes taken from the message editor's stream.
                    ' The stream is positioned at its start so LoadFile reads the whole content.
                    Dim Mem As New System.IO.MemoryStream(CommData.Buffer)
                    Balloon.Controls.Add(MsgBox)

                    Mem.Seek(0, IO.SeekOrigin.Begin)

                    Dim MainPanel As New Panel

                    Dim BalloonTitle As String
                    ' The title wording depends on the localization: teacher in the teaching
                    ' edition, administrator otherwise.
                    If CommBase.Localization.IsCommTeaching Then
                        BalloonTitle = "Meldung vom Lehrer"
                    Else
                        BalloonTitle = "Meldung vom Administrator"
                    End If

                    MsgBox.Dock = DockStyle.Fill
                    MsgBox.BorderStyle = BorderStyle.None
                    MsgBox.ReadOnly = True
                    Balloon.Dock = DockStyle.Fill
                    MainPanel.Controls.Add(Balloon)
                    ' The panel is 400 by 300 pixels, and the frame and text box are docked to
                    ' fill it.
                    MainPanel.Size = New Size(400, 300)

                    Dim FinalBalloon As New GUIExtensions.Balloon(MainPanel, BalloonTitle)


                    FinalBalloon.StartPosition = FormStartPosition.CenterScreen
                    FinalBalloon.TopMost = True
                    FinalBalloon.ShowInTaskbar = True
                    FinalBalloon.Text = BalloonTitle


                    ' The window is shown and activated before the text is loaded. The text box is
                    ' already a child of the frame, so LoadFile fills the visible box.
                    FinalBalloon.Show()
                    FinalBalloon.Activate()

                    MsgBox.LoadFile(Mem, RichTextBoxStreamType.RichText)

                End If
            End If
        End Sub

        ''' <summary>
        ''' Stores the received user name and password under the current user's registry hive.
        ''' CreateSubKey opens the key or creates the path, and both values are overwritten with the
        ''' byte arrays returned by EncypherStringToBytes.
        ''' </summary>
        Private Sub SetPW(ByVal Username As String, ByVal Password As String)
            Dim Dest As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SolbeLio\CommTeaching\2.0\Security\MainUser")
            Dest.SetValue("UserName", SolbeLio.CommTeaching.Data.Encryption.EncypherStringToBytes(Username))
            Dest.SetValue("UserPassword", SolbeLio.CommTeaching.Data.Encryption.EncypherStringToBytes(Password))
            Dest.Close()
        End Sub

        ''' <summary>
        ''' Builds one "SetPW" command from the two text fields and sends that same command to every
        ''' socket selected in the room view. The argument names "Username" and "Passwort" are the
        ''' ones ItemArrival reads.
        ''' </summary>
        Private Sub PasswordForm_OKClicked() Handles PasswordForm.OKClicked
            Dim Recipients As Extensions.Collections.List = RV.GetSelectedCommSockets
            ' Built with FromSecureData, whereas the power command uses FromData.
            Dim PWCmd As Command = Command.FromSecureData("SetPW", Nothing, Me.Name, False)
            PWCmd.Arguments.AddArg(PasswordForm.txtUserName.Text, "Username")
            PWCmd.Arguments.AddArg(PasswordForm.txtPass.Text, "Passwort")

            Dim Recipient As CommSocket
            For Each Recipient In Recipients.Values
                SendSomething(PWCmd, Recipient.StandardRemoteEndPoint)
            Next

            ' Unlike the power and message handlers, no related task is added here, so the list is
            ' left cleared.
            CmdList.ClearRelatedTasks()
            CmdList.RefreshRelatedTaskList()
        End Sub

        ''' <summary>
        ''' Translates the checked radio button into the numeric State that ItemArrival switches on
        ''' and sends it with the Force flag to every selected socket. It then offers the
        ''' lock-computer command as a related task when the permission-management plugin is loaded.
        ''' </summary>
        Private Sub PowerForm_OKClicked() Handles PowerForm.OKClicked
            Dim Recipients As Extensions.Collections.List = RV.GetSelectedCommSockets

            Dim Cmd As Command = Command.FromData("SetPower", Nothing, Me.Name, False)
            Dim State As Integer
            ' These are separate Ifs, not ElseIf, so if more than one button were checked the last
            ' matching line would win; Standby would override Hibernate. With none checked, State
            ' stays 0.
            If PowerForm.rbShutdown.Checked Then State = 1
            If PowerForm.rbRestart.Checked Then State = 2
            If PowerForm.rbLogoff.Checked Then State = 3
            If PowerForm.rbHibernate.Checked Then State = 5
            If PowerForm.rbStandby.Checked Then State = 4

            Cmd.Arguments.AddArg(State.ToString, "State")
            ' Formatted with the invariant culture and converted back with CBool on the receiver.
            ' For example, a checked box gives "-1" and an unchecked one gives "0".
            Cmd.Arguments.AddArg(CInt(PowerForm.chkForce.Checked).ToString(System.Globalization.NumberFormatInfo.InvariantInfo), "Force")

            Dim Recipient As CommSocket
            For Each Recipient In Recipients.Values
                SendSomething(Cmd, Recipient.StandardRemoteEndPoint)
            Next

            CmdList.ClearRelatedTasks()

            If PluginInterface.Contains(PermissionManagement.PermissionManagementPlugin.DefaultName) Then
                Dim PMPlug As PermissionManagement.PermissionManagementPlugin = CType(PluginInterface.GetPlugin(PermissionManagement.PermissionManagementPlugin.DefaultName), PermissionManagement.PermissionManagementPlugin)
                CmdList.AddRelatedTask(PMPlug.LockComputerCmd)
            End If

            CmdList.RefreshRelatedTaskList()
        End Sub

        ''' <summary>
        ''' Sends the editor's rich-text bytes only to selected computers where BasePlug reports a
        ''' logged-on user, and lists the others in one warning afterwards. The chat command is
        ''' offered as a related task when the Chat2 plugin is loaded.
        ''' </summary>
        Private Sub MessageForm_OKClicked() Handles MessageForm.OKClicked
            Dim Recipients As Extensions.Collections.List = RV.GetSelectedCommSockets

            Dim Message As New CommData(Me.Name, MessageForm.Mem.ToArray, "Message")

            Dim SocketsToSendTo As New ArrayList

            Dim Sock As CommSocket
            Dim NotsendableComputers As String

            For Each Sock In Recipients.Values
                If Not BasePlug.ComputerLoggedOn(Sock) Then
                    ' NotsendableComputers stays Nothing until a socket is skipped, and the check
                    ' after sending relies on that. For example, skipping keys A and B yields "A;
                    ' B; ".
                    NotsendableComputers = NotsendableComputers & Sock.OwnKey & "; "
                Else
                    SocketsToSendTo.Add(Sock)
                End If
            Next

            CmdList.ClearRelatedTasks()

            If PluginInterface.Contains(Chat2.Chat2Plugin.DefaultName) Then
                Dim Chat2Plug As Chat2.Chat2Plugin = CType(PluginInterface.GetPlugin(Chat2.Chat2Plugin.DefaultName), Chat2.Chat2Plugin)
                CmdList.AddRelatedTask(Chat2Plug.StartChatWithCmd)
                Chat2Plug = Nothing
            End If

            CmdList.RefreshRelatedTaskList()


            ' Sending happens after the related-task list is refreshed. Each socket sends through
            ' its own SendSomething to its StandardRemoteEndPoint.
            For Each Sock In SocketsToSendTo
                Sock.SendSomething(Message, Sock.StandardRemoteEndPoint, Me.Name)
            Next

            If NotsendableComputers IsNot Nothing Then
                MsgBox("An die folgenden Computer konnte keine Nachricht übermittelt werden, da dort kein Windows- Benutzer angemeldet ist: " & NotsendableComputers, MsgBoxStyle.Exclamation, "Fehler beim Senden")
            End If

        End Sub

        ''' <summary>
        ''' Compares by reference with the stored plugins. For the group plugin it unregisters the
        ''' same four task objects it added; for the help plugin it delegates to RemoveHelp.
        ''' </summary>
        Public Overrides Sub OnOtherPluginBeforeRemove(ByVal plugin As PluginIFace.Plugin)
            If plugin Is CommGroupPlug Then
                CommGroupPlug.RemoveGroupTask(SetPWGroupTask)
                CommGroupPlug.RemoveMemberTask(SetPWMemberTask)
                CommGroupPlug.RemoveGroupTask(SendMessageGroupTask)
                CommGroupPlug.RemoveMemberTask(SendMessageMemberTask)

                SetPWGroupTask = Nothing
                SetPWMemberTask = Nothing
                SendMessageGroupTask = Nothing
                SendMessageMemberTask = Nothing

                CommGroupPlug = Nothing
            End If

            If plugin Is HelpPlug Then
                RemoveHelp()
            End If
        End Sub

        ''' <summary>
        ''' Unregisters the commands and disposes the forms only under the same IsAdminSoftware test
        ''' used in OnInsert. That test needs SoftPlug, which is therefore cleared last along with
        ''' the other shared plugin references.
        ''' </summary>
        Public Overrides Sub OnBeforeRemove()
            If SoftPlug.IsAdminSoftware Then
                CmdList.RemoveCommand(ChPWCmd)
                CmdList.RemoveCommand(SetPower)
                CmdList.RemoveCommand(ShowMessage)

                ChPWCmd = Nothing
                SetPower = Nothing
                ShowMessage = Nothing

                CmdList = Nothing

                If PasswordForm IsNot Nothing Then
                    PasswordForm.Dispose()
                End If

                PasswordForm = Nothing

                If PowerForm IsNot Nothing Then
                    PowerForm.Dispose()
                End If

                PowerForm = Nothing

                If MessageForm IsNot Nothing Then
                    MessageForm.Dispose()
                End If

                MessageForm = Nothing

                RV = Nothing
            End If

            SoftPlug = Nothing
            BasePlug = Nothing
            LogPlug = Nothing
        End Sub


        ''' <summary>
        ''' Collects the computers of members in the selected groups and stops with a warning when
        ''' none is found. Otherwise it asks for the credentials with a new form and sends one
        ''' "SetPW" command to each collected computer.
        ''' </summary>
        Private Sub SetPWGroupTask_GroupTaskClicked(ByVal SelectedGroups() As CommGroup.CommGroupPlugin.Group) Handles SetPWGroupTask.GroupTaskClicked
            Dim TheComputersLoadedOn As New CommBase.CommSocketList
            Dim i As Integer
            Dim j As CommGroup.CommGroupPlugin.Group.Member

            For i = 0 To SelectedGroups.Length - 1
                For Each j In SelectedGroups(i).Members.Values
                    ' Only members logged on at exactly one computer are used. A member logged on
                    ' at two or more computers contributes nothing here, unlike the message tasks,
                    ' which take every computer.
                    If j.ComputersLoadedOn.Count = 1 Then
                        ' Keyed by OwnKey, so a computer reached through two groups or two members
                        ' receives the command once.
                        If Not TheComputersLoadedOn.ContainsKey(j.ComputersLoadedOn.GetByIndex(0).OwnKey) Then
                            TheComputersLoadedOn.Add(j.ComputersLoadedOn.GetByIndex(0), j.ComputersLoadedOn.GetByIndex(0).OwnKey)
                        End If
                    End If
                Next
            Next


            If TheComputersLoadedOn.Count = 0 Then
                MsgBox("Die Gruppe enthält keine Mitglied, welche zurzeit angemeldet sind. Deshalb wird das Sicherheitspasswort nicht gesetzt.", MsgBoxStyle.Exclamation, "Keine Computer angemeldet")
                Exit Sub
            End If

            ' A new form is created per click, separate from the PasswordForm field used by the
            ' command.
            Dim PWForm As New PasswordForm(Me)
            Dim SetPWCmd As Command = Command.FromSecureData("SetPW", Nothing, Me.Name, False)
            ' Read on OKClicked: the form clears its fields before ShowDialog returns.
            AddHandler PWForm.OKClicked, Sub()
                                             SetPWCmd.Arguments.AddArg(PWForm.txtUserName.Text, "Username")
                                             SetPWCmd.Arguments.AddArg(PWForm.txtPass.Text, "Passwort")
                                         End Sub
            ' ShowDialog blocks until the form closes; a Cancel result returns before anything is
            ' sent, and any other result proceeds to sending.
            If PWForm.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub

            Dim Recipient As CommSocket
            For Each Recipient In TheComputersLoadedOn.Values
                SendSomething(SetPWCmd, Recipient.StandardRemoteEndPoint)
            Next
        End Sub

        ''' <summary>
        ''' Same as the group version but starts from the selected members directly. The same
        ''' one-computer rule and OwnKey de-duplication apply.
        ''' </summary>
        Private Sub SetPWMemberTask_MemberTaskClicked(ByVal SelectedMembers() As CommGroup.CommGroupPlugin.Group.Member) Handles SetPWMemberTask.MemberTaskClicked
            Dim TheComputersLoadedOn As New CommBase.CommSocketList
            Dim j As CommGroup.CommGroupPlugin.Group.Member

            For Each j In SelectedMembers
                If j.ComputersLoadedOn.Count = 1 Then
                    If Not TheComputersLoadedOn.ContainsKey(j.ComputersLoadedOn.GetByIndex(0).OwnKey) Then
                        TheComputersLoadedOn.Add(j.ComputersLoadedOn.GetByIndex(0), j.ComputersLoadedOn.GetByIndex(0).OwnKey)
                    End If
                End If
            Next

            If TheComputersLoadedOn.Count = 0 Then
                MsgBox("Sie haben keine Mitglieder ausgewählt, welche zurzeit angemeldet sind. Deshalb wird das Sicherheitspasswort nicht gesetzt.", MsgBoxStyle.Exclamation, "Keine Computer angemeldet")
                Exit Sub
            End If

            Dim PWForm As New PasswordForm(Me)
            Dim SetPWCmd As Command = Command.FromSecureData("SetPW", Nothing, Me.Name, False)
            ' Read on OKClicked: the form clears its fields before ShowDialog returns.
            AddHandler PWForm.OKClicked, Sub()
                                             SetPWCmd.Arguments.AddArg(PWForm.txtUserName.Text, "Username")
                                             SetPWCmd.Arguments.AddArg(PWForm.txtPass.Text, "Passwort")
                                         End Sub
            If PWForm.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub

            Dim Recipient As CommSocket
            For Each Recipient In TheComputersLoadedOn.Values
                SendSomething(SetPWCmd, Recipient.StandardRemoteEndPoint)
            Next
        End Sub

        ''' <summary>
        ''' Rejects an empty selection, then gathers every computer each selected member is logged
        ''' on at, de-duplicated by OwnKey. It sends the editor's message to all of them only if the
        ''' dialog returns OK. Unlike MessageForm_OKClicked, it makes no BasePlug logged-on check; a
        ''' computer qualifies by being in ComputersLoadedOn.
        ''' </summary>
        Private Sub SendMessageGroupTask_GroupTaskClicked(ByVal SelectedGroups() As CommGroup.CommGroupPlugin.Group) Handles SendMessageGroupTask.GroupTaskClicked
            If SelectedGroups.Length = 0 Then
                MsgBox("Bitte wählen Sie mindestens eine Gruppe aus, um eine Nachricht zu versenden.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Keine Gruppe ausgewählt.")
                Exit Sub
            End If

            Dim TheComputersLoadedOn As New Extensions.Collections.List
            Dim Sock As CommSocket
            Dim i As CommGroup.CommGroupPlugin.Group
            Dim j As CommGroup.CommGroupPlugin.Group.Member

            For Each i In SelectedGroups
                For Each j In i.Members.Values
                    For Each Sock In j.ComputersLoadedOn.Values
                        ' Example: a member in two selected groups who is logged on at one
                        ' computer adds that socket once, since its key is already present the
                        ' second time.
                        If Not TheComputersLoadedOn.Contains(Sock.OwnKey) Then
                            TheComputersLoadedOn.Add(Sock.OwnKey, Sock)
                        End If
                    Next
                Next
            Next

            If TheComputersLoadedOn.Count = 0 Then
                MsgBox("Ihre Auswahl enthält keine angemeldeten Mitglieder. Bitte wählen Sie mindestens ein angemeldetes Mitglied aus.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Kein angemeldetes Mitglied gewählt.")
                Exit Sub
            End If


            Dim MsgForm As New MessageEditor(Me)
            ' The message bytes are taken from the editor's stream after the dialog closes, and
            ' the same CommData is sent to each socket.
            If MsgForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim Msg As New CommData(Me.Name, MsgForm.Mem.ToArray, "Message")

                Dim i1 As IDictionaryEnumerator = TheComputersLoadedOn.GetEnumerator
                While i1.MoveNext
                    Sock = CType(i1.Value, CommSocket)

                    Sock.SendSomething(Msg, Sock.StandardRemoteEndPoint, Me.Name)
                End While
            End If

        End Sub

        ''' <summary>
        ''' Member-level counterpart of the group handler. It uses the same empty-selection check,
        ''' the same collection of all logged-on computers by OwnKey, and the same send after an OK
        ''' dialog.
        ''' </summary>
        Private Sub SendMessageMemberTask_MemberTaskClicked(ByVal SelectedMembers() As CommGroup.CommGroupPlugin.Group.Member) Handles SendMessageMemberTask.MemberTaskClicked
            If SelectedMembers.Length = 0 Then
                MsgBox("Bitte wählen Sie mindestens ein Mitglied aus, um eine Nachricht zu versenden.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Kein Mitglied ausgewählt.")
                Exit Sub
            End If

            Dim TheComputersLoadedOn As New Extensions.Collections.List
            Dim Sock As CommSocket
            Dim i As CommGroup.CommGroupPlugin.Group.Member

            For Each i In SelectedMembers
                For Each Sock In i.ComputersLoadedOn.Values
                    If Not TheComputersLoadedOn.Contains(Sock.OwnKey) Then
                        TheComputersLoadedOn.Add(Sock.OwnKey, Sock)
                    End If
                Next
            Next

            If TheComputersLoadedOn.Count = 0 Then
                MsgBox("Ihre Auswahl enthält keine angemeldeten Mitglieder. Bitte wählen Sie mindestens ein angemeldetes Mitglied aus.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Kein angemeldetes Mitglied gewählt.")
                Exit Sub
            End If


            Dim MsgForm As New MessageEditor(Me)
            If MsgForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim Msg As New CommData(Me.Name, MsgForm.Mem.ToArray, "Message")

                Dim i1 As IDictionaryEnumerator = TheComputersLoadedOn.GetEnumerator
                While i1.MoveNext
                    Sock = CType(i1.Value, CommSocket)

                    Sock.SendSomething(Msg, Sock.StandardRemoteEndPoint, Me.Name)
                End While
            End If

        End Sub

        ''' <summary>
        ''' Shows the matching help entry only while the help plugin is present; the other two
        ''' ShowHelp handlers follow the same pattern.
        ''' </summary>
        Private Sub ChPWCmd_ShowHelp() Handles ChPWCmd.ShowHelp
            If HelpPlug IsNot Nothing Then
                HelpPlug.ShowContent(ChangePassword)
            End If
        End Sub

        ''' <summary>
        ''' Shared by all three commands: setting the ByRef Cancel to True stops the command when
        ''' nothing is selected in the room view. It reads RV, which exists only on admin software,
        ''' where these commands are created.
        ''' </summary>
        Private Sub SelectionChanged(ByRef Cancel As Boolean) Handles ChPWCmd.SelectionChanged, SetPower.SelectionChanged, ShowMessage.SelectionChanged
            If RV.GetSelectedComputers.Count = 0 Then
                MsgBox("Sie haben keinen verbundenen Computer in der Raumansicht ausgewählt. Bitte wählen Sie zunächst einen oder mehrere Computer in der Raumansicht aus.", MsgBoxStyle.Exclamation, "Kein Computer gewählt")
                Cancel = True
            End If
        End Sub

        Private Sub SetPower_ShowHelp() Handles SetPower.ShowHelp
            If HelpPlug IsNot Nothing Then
                HelpPlug.ShowContent(ShutdownPC)
            End If
        End Sub

        Private Sub ShowMessage_ShowHelp() Handles ShowMessage.ShowHelp
            If HelpPlug IsNot Nothing Then
                HelpPlug.ShowContent(SendMessage)
            End If
        End Sub

#Region "StandardPluginData"
        ''' <summary>
        ''' Other plugins look this one up by this string through PluginInterface.GetPlugin, just as
        ''' OnInsert finds its own dependencies.
        ''' </summary>
        Public Shared ReadOnly Property DefaultName() As String
            Get
                Return "SolbeLio.CommTeaching.Plugins.StandardCommands.StandardCommands"
            End Get
        End Property
        ''' <summary>
        ''' Returns DefaultName so the instance name and the lookup key always agree.
        ''' </summary>
        Public Overrides ReadOnly Property Name() As String
            Get
                Return DefaultName
            End Get
        End Property
        Public Overrides ReadOnly Property Description() As String
            Get
                Return "Stellt Standardbefehle wie Herunterfahren und Neustarten zur Verfügung"
            End Get
        End Property
        ''' <summary>
        ''' Also used as the source name in every log entry written by ItemArrival.
        ''' </summary>
        Public Overrides ReadOnly Property GUIName() As String
            Get
                Return "Standardaufgaben"
            End Get
        End Property
#End Region

    End Class
End Namespace
