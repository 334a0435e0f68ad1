' Wires the plugin's command-list commands, group and member tasks, and host events to actions on
' the computers selected in the room view, and handles the plugin's own teardown and config
' saving. Most command handlers check the selection or the logon state first and show a message
' box if a check fails. They then send a command or call SetRights, and finally rebuild the
' command list's related tasks with ClearRelatedTasks, AddRelatedTask and RefreshRelatedTaskList.
' Click handlers read the room-view selection and pass it to the matching drag handler, so a click
' and a drop run the same code. Group permissions are kept as a "RightsData" field, under this
' plugin's Name, in the ExtraData of a group or member, and each change is pushed with
' RefreshMemberOnRemote.
Imports SolbeLio.CommTeaching.Plugins.CommBase.PluginPrototypes
Imports SolbeLio.CommTeaching.Extensions.Collections
Imports System.Net.Sockets
Imports System.Net
Imports SolbeLio.CommTeaching.Extensions.ExtensionMethods
Imports SolbeLio.CommTeaching.Proxy
Imports SolbeLio.CommTeaching.Plugins.CommGroup.CommGroupPlugin
Imports SolbeLio.CommTeaching.Plugins.CommBase
Imports SolbeLio.CommTeaching.Plugins.Roomview
Imports SolbeLio.CommTeaching.Plugins.CommandList
Imports SolbeLio.CommTeaching.Plugins.SoftWare
Imports SolbeLio.CommTeaching.Plugins.SoftWare.GUI
Imports SolbeLio.CommTeaching.Engine
Imports SolbeLio.CommTeaching.Plugins.CommGroup
Imports SolbeLio.CommTeaching.Plugins.Logging
Imports SolbeLio.CommTeaching.Engine.Networking

Namespace PermissionManagement
    Partial Public NotInheritable Class PermissionManagementPlugin
        Inherits CommPluginPrototype
        ''' <summary>
        ''' Cleared and released in OnBeforeRemove, but only when running as the admin software.
        ''' </summary>
        Private _PolicyCollections As ArrayList
        ''' <summary>
        ''' Emptied and set to Nothing in OnBeforeRemove.
        ''' </summary>
        Private _RightSets As RightSetCollection
        ''' <summary>
        ''' Read together with LockNextTimeShow when the UI becomes available: if set, LockComputer
        ''' is called then with LockNextTimeShow as its argument.
        ''' </summary>
        Private LockNextTime As Boolean
        Private LockNextTimeShow As Boolean
        Private EmptyUser As RightSet
        ''' <summary>
        ''' Shared, so setting it to Nothing in OnBeforeRemove clears it for every instance of the
        ''' class.
        ''' </summary>
        Friend Shared LoggingDelegate As LoggingPlugin.LogDelegate
        ''' <summary>
        ''' This and MySecondComputerScreen are unregistered from the room view before they are
        ''' disposed on removal.
        ''' </summary>
        Private MyFirstComputerScreen As RoomviewPropPanel
        Private MySecondComputerScreen As ProgStarterPanel
        Private MyOptionContent As frmSettingsPanel
        ''' <summary>
        ''' Every command handler uses this to rebuild the related-task list after it runs.
        ''' </summary>
        Friend CommandList As CommandListPlugin
        Friend MyfrmSetCmdPanel As frmSetCmdPanel
        Friend MyfrmLockComputerPanel As frmLockComputerPanel
        ''' <summary>
        ''' The items in its ComboBox1 are saved as "LastExecutedShellCommands" in
        ''' SoftPlug_BeforeConfigSave.
        ''' </summary>
        Private RemoteExecuterPanel As RemoteExecutePanel

        ''' <summary>
        ''' Added as the main form content by ShowRightsEditor, and removed and disposed on removal.
        ''' </summary>
        Friend WithEvents MyForm As frmPermissionManagementMain

        ''' <summary>
        ''' Opens RootFolder in Explorer, minimized with focus. If no root folder is set, it only
        ''' shows an information message. In both cases EditPermissions becomes the related task.
        ''' </summary>
        Private Sub CmdShowFiles_Execute() Handles CmdViewFile.Execute
            If RootFolder <> "" Then
                Shell("explorer.exe " & RootFolder, AppWinStyle.MinimizedFocus)
            Else
                MsgBox("Es wurde kein Hauptordner für die Ordnerfreigabe festgelegt. Bitte wenden Sie sich an Ihren Administrator oder stellen Sie die Einstellungen im Menü ""Extras"" unter ""Optionen"" in der Registerkarte ""Internet- und Ordnereinstellungen"" mit der Schaltfläche ""Ordnersetup"" ein.", MsgBoxStyle.Information, "Ordnerfreigabe nicht eingerichtet")
            End If

            CommandList.ClearRelatedTasks()
            CommandList.AddRelatedTask(Me.EditPermissions)
            CommandList.RefreshRelatedTaskList()
        End Sub

        ''' <summary>
        ''' Ignores the dropped computers, because viewing files does not depend on a selection.
        ''' </summary>
        Private Sub CmdViewFile_ExecuteAfterDrag(ByVal SelPCs As Extensions.Collections.List) Handles CmdViewFile.ExecuteAfterDrag
            CmdShowFiles_Execute()
        End Sub

        ''' <summary>
        ''' Setting the ByRef Cancel to True rejects the selection of the command. Two checks run in
        ''' order: at least one permission set must exist, then at least one room-view computer must
        ''' be selected. Only if both pass is the tip shown and the panel list refreshed.
        ''' </summary>
        Private Sub LogonUserCmd_SelectionChanged(ByRef Cancel As Boolean) Handles LogonUserCmd.SelectionChanged
            If RightSets.Count = 0 Then
                MsgBox("Sie haben keine Berechtigungen definiert. Deshalb können die Berechtigungen nicht gesetzt werden. Klicken Sie in der Aufgabenliste in der Kategorie ""Rechtemanagement"" auf ""Berechtigungen bearbeiten"". Sie müssen dort dort Berechtigungen erstellen, bevor Sie diese setzen können.", MsgBoxStyle.Exclamation, "Keine Berechtigungen vorhanden")
                Cancel = True
                Exit Sub
            End If

            Dim SelCSList As List = Roomview.GetSelectedCommSockets()
            If SelCSList.Count = 0 Then
                MsgBox("Sie haben keine verbundenen Computer in der Raumansicht ausgewählt. Um eine Berechtigung zu übertragen, müssen Sie mindestens einen verbundenen Computer in der Raumansicht auswählen.", MsgBoxStyle.Exclamation, "Kein Computer ausgewählt")
                Cancel = True
                Exit Sub
            End If

            SoftPlug.ShowTipBalloon("Berechtigungen mit Gruppenverwaltung", "Anstatt die Berechtigungen manuell auf Computer zu übertragen, können Sie dies auch tun, indem Sie einer Gruppe oder einem Mitglied einer Gruppe Berechtigungen zuordnen, die dann automatisch an den Computern übernommen werden, an denen das Mitglied/die Gruppe angemeldet ist. Klicken Sie dazu im erscheinenden Dialog auf das X und gehen Sie dann in die Gruppenverwaltung (mit der Aufgabenliste ""Gruppen verwalten""). Wählen Sie dort die betreffende Gruppe/das betreffende Mitglied aus und klicken Sie auf Mitglied-/Gruppenaufgaben und dann auf ""Berechtigungen setzen"".", IconConstants.Info, True)

            ' Reloads the panel's list so it shows the current permission sets before the user
            ' picks one.
            MyfrmSetCmdPanel.RefreshList()
        End Sub

        ''' <summary>
        ''' Returns quietly when no room view exists; otherwise it hands the selection to the drag
        ''' handler.
        ''' </summary>
        Private Sub ResetUserCmd_Execute() Handles ResetUserCmd.Execute
            If Roomview Is Nothing Then Exit Sub

            Dim SelCSList As List = Roomview.GetSelectedCommSockets()
            ResetUserCmd_ExecuteDrop(SelCSList)
        End Sub

        ''' <summary>
        ''' The per-computer messages only inform the user. No computer is removed from the list, so
        ''' SetRights receives every computer passed in, together with DefaultUser.
        ''' </summary>
        Private Sub ResetUserCmd_ExecuteDrop(ByVal PCsToReset As Extensions.Collections.List) Handles ResetUserCmd.ExecuteAfterDrag
            If PCsToReset.Count = 0 Then
                MsgBox("Sie müssen mindestens einen Computer markieren, um die Rechte zurückzusetzen.", MsgBoxStyle.Exclamation, "Kein Computer markiert")
            Else
                For Each CS As CommNetworking.CommSocket In PCsToReset.Values
                    If Not BasePlug.ComputerLoggedOn(CS) Then
                        MsgBox("Auf dem Computer " & CS.OwnKey & " ist kein Benutzer angemeldet. Die Berechtigungen werden erst zurückgesetzt, wenn ein Benutzer sich angemeldet hat.", MsgBoxStyle.Information, "Hinweis")
                    End If

                    ' The course check is skipped entirely when the group plugin is not loaded.
                    If Not CommGroup Is Nothing Then
                        Dim member As CommGroupPlugin.Group.Member = Me.CommGroup.GetMemberForComputer(CS)

                        If Not member Is Nothing Then
                            ' A rights field on either the member itself or its parent group
                            ' triggers the message.
                            If member.ExtraData.ContainsField(Name, "RightsData") OrElse member.Parent.ExtraData.ContainsField(Name, "RightsData") Then
                                MsgBox("Auf dem Computer """ & CS.OwnKey & """ ist ein Kurs gestartet und speziell für diesen Kurs wurden Berechtigungen gesetzt. Deshalb werden die Berechtigungen erst zurückgesetzt, sobald der Kurs beendet wurde.", MsgBoxStyle.Information, "Berechtigung bereits durch Gruppe/Mitglied gesetzt")
                            End If
                        End If

                    End If
                Next

                CommandList.ClearRelatedTasks()
                CommandList.AddRelatedTask(Me.LogonUserCmd)
                CommandList.AddRelatedTask(Me.EditPermissions)
                CommandList.RefreshRelatedTaskList()

                ' Runs after the related tasks are rebuilt, with DefaultUser as the permission set
                ' applied to the whole list.
                SetRights(PCsToReset, DefaultUser)
            End If
        End Sub

        Private Sub UnLockComputerCmd_Execute() Handles UnLockComputerCmd.Execute
            If Roomview Is Nothing Then Exit Sub

            Dim SelCSList As List = Roomview.GetSelectedCommSockets()
            UnLockComputerCmd_ExecuteDrop(SelCSList)
        End Sub

        ''' <summary>
        ''' Uses two loops, so every logon warning is shown before any unlock command is sent.
        ''' Computers with no user logged on are still sent the command.
        ''' </summary>
        Private Sub UnLockComputerCmd_ExecuteDrop(ByVal PCsToLock As Extensions.Collections.List) Handles UnLockComputerCmd.ExecuteAfterDrag
            If PCsToLock.Count = 0 Then
                MsgBox("Sie müssen mindestens einen Computer auswählen, um ihn zu entsperren und wieder freizugeben.", MsgBoxStyle.Exclamation, "Kein Computer ausgewählt")
            Else
                For Each cs As CommNetworking.CommSocket In PCsToLock.Values
                    If Not BasePlug.ComputerLoggedOn(cs) Then
                        MsgBox("Auf dem Computer " & cs.OwnKey & " ist kein Benutzer angemeldet. Es können nur Computer entsperrt werden, auf denen ein Benutzer angemeldet ist. Der Computer wird allerdings nicht wieder gesperrt, wenn ein Benutzer sich angemeldet hat.", MsgBoxStyle.Information, "Kein Benutzer angemeldet")
                    End If
                Next

                For Each cs As CommNetworking.CommSocket In PCsToLock.Values
                    ' GetUnLockCommand is called once per computer. The command goes to the
                    ' socket's StandardRemoteEndPoint, tagged with this plugin's Name.
                    cs.SendSomething(GetUnLockCommand(), cs.StandardRemoteEndPoint, Name)
                Next

                CommandList.ClearRelatedTasks()
                CommandList.AddRelatedTask(Me.LockComputerCmd)
                CommandList.RefreshRelatedTaskList()
            End If
        End Sub

        ''' <summary>
        ''' Rejects the selection if nothing is selected, or as soon as one selected computer has no
        ''' user logged on. The start form is loaded only when every selected computer passes.
        ''' </summary>
        Private Sub StartProgramCmd_SelectionChanged(ByRef Cancel As Boolean) Handles StartProgramCmd.SelectionChanged
            Dim selCS As List = Roomview.GetSelectedCommSockets()
            If selCS.Count = 0 Then
                MsgBox("Sie müssen in der Raumansicht mindestens einen angemeldeten Computer markieren, um ein Programm zu starten.", MsgBoxStyle.Information, "Keine Auswahl in Raumansicht")
                Cancel = True
                Exit Sub
            End If

            For Each cs As CommNetworking.CommSocket In selCS.Values
                If Not BasePlug.ComputerLoggedOn(cs) Then
                    MsgBox("Auf dem Computer " & cs.OwnKey & " ist kein Benutzer angemeldet. Deshalb können dort keine Programme gestartet werden. Bitte wählen Sie in der Raumansicht nur Computer aus, auf denen ein Benutzer angemeldet ist.", MsgBoxStyle.Exclamation, "Kein Benutzer angemeldet")
                    Cancel = True
                    Exit Sub
                End If
            Next

            ' Loaded only after all checks pass, so the form always works on a valid selection.
            MyfrmStartProgramForm.Load()
            CommandList.ClearRelatedTasks()
            CommandList.AddRelatedTask(Me.StopProgramCmd)
            CommandList.RefreshRelatedTaskList()
        End Sub

        Private Sub StopProgramCmd_Execute() Handles StopProgramCmd.Execute
            Dim SelCSList As List = Roomview.GetSelectedCommSockets()
            StopProgramCmd_Drop(SelCSList)
        End Sub

        ''' <summary>
        ''' Sends "ReleaseWindows" with empty data to each computer, then offers StartProgramCmd as
        ''' the follow-up task.
        ''' </summary>
        Private Sub StopProgramCmd_Drop(ByVal SelPCs As Extensions.Collections.List) Handles StopProgramCmd.ExecuteAfterDrag
            If SelPCs.Count = 0 Then
                MsgBox("Sie müssen mindestens einen Computer markieren, um den Programmstarter zu beenden.", MsgBoxStyle.Exclamation, "Kein Computer markiert")
            Else
                For Each CS As CommNetworking.CommSocket In SelPCs.Values
                    CS.SendSomething(CommNetworking.Command.FromData("ReleaseWindows", "", Name, True), CS.StandardRemoteEndPoint, Name)
                Next

                CommandList.ClearRelatedTasks()
                CommandList.AddRelatedTask(Me.StartProgramCmd)
                CommandList.RefreshRelatedTaskList()
            End If
        End Sub

        ''' <summary>
        ''' When the UI becomes available, the launcher is restored and the current user's logon and
        ''' any pending lock are replayed. When the UI unloads, the member is logged off, the rights
        ''' are unset and the launcher is stopped. Each step has its own Try, so a failure in one
        ''' step does not stop the later steps.
        ''' </summary>
        Public Sub UIStateChanged(ByVal UIAvailable As Boolean) Handles SoftPlug.UIStateChanged
            If UIAvailable Then
                'UI has been loaded
                If LauncherWasstarted Then
                    ' The launcher is restored only if it was enabled and set to save its
                    ' settings; otherwise its state is reset so later UI loads do not try again.
                    If CurLauncherEnabled And CurSaveSettings2 Then
                        Try
                            LoadLauncher(CurLaunchedFile, Nothing, CurForbidOthers, CurSaveSettings2, CurRestart)
                        Catch ex As Exception

                        End Try
                    Else
                        CurLaunchedFile = ""
                        CurLauncherEnabled = False
                        LauncherWasstarted = False
                    End If

                End If
                If Not CurrentUser Is Nothing Then
                    Try
                        ' Replays the local logon for a user who was already logged on before the
                        ' UI was loaded.
                        LogonLocalComplete(CurrentUser)
                    Catch ex As Exception

                    End Try
                End If
                If LockNextTime Then
                    Try
                        LockComputer(LockNextTimeShow)
                    Catch ex As Exception

                    End Try
                End If
            Else
                'UI is being unloaded
                If Not CurrentUser Is Nothing Then
                    Try
                        ' Logs the member off before the rights are unset, so both steps run
                        ' against the same CurrentUser.
                        CurrentUser.MemberLogoff()
                        CurrentUser.UnsetRights()
                    Catch

                    End Try
                End If
                Try
                    ' Runs whether or not a user was logged on.
                    Me.ProgramLauncher.StopControl()
                Catch

                End Try
            End If
        End Sub


        ''' <summary>
        ''' Tears the plugin down in order: the proxy rights are saved and the proxy is disposed,
        ''' the rights sets are cleared, the commands are removed, and on the admin side the forms
        ''' and screens are disposed. The references are released last, because earlier steps still
        ''' use SoftPlug, Roomview and CommandList.
        ''' </summary>
        Public Overrides Sub OnBeforeRemove()
            'Dispose proxy engine
            If MyProxy IsNot Nothing Then
                Try
                    ' Writes each proxy entry as its RemoteHost, then "°|#", then the entry's
                    ' ToString, then "°|~". The format is the same as in
                    ' SoftPlug_BeforeConfigSave. For example, host h with text r adds "h°|#r°|~".
                    Dim ListRights() As InternetAccessInfo = Me.MyProxy.GetRightList
                    Dim strlist As String = ""
                    For Each list As InternetAccessInfo In ListRights
                        strlist += list.RemoteHost & "°|#" & list.ToString & "°|~"
                    Next
                    ProxyRestoreString = strlist
                    Me.MyProxy.Dispose()
                Catch
                End Try

                ' Done outside the Try, so MyProxy is released even if reading or disposing it
                ' threw.
                MyProxy = Nothing
            Else
                ' An empty string when there is no proxy, so no stale entries are left to restore.
                ProxyRestoreString = ""
            End If

            'Dispose rightsets and content
            _RightSets.Clear()
            _RightSets = Nothing

            'Remove Buttons and events
            If Not CommandList Is Nothing Then
                ' Disposed inside the CommandList check, so the panel is released only when the
                ' command list was present.
                RemoteExecuterPanel.Dispose()
                RemoteExecuterPanel = Nothing

                ' Each of the nine commands is removed from the list before its field is cleared.
                CommandList.RemoveCommand(LogonUserCmd)
                CommandList.RemoveCommand(Me.EditPermissions)
                CommandList.RemoveCommand(ResetUserCmd)
                CommandList.RemoveCommand(LockComputerCmd)
                CommandList.RemoveCommand(UnLockComputerCmd)
                CommandList.RemoveCommand(StartProgramCmd)
                CommandList.RemoveCommand(ExecuteCommandLineCmd)
                CommandList.RemoveCommand(StopProgramCmd)
                CommandList.RemoveCommand(CmdViewFile)

                LogonUserCmd = Nothing
                EditPermissions = Nothing
                ResetUserCmd = Nothing
                LockComputerCmd = Nothing
                UnLockComputerCmd = Nothing
                StartProgramCmd = Nothing
                ExecuteCommandLineCmd = Nothing
                StopProgramCmd = Nothing
                CmdViewFile = Nothing

                CommandList = Nothing
            End If

            ' These forms and screens are only handled here when running as the admin software, so
            ' their disposal is guarded by the same check.
            If SoftPlug.IsAdminSoftware Then
                'Dispose forms
                MyfrmSetCmdPanel.Dispose()
                MyfrmSetCmdPanel = Nothing
                MyfrmLockComputerPanel.Dispose()
                MyfrmLockComputerPanel = Nothing

                MyfrmStartProgramForm.Dispose()
                MyfrmStartProgramForm = Nothing

                ' The content is removed from the host before it is disposed, so the host is never
                ' left holding a disposed control.
                SoftPlug.RemoveContent(SoftPlugin.ContentTypeEnum.MainForm, MyForm)
                MyForm.Dispose()
                MyForm = Nothing
                SoftPlug.RemoveContent(SoftPlugin.ContentTypeEnum.OptionPanel, MyOptionContent)
                MyOptionContent.Dispose()
                MyOptionContent = Nothing

                'Remove computer screens
                Roomview.UnregisterComputerScreen(MyFirstComputerScreen)
                Roomview.UnregisterComputerScreen(MySecondComputerScreen)
                MyFirstComputerScreen.Dispose()
                MyFirstComputerScreen = Nothing
                MySecondComputerScreen.Dispose()
                MySecondComputerScreen = Nothing

                'declare disposed
                Me.Roomview = Nothing
                _PolicyCollections.Clear()
                _PolicyCollections = Nothing
            End If

            'delete member variables
            DefaultUser = Nothing
            Me.EmptyUser = Nothing
            Me.ProgramLauncher = Nothing
            ProxySettings = Nothing
            BasePlug = Nothing
            Roomview = Nothing
            CommandList = Nothing
            LoggingDelegate = Nothing
            SoftPlug = Nothing
            Me.Logging = Nothing

        End Sub


        ''' <summary>
        ''' Always True, so the plugin is loaded again on the next startup.
        ''' </summary>
        Public Overrides ReadOnly Property ReloadOnNextStartup() As Boolean
            Get
                Return True
            End Get
        End Property


#Region " Saving and loading "

        ''' <summary>
        ''' Rebuilds ProxyRestoreString before SaveSettings, so the saved settings hold the proxy's
        ''' current rights. On the admin side it also stores the permission sets and the last shell
        ''' commands.
        ''' </summary>
        Private Sub SoftPlug_BeforeConfigSave() Handles SoftPlug.BeforeConfigSave
            'Save proxy restore string
            If MyProxy IsNot Nothing Then
                Dim ListRights() As InternetAccessInfo = Me.MyProxy.GetRightList
                Dim strlist As String = ""
                For Each list As InternetAccessInfo In ListRights
                    strlist += list.RemoteHost & "°|#" & list.ToString & "°|~"
                Next
                ProxyRestoreString = strlist
            Else
                ProxyRestoreString = ""
            End If
            SaveSettings()

            If SoftPlug.IsAdminSoftware Then
                ' With zero sets this declares Infos(-1), which is an empty array in VB, and the
                ' loop does not run.
                Dim Infos(RightSets.Count - 1) As String
                Dim counter As Integer
                For Each r As RightSet In RightSets
                    Infos(counter) = r.ToString
                    counter += 1
                Next

                ' Nothing is written when there are no sets, so an empty collection leaves the
                ' previously stored "Users" value as it was.
                If counter > 0 Then
                    ' The sets are joined by the separator and stored as UTF-16 bytes. For
                    ' example, two sets whose text is A and B are stored as A, then the separator,
                    ' then B.
                    Dim FinalInfo As String = Join(Infos, "/[]zuiopü+")
                    SoftPlug.SaveIntoConfig(Name, "Users", System.Text.Encoding.Unicode.GetBytes(FinalInfo))
                End If
            End If


            If Not Me.RemoteExecuterPanel Is Nothing Then
                ' Every item is written followed by a CRLF, including the last one. Nothing is
                ' saved when the list is empty.
                If Me.RemoteExecuterPanel.ComboBox1.Items.Count > 0 Then
                    Dim CmdString As String = ""
                    For Each o As Object In Me.RemoteExecuterPanel.ComboBox1.Items
                        CmdString &= o.ToString & vbCrLf
                    Next
                    SoftPlug.SaveIntoConfig(Name, "LastExecutedShellCommands", System.Text.Encoding.Unicode.GetBytes(CmdString))
                End If
            End If
        End Sub

#End Region


#Region " Teacher Plugin "
        ''' <summary>
        ''' Runs only on the client side: the admin software returns at once. When the teacher
        ''' becomes available, it requests the default user and the current user from the teacher
        ''' endpoint and then pushes the internet rights to the proxy. When the teacher becomes
        ''' unavailable, nothing happens.
        ''' </summary>
        Private Sub BasePlug_TeacherAvailable(ByVal IsAvailable As Boolean, ByVal Teacher As System.Net.IPEndPoint) Handles BasePlug.TeacherAvailable

            If SoftPlug.IsAdminSoftware Then Exit Sub
            'The commsever has connected with the teacher!
            'Request default user
            If IsAvailable Then
                Dim cmd As CommNetworking.Command = CommNetworking.Command.FromData("GetDefaultUser", "", Name, True)
                SendSomething(cmd, Teacher)

                'Request current user logged in
                SendSomething(GetCurrentUserCommand(), Teacher)

                'SendInternetSettings to proxy
                SendInternetRightsToProxy()
            End If
        End Sub

#End Region

        ''' <summary>
        ''' Shows the rights editor as the main form and offers setting permissions as a related
        ''' task. The group editor is added too when the group plugin is loaded.
        ''' </summary>
        Public Sub ShowRightsEditor() Handles EditPermissions.Execute
            SoftPlug.AddContent(SoftPlugin.ContentTypeEnum.MainForm, MyForm)
            CommandList.ClearRelatedTasks()
            CommandList.AddRelatedTask(Me.LogonUserCmd)

            If Not CommGroup Is Nothing Then
                CommandList.AddRelatedTask(CommGroup.GroupEditorCommand)
            End If

            CommandList.RefreshRelatedTaskList()
        End Sub

        Private Sub EditPermissions_ExecuteAfterDrag(ByVal SelPCs As Extensions.Collections.List) Handles EditPermissions.ExecuteAfterDrag
            ShowRightsEditor()
        End Sub

        ''' <summary>
        ''' Always removes the group's own rights field. The dialog result decides whether the
        ''' members' fields are removed as well. Every member is refreshed on the remote side in
        ''' either case.
        ''' </summary>
        Private Sub UnSetGroupTask_GroupTaskClicked(ByVal SelectedGroups() As CommGroupPlugin.Group) Handles UnSetGroupTask.GroupTaskClicked
            If SelectedGroups.Length > 0 Then
                ' True when the user answers Yes, and only then are the members' individual rights
                ' removed.
                Dim UntouchMember As Boolean = MsgBox("Sollen die individuellen Berechtigungen der Mitglieder ebenfalls zurückgesetzt werden?" & ControlChars.NewLine & ControlChars.NewLine & "Wenn Sie ""Ja"" wählen werden die Berechtigungen der Mitglieder ebenfalls zurückgesetzt. " & ControlChars.NewLine & "Wenn Sie hingegen ""Nein"" klicken, werden die Berechtigungen des Mitglied nicht verändert und bleiben gesetzt, falls sie gesetzt wurden. Wenn die Berechtigungen des Mitglieds hingegen nicht gesetzt sind, werden die Berechtigungen in jedem Fall zurückgesetzt.", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Mitglieder überschreiben") = MsgBoxResult.Yes

                For Each group As Group In SelectedGroups
                    group.ExtraData.RemoveField(Name, "RightsData")

                    For Each Member As Group.Member In group.Members.Values
                        If UntouchMember Then
                            Member.ExtraData.RemoveField(Name, "RightsData")
                        End If
                        ' Runs for every member, whether or not its own field was touched, because
                        ' removing the group's field changes what the member inherits.
                        Me.CommGroup.RefreshMemberOnRemote(Member)
                    Next
                Next
            End If
        End Sub

        ''' <summary>
        ''' Removes each selected member's rights field and pushes the change at once.
        ''' </summary>
        Private Sub UnSetMemberTask_MemberTaskClicked(ByVal SelectedMembers() As Group.Member) Handles UnSetMemberTask.MemberTaskClicked
            For Each Member As CommGroupPlugin.Group.Member In SelectedMembers
                Member.ExtraData.RemoveField(Name, "RightsData")
                Me.CommGroup.RefreshMemberOnRemote(Member)
            Next
        End Sub

        ''' <summary>
        ''' Loads the first selected group's stored rights as the dialog's starting choice. After
        ''' OK, it writes the same result to every selected group and refreshes all of their
        ''' members.
        ''' </summary>
        Private Sub SetForGroupTask_GroupTaskClicked(ByVal SelectedGroups() As CommGroupPlugin.Group) Handles SetForGroupTask.GroupTaskClicked
            If SelectedGroups.Length = 0 Then Exit Sub

            Dim firstgroup As CommGroupPlugin.Group = SelectedGroups(0)
            ' Stays Nothing when the first group has no rights field.
            Dim RightData() As Byte
            If firstgroup.ExtraData.ContainsField(Name, "RightsData") Then
                RightData = firstgroup.ExtraData.ReadField(Name, "RightsData")
            End If

            Dim OriginalUser As RightSet
            ' OrElse keeps the Length check from running on Nothing. The three-byte sequence 255,
            ' 0, 255 is handled the same as no data.
            If RightData Is Nothing OrElse (RightData.Length = 3 AndAlso RightData(0) = 255 AndAlso RightData(1) = 0 AndAlso RightData(2) = 255) Then
                OriginalUser = Nothing
            Else
                ' Decodes UTF-16 text, the reverse of the GetBytes(ToString) used when the field
                ' is written below.
                OriginalUser = RightSet.FromString(System.Text.Encoding.Unicode.GetString(RightData))
            End If

            Dim UserDialog As New UserChoose(Me, OriginalUser)
            If UserDialog.ShowDialog = DialogResult.OK Then
                ' Shows only a tip when the chosen set uses a general, pupil or teacher folder but
                ' no root folder is set. The assignment still goes ahead.
                If RootFolder = "" AndAlso (UserDialog.SelectedUser.FolderAccessRights.HasGeneralFolder OrElse UserDialog.SelectedUser.FolderAccessRights.HasPupilFolder OrElse UserDialog.SelectedUser.FolderAccessRights.HasTeacherFolder) Then
                    SoftPlug.ShowTipBalloon("Ordnerfreigabe nicht konfiguriert ", "Die Ordnerfreigabe ist nicht konfiguriert. Deshalb wird diese auf den Client- Computern nicht verfügbar sein." & ControlChars.NewLine & ControlChars.NewLine & "Richten Sie die Ordnerfreigabe im Menü ""Extras"", ""Optionen..."" unter ""Internet- und Ordnereinstellungen"" ein.", IconConstants.Info, False)
                End If
                ' This warning does not depend on the chosen set; it appears whenever no proxy
                ' computer is configured.
                If ProxyComputer = "" Then
                    SoftPlug.ShowTipBalloon("Internetfreigabe nicht konfiguriert ", "Die Internetfreigabe ist nicht konfiguriert. Deshalb können auf den Client- Computern keine Internet- Zugriffsrechte gesetzt werden und der Internetzugriff bleibt ungeschützt." & ControlChars.NewLine & ControlChars.NewLine & "Richten Sie die Internetfreigabe im Menü ""Extras"", ""Optionen..."" unter ""Internet- und Ordnereinstellungen"" ein.", IconConstants.Info, False)
                End If

                ' Three cases. Without reset and with a chosen user, that user's text is stored.
                ' With reset checked, DefaultUser's text is stored even if a user was also chosen.
                ' Otherwise the data is Nothing, and the field is removed from each group.
                If Not UserDialog.chkReset.Checked AndAlso Not UserDialog.SelectedUser Is Nothing Then
                    RightData = System.Text.Encoding.Unicode.GetBytes(UserDialog.SelectedUser.ToString)
                ElseIf UserDialog.chkReset.Checked Then
                    RightData = System.Text.Encoding.Unicode.GetBytes(DefaultUser.ToString)
                Else
                    RightData = Nothing
                End If

                ' Yes removes each member's own rights field, so the members take the group's
                ' rights. No leaves members that have their own rights unchanged.
                Dim OverwriteIdividualRights As Boolean = MsgBox("Sollen die individuellen Berechtigungen der Mitglieder mit denen der Gruppe überschrieben werden?" & ControlChars.NewLine & ControlChars.NewLine & "Wenn Sie ""Ja"" wählen werden die Berechtigungen der Mitglieder überschrieben, wenn die Berechtigungen für das Mitglied individuell gesetzt wurden. " & ControlChars.NewLine & "Wenn Sie hingegen ""Nein"" klicken, werden die Berechtigungen des Mitglied genommen, falls sie gesetzt sind. Wenn die Berechtigungen des Mitglieds hingegen nicht gesetzt sind, werden die Berechtigungen der Gruppe genommen.", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Mitglieder überschreiben") = MsgBoxResult.Yes

                For Each group As CommGroupPlugin.Group In SelectedGroups
                    If Not RightData Is Nothing Then
                        group.ExtraData.AddField(Name, "RightsData", RightData)
                    Else
                        group.ExtraData.RemoveField(Name, "RightsData")
                    End If

                    For Each Member As Group.Member In group.Members.Values
                        If OverwriteIdividualRights Then
                            Member.ExtraData.RemoveField(Name, "RightsData")
                        End If
                        ' Every member is refreshed on the remote side, so their computers pick up
                        ' the group's new value.
                        Me.CommGroup.RefreshMemberOnRemote(Member)
                    Next
                Next
            End If
        End Sub

    End Class
End Namespace
