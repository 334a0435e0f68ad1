' Lets an administrator assign rights sets to group members and lock or unlock their computers. A
' chosen RightSet is stored as UTF-16 text in each member's ExtraData, under the plugin's Name and
' the field "RightsData", and pushed to the remote side. When a member logs on locally, that field
' or its parent's is read back and used for the logon, falling back to ComputerUser and then
' DefaultUser. The lock and unlock handlers collect one socket per logged-on member and send it
' the matching command. Other handlers check Roomview selections before a command runs, remove a
' disconnected computer's key from the rights sets, and open help pages.
Imports System.Text
Imports System.Net.Sockets

Imports SolbeLio.CommTeaching.Engine
Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking
Imports SolbeLio.CommTeaching.PluginIFace
Imports SolbeLio.CommTeaching.Plugins.CommBase
Imports SolbeLio.CommTeaching.Plugins.CommBase.BasePlugin
Imports SolbeLio.CommTeaching.Plugins.CommBase.PluginPrototypes
Imports SolbeLio.CommTeaching.Plugins.CommandList
Imports SolbeLio.CommTeaching.Plugins.CommandList.CommandListPlugin
Imports SolbeLio.CommTeaching.Plugins.CommGroup
Imports SolbeLio.CommTeaching.Plugins.CommGroup.CommGroupPlugin
Imports SolbeLio.CommTeaching.Plugins.Help
Imports SolbeLio.CommTeaching.Plugins.Roomview.RoomviewPlugin
Imports SolbeLio.CommTeaching.Plugins.Roomview
Imports SolbeLio.CommTeaching.Plugins.SoftWare
Imports SolbeLio.CommTeaching.Plugins.SoftWare.GUI
Imports SolbeLio.CommTeaching.Plugins.Permissions


Imports SolbeLio.CommTeaching.Plugins.Permissions.RightSets
Imports SolbeLio.CommTeaching.Plugins.StandardCommands

Imports SolbeLio.MagicLibrary.Extensions.ArrayEx
Imports SolbeLio.MagicLibrary.Extensions.IO.File

Namespace PermissionManagement
Partial Public NotInheritable Class PermissionManagementPlugin
    Inherits CommPluginPrototype


#Region " Public Variables "
    'Der Stammordner für die Rechte und Daten
    'Schlüssel zum UPNP- Proxy- Computer
    'Der jetzt aktive Benutzer

#End Region


#Region " Private Variables "
    ''' <summary>
    ''' Rights set of the computer itself. Local logon and logoff use it when no group rights apply,
    ''' before falling back to DefaultUser.
    ''' </summary>
    Private ComputerUser As RightSet
    'Das Hilfe- Plugin
    Friend HelpPlug As HelpPlugin
    ''' <summary>
    ''' Help page for the start, stop and command-line program commands, opened by
    ''' ShowProgramLauncherHelp.
    ''' </summary>
    Friend UseProgramLauncher As HelpContent
    ''' <summary>
    ''' LockComputerHelp serves both the lock and the unlock command, CreateSets serves
    ''' EditPermissions, and SetSets serves the reset and logon user commands.
    ''' </summary>
    Friend LockComputerHelp, CreateSets, SetSets As HelpContent
    ''' <summary>
    ''' Opened by the file-view command's help handler.
    ''' </summary>
    Private ViewFiles As HelpContent

#End Region



#Region " Funktion zum Setzen bestimmter Benutzerrechte "
    'Beim einfachen Anmelden der Standartbenutzer "NoUser" angenommen, um dessen Rechte es
    ' bei normaler Tätigkeit geht.
    'Als Administrator (ComputerLoggedOnEvent) den gewünschten Cientbenutzer auswählen
    'OK drücken => "Rechte ändern" Ereignis
    Private Sub SetForMemberTask_MemberTaskClicked(ByVal SelectedMembers() As Group.Member) Handles SetForMemberTask.MemberTaskClicked
        ' Nothing to configure without a selection, and the rest reads SelectedMembers(0), which
        ' an empty array could not supply.
        If SelectedMembers.Length = 0 Then Return

        Dim UserChooseWindow As UserChoose
        Dim UserNow As RightSet

        Dim UserData() As Byte
        ' The dialog is prefilled only from the first selected member, or from its parent group
        ' when that member has no field of its own. The data of the other selected members is not
        ' read.
        If SelectedMembers(0).ExtraData.ContainsField(Name, "RightsData") = True Then
            UserData = SelectedMembers(0).ExtraData.ReadField(Name, "RightsData")
        ElseIf SelectedMembers(0).Parent.ExtraData.ContainsField(Name, "RightsData") = True Then
            UserData = SelectedMembers(0).Parent.ExtraData.ReadField(Name, "RightsData")
        Else
            UserData = Nothing
        End If
        If UserData Is Nothing = False Then
            ' The three bytes 255, 0, 255 are handled as a marker and open the dialog with no user
            ' selected. Any other content is decoded as the UTF-16 text of a RightSet. A member
            ' holding the marker does not fall through to its parent's data here, unlike in the
            ' logon handler.
            If UserData.Length = 3 AndAlso UserData(0) = 255 AndAlso UserData(1) = 0 AndAlso UserData(2) = 255 Then
                UserNow = Nothing
            Else
                UserNow = RightSet.FromString(System.Text.Encoding.Unicode.GetString(UserData))
            End If
        Else
            UserNow = Nothing
        End If

        UserChooseWindow = New UserChoose(Me, UserNow)

        ' Only OK applies changes. Closing the dialog any other way leaves every member's
        ' ExtraData as it was.
        If UserChooseWindow.ShowDialog() = DialogResult.OK Then
            'Überprüfen, ob eine sinnvolle Ordnerfreigabe eingestellt ist
            If RootFolder = "" AndAlso UserChooseWindow.SelectedUser Is Nothing = False AndAlso _
               (UserChooseWindow.SelectedUser.FolderAccessRights.HasGeneralFolder OrElse _
                UserChooseWindow.SelectedUser.FolderAccessRights.HasPupilFolder OrElse _
                UserChooseWindow.SelectedUser.FolderAccessRights.HasTeacherFolder) Then
                Me.SoftPlug.ShowTipBalloon("Ordnerfreigabe nicht konfiguriert ", "Die Ordnerfreigabe ist nicht konfiguriert. Deshalb wird " & _
                                      "diese auf den Client- Computern nicht verfügbar sein." & vbCrLf & vbCrLf & _
                                      "Richten Sie die Ordnerfreigabe im Menü ""Extras"", ""Optionen...""" & _
                                      " unter ""Internet- und Ordnereinstellungen"" ein.", _
                                      IconConstants.Warning, False)
            End If
            ' Like the folder warning above, this balloon only informs and does not stop the
            ' assignment. It appears on every confirmed dialog while ProxyComputer is empty.
            If ProxyComputer = "" Then
                Me.SoftPlug.ShowTipBalloon("Internetfreigabe nicht konfiguriert ", "Die Internetfreigabe ist nicht konfiguriert. " & _
                                      "Deshalb können auf den Client- Computern keine " & _
                                      "Internet- Zugriffsrechte gesetzt werden und der Internetzugriff bleibt ungeschützt." & _
                                      vbCrLf & vbCrLf & _
                                      "Richten Sie die Internetfreigabe im Menü ""Extras"", ""Optionen..."" unter " & _
                                      """Internet- und Ordnereinstellungen"" ein.", _
                                      IconConstants.Warning, False)
            End If
            ' There are three outcomes. If reset is checked, DefaultUser is stored regardless of
            ' the selection. If it is unchecked and a user is chosen, that user is stored. If it
            ' is unchecked and no user is chosen, UserData becomes Nothing, so the field is
            ' removed below and at logon the member falls back to its parent's field or to the
            ' local sets.
            If UserChooseWindow.chkReset.Checked = False AndAlso UserChooseWindow.SelectedUser Is Nothing = False Then
                UserData = System.Text.Encoding.Unicode.GetBytes(UserChooseWindow.SelectedUser.ToString)
            ElseIf UserChooseWindow.chkReset.Checked = True Then
                UserData = System.Text.Encoding.Unicode.GetBytes(DefaultUser.ToString)
            Else
                UserData = Nothing
            End If
            'Nachricht an alle ausgewählten Computer senden
            Dim CurMember As Group.Member
            ' Every selected member receives the same bytes. Each change is pushed with
            ' RefreshMemberOnRemote right after it is written, so the members are updated one at a
            ' time.
            For Each CurMember In SelectedMembers
                If UserData Is Nothing = False Then
                    CurMember.ExtraData.AddField(Name, "RightsData", UserData)
                Else
                    CurMember.ExtraData.RemoveField(Name, "RightsData")
                End If
                CommGroup.RefreshMemberOnRemote(CurMember)
            Next
        End If
    End Sub
#End Region

#Region " Events for changing the logged on user of the system "
    'Diese Event wird ausgelöst, wenn sich ein Gruppenmitglied lokal anmeldet.
    Private Sub CommGroup_LocalLogon(ByVal member As Group.Member) Handles CommGroup.LocalLogon, CommGroup.LocalReLogon
        ' Member data wins over parent data, except that a member holding the 255, 0, 255 marker
        ' is redirected to its parent's field when the parent has one. For example, a member
        ' marker plus a parent rights text gives the parent's rights. A member marker with no
        ' parent field keeps the marker, which the check below then clears.
        Dim RightsData() As Byte
        If member.ExtraData.ContainsField(Name, "RightsData") = True Then
            RightsData = member.ExtraData.ReadField(Name, "RightsData")
            If RightsData.Length = 3 AndAlso _
               RightsData(0) = 255 AndAlso _
               RightsData(1) = 0 AndAlso _
               RightsData(2) = 255 AndAlso _
               Not (member.Parent Is Nothing) AndAlso _
               member.Parent.ExtraData.ContainsField(Name, "RightsData") = True Then
                RightsData = member.Parent.ExtraData.ReadField(Name, "RightsData")
            End If
        ElseIf Not (member.Parent Is Nothing) AndAlso _
            member.Parent.ExtraData.ContainsField(Name, "RightsData") = True Then
            RightsData = member.Parent.ExtraData.ReadField(Name, "RightsData")
        Else
            'Keine gültigen Rechte gefunden
        End If
        ' Clears a marker that is still present, for instance one read from the parent or kept
        ' because the parent has no field, so that a marker is never decoded as rights text.
        If RightsData Is Nothing = False AndAlso RightsData.Length = 3 AndAlso _
           RightsData(0) = 255 AndAlso RightsData(1) = 0 AndAlso RightsData(2) = 255 Then RightsData = Nothing
        ' Priority is group-assigned rights, then ComputerUser, then DefaultUser. GroupUser is
        ' reset to Nothing in the fallback, which tells the logoff handler that no group rights
        ' are active.
        If RightsData Is Nothing = False Then
            'Die Gruppe hat dem Computer neue Rechte zugewiesen => Mit den neuen Rechten am Client anmelden
            GroupUser = RightSet.FromString(System.Text.Encoding.Unicode.GetString(RightsData))
            LogonLocalComplete(GroupUser)
        Else
            GroupUser = Nothing
            If Not (ComputerUser Is Nothing) Then
                LogonLocalComplete(ComputerUser)
            Else
                LogonLocalComplete(DefaultUser)
            End If
        End If
        ' Runs after every branch, once the chosen set has been passed to LogonLocalComplete.
        CheckCurrentLogon()
    End Sub

    'Diese Event wird ausgelöst, wenn sich ein Gruppenmitglied lokal abmeldet.
    Private Sub CommGroup_LocalLogoff() Handles CommGroup.LocalLogoff
        CurrentUser.MemberLogoff()
        ' The user is only switched back when group rights were active. Otherwise the logon
        ' handler has already applied ComputerUser or DefaultUser, and nothing is reapplied. Here
        ' DefaultUser is checked for Nothing, unlike in the logon handler.
        If Not (GroupUser Is Nothing) Then
            GroupUser = Nothing
            If Not (ComputerUser Is Nothing) Then
                LogonLocalComplete(ComputerUser)
            ElseIf Not (DefaultUser Is Nothing) Then
                LogonLocalComplete(DefaultUser)
            End If
        End If
    End Sub
#End Region
#Region " Funktionen zum Sperren/Freigeben eines Computers "
    'Das Event wird ausgelöst, um zu prüfen ob die Sperrtaste benutzt werden kann.
    Private Sub LockComputerCmd_SelectionChanged(ByRef Cancel As Boolean) Handles LockComputerCmd.SelectionChanged
        Dim TmpSock As CommSocket
        'Zuerst überprüfen ob ein C&C- Computer ausgewählt wurde.
        Dim TmpSocket As SolbeLio.CommTeaching.Extensions.Collections.List = Roomview.GetSelectedCommSockets
        ' The lock command is cancelled unless at least one connected computer is selected and
        ' each selected computer has a user logged on. The first computer without a user ends the
        ' check with a message.
        If TmpSocket.Count = 0 Then
            MsgBox("Sie haben keinen verbundenen Computer in der Raumansicht ausgewählt. " & _
                    "Um einen Computer zu sperren müssen Sie zunächst einen in der Raumansicht auswählen.", _
                    MsgBoxStyle.Exclamation, "Kein verbundener Computer ausgewählt")
            Cancel = True
        Else
            For Each TmpSock In TmpSocket.Values
                If BasePlug.ComputerLoggedOn(TmpSock) = False Then
                    MsgBox("Auf dem Computer " & TmpSock.OwnKey & " ist kein Benutzer angemeldet. Deshalb kann der Computer nicht gesperrt werden.", _
                            MsgBoxStyle.Exclamation, "Kein Benutzer angemeldet")
                    Cancel = True
                    Exit Sub
                End If
            Next
            'Bisherige Aufgaben abwählen
            Me.CommandList.ClearRelatedTasks()
            'Computer freigeben als mögliche Aufgabe beim Computer
            Me.CommandList.AddRelatedTask(UnLockComputerCmd)
            ' The related task list is cleared first, so tasks from an earlier selection do not
            ' remain. Unlock is always offered, and the power command from StandardCommands is
            ' added only when that plugin is registered.
            If PluginInterface.Contains(StandardCommands.StandardCommands.DefaultName) = True Then
                Dim StanCmd As StandardCommands.StandardCommands = CType(PluginInterface.GetPlugin(StandardCommands.StandardCommands.DefaultName), StandardCommands.StandardCommands)
                'Computer ausschalten als mögliche Aufgabe beim Computer
                CommandList.AddRelatedTask(StanCmd.SetPower)
                StanCmd = Nothing
            End If
            'Die Sortierung der Aufgaben und den Inhalt der Aufgaben- Box aktualisieren
            CommandList.RefreshRelatedTaskList()
        End If
    End Sub

    'Das Event wird ausgelöst, um den ausgewählten Gruppencomputern die Sperr- Order zu senden.
    Private Sub LockGroupTask_GroupTaskClicked(ByVal SelectedGroups() As Group) Handles LockGroupTask.GroupTaskClicked
        Dim AddedCount As Integer
        Dim CurGroup As Integer
        Dim CurCmdSocket As CommSocket
        Dim CurMember As Group.Member
        Dim CmdSocks As New CommSocketList

        ' Collects one socket per computer. Only members logged on at exactly one computer are
        ' taken, and OwnKey removes duplicates. A member found in two selected groups, or two
        ' members on the same computer, therefore gets a single lock command. Members with no
        ' computer or with several computers are skipped.
        For CurGroup = 0 To SelectedGroups.Length - 1
            For Each CurMember In SelectedGroups(CurGroup).Members.Values
                If CurMember.ComputersLoadedOn.Count = 1 AndAlso _
                   CmdSocks.ContainsKey(CurMember.ComputersLoadedOn.GetByIndex(0).OwnKey) = False Then
                    CmdSocks.Add(CurMember.ComputersLoadedOn.GetByIndex(0), CurMember.ComputersLoadedOn.GetByIndex(0).OwnKey)
                End If
            Next
        Next

        ' Empty when no member of the selected groups is logged on at exactly one computer.
        If CmdSocks.Count = 0 Then
            MsgBox("Die Gruppe enthält keine Mitglied, welche zurzeit angemeldet sind. Deshalb werden die Computer nicht gesperrt.", _
                    MsgBoxStyle.Exclamation, "Keine Computer angemeldet")
            Exit Sub
        End If

        For Each CurCmdSocket In CmdSocks.Values
            ' Checked again for each socket, because a member can be loaded on a computer that has
            ' no Windows user. Such computers get a message instead of the command.
            If BasePlug.ComputerLoggedOn(CurCmdSocket) = True Then
                AddedCount = AddedCount + 1
                ' The command from GetLockCommand(True) is sent to the socket's standard remote
                ' endpoint under this plugin's name.
                CurCmdSocket.SendSomething(CType(GetLockCommand(True), CommTeachingSendableType), CurCmdSocket.StandardRemoteEndPoint, Name)
            Else
                MsgBox("Der Computer " & CurCmdSocket.OwnKey & " wird nicht gesperrt, " & _
                        "da kein Windows- Benutzer auf ihm angemeldet ist.", _
                        MsgBoxStyle.Information, "Kein Benutzer angemeldet")
            End If
        Next

        ' For example, three sockets with no Windows user produce three per-computer messages and
        ' then this summary.
        If AddedCount = 0 Then
            MsgBox("Sie haben keine verbundenen Computer mit angemeldetem Windows- Benutzer " & _
                    "in der Raumansicht ausgewählt.", MsgBoxStyle.Information, _
                    "Keine Computer gesperrt")
        End If
    End Sub

    'Das Event wird ausgelöst, um den ausgewählten Gruppenmitgliedern bzw. dessen
    ' an jetzt angemeldeten Computern die Sperr- Order zu senden.
    Private Sub LockMemberTask_MemberTaskClicked(ByVal SelectedMembers() As Group.Member) Handles LockMemberTask.MemberTaskClicked
        Dim AddedCount As Integer
        Dim CurCmdSocket As CommSocket
        Dim CurMember As Group.Member
        Dim CmdSocks As New CommSocketList

        ' Same collection and deduplication as the group handler, but over the selected members
        ' directly.
        For Each CurMember In SelectedMembers
            If CurMember.ComputersLoadedOn.Count = 1 AndAlso _
               CmdSocks.ContainsKey(CurMember.ComputersLoadedOn.GetByIndex(0).OwnKey) = False Then
                CmdSocks.Add(CurMember.ComputersLoadedOn.GetByIndex(0), CurMember.ComputersLoadedOn.GetByIndex(0).OwnKey)
            End If
        Next

        If CmdSocks.Count = 0 Then
            MsgBox("Sie haben keine Mitglieder ausgewählt, welche zurzeit angemeldet sind. Deshalb werden die Computer nicht gesperrt.", _
                    MsgBoxStyle.Exclamation, "Keine Computer angemeldet")
            Exit Sub
        End If

        For Each CurCmdSocket In CmdSocks.Values
            If BasePlug.ComputerLoggedOn(CurCmdSocket) = True Then
                AddedCount = AddedCount + 1
                CurCmdSocket.SendSomething(CType(GetLockCommand(True), CommTeachingSendableType), CurCmdSocket.StandardRemoteEndPoint, Name)
            Else
                MsgBox("Der Computer " & CurCmdSocket.OwnKey & " wird nicht gesperrt, " & _
                        "da kein Windows- Benutzer auf ihm angemeldet ist.", _
                        MsgBoxStyle.Information, "Kein Benutzer angemeldet")
            End If
        Next

        If AddedCount = 0 Then
            MsgBox("Sie haben keine verbundenen Computer mit angemeldetem Windows- Benutzer " & _
                    "in der Raumansicht ausgewählt.", MsgBoxStyle.Information, _
                    "Keine Computer gesperrt")
        End If
    End Sub

    'Das Event wird ausgelöst, um den ausgewählten Gruppencomputern die Freigabe- Order zu senden.
    Private Sub UnLockGroupTask_GroupTaskClicked(ByVal SelectedGroups() As Group) Handles UnLockGroupTask.GroupTaskClicked
        Dim AddedCount As Integer
        Dim CurGroup As Integer
        Dim CurCmdSocket As CommSocket
        Dim CurMember As Group.Member
        Dim CmdSocks As New CommSocketList

        ' Mirrors the group lock handler. Only the command sent, from GetUnLockCommand, and the
        ' wording of the messages differ.
        For CurGroup = 0 To SelectedGroups.Length - 1
            For Each CurMember In SelectedGroups(CurGroup).Members.Values
                If CurMember.ComputersLoadedOn.Count = 1 AndAlso _
                   CmdSocks.ContainsKey(CurMember.ComputersLoadedOn.GetByIndex(0).OwnKey) = False Then
                    CmdSocks.Add(CurMember.ComputersLoadedOn.GetByIndex(0), CurMember.ComputersLoadedOn.GetByIndex(0).OwnKey)
                End If
            Next
        Next

        If CmdSocks.Count = 0 Then
            MsgBox("Die Gruppe enthält keine Mitglied, welche zurzeit angemeldet sind. Deshalb werden die Computer nicht freigegeben.", _
                    MsgBoxStyle.Exclamation, "Keine Computer angemeldet")
            Exit Sub
        End If

        For Each CurCmdSocket In CmdSocks.Values
            ' A computer without a Windows user is skipped with a message, just as in the lock
            ' handlers.
            If BasePlug.ComputerLoggedOn(CurCmdSocket) = True Then
                AddedCount = AddedCount + 1
                CurCmdSocket.SendSomething(CType(GetUnLockCommand(), CommTeachingSendableType), CurCmdSocket.StandardRemoteEndPoint, Name)
            Else
                MsgBox("Der Computer " & CurCmdSocket.OwnKey & " wird nicht freigegeben, " & _
                        "da kein Windows- Benutzer auf ihm angemeldet ist.", _
                        MsgBoxStyle.Information, "Kein Benutzer angemeldet")
            End If
        Next

        If AddedCount = 0 Then
            MsgBox("Sie haben keine verbundenen Computer mit angemeldetem Windows- Benutzer " & _
                    "in der Raumansicht ausgewählt.", MsgBoxStyle.Information, _
                    "Keine Computer freigegeben")
        End If
    End Sub

    'Das Event wird ausgelöst, um den ausgewählten Gruppenmitgliedern bzw. dessen
    ' an jetzt angemeldeten Computern die Freigabe- Order zu senden.
    Private Sub UnLockMemberTask_MemberTaskClicked(ByVal SelectedMembers() As Group.Member) Handles UnLockMemberTask.MemberTaskClicked
        Dim AddedCount As Integer
        Dim CurCmdSocket As CommSocket
        Dim CurMember As Group.Member
        Dim CmdSocks As New CommSocketList

        ' Mirrors the member lock handler, sending the unlock command instead.
        For Each CurMember In SelectedMembers
            If CurMember.ComputersLoadedOn.Count = 1 AndAlso _
               CmdSocks.ContainsKey(CurMember.ComputersLoadedOn.GetByIndex(0).OwnKey) = False Then
                CmdSocks.Add(CurMember.ComputersLoadedOn.GetByIndex(0), CurMember.ComputersLoadedOn.GetByIndex(0).OwnKey)
            End If
        Next

        If CmdSocks.Count = 0 Then
            MsgBox("Sie haben keine Mitglieder ausgewählt, welche zurzeit angemeldet sind. Deshalb werden die Computer nicht freigegeben.", _
                    MsgBoxStyle.Exclamation, "Keine Computer angemeldet")
            Exit Sub
        End If

        For Each CurCmdSocket In CmdSocks.Values
            If BasePlug.ComputerLoggedOn(CurCmdSocket) = True Then
                AddedCount = AddedCount + 1
                CurCmdSocket.SendSomething(CType(GetUnLockCommand(), CommTeachingSendableType), CurCmdSocket.StandardRemoteEndPoint, Name)
            Else
                MsgBox("Der Computer " & CurCmdSocket.OwnKey & " wird nicht freigegeben, " & _
                        "da kein Windows- Benutzer auf ihm angemeldet ist.", _
                        MsgBoxStyle.Information, "Kein Benutzer angemeldet")
            End If
        Next

        ' Reached with zero when every collected socket failed the Windows-user check.
        If AddedCount = 0 Then
            MsgBox("Sie haben keine verbundenen Computer mit angemeldetem Windows- Benutzer " & _
                    "in der Raumansicht ausgewählt.", MsgBoxStyle.Information, _
                    "Keine Computer freigegeben")
        End If
    End Sub

#End Region

#Region " Functions for the Events in the BasePlugin "
    Private Sub BasePlug_ComputerStateChanged(ByVal PC As CommSocket, ByVal ChangeType As ComputerStateChangedEnumeration) Handles BasePlug.ComputerStateChanged
        ' Only the admin software tracks which computers each rights set is loaded on, and only
        ' disconnects are handled. The computer's OwnKey is removed from every set in RightSets
        ' and from DefaultUser, so no set keeps listing it. Other state changes are ignored.
        If SoftPlug.IsAdminSoftware = True AndAlso ChangeType = ComputerStateChangedEnumeration.ComputerDisconnected Then
            Dim Curset As RightSet
            For Each Curset In RightSets
                If Curset.ComputersLoadedOn.Contains(PC.OwnKey) = True Then
                    Curset.ComputersLoadedOn.Remove(PC.OwnKey)
                End If
            Next
            If DefaultUser.ComputersLoadedOn.Contains(PC.OwnKey) = True Then DefaultUser.ComputersLoadedOn.Remove(PC.OwnKey)
        End If
    End Sub
#End Region

#Region " Help Content "
    ''' <summary>
    ''' Each ShowHelp handler does nothing when HelpPlug is Nothing.
    ''' </summary>
    Private Sub EditPermissions_ShowHelp() Handles EditPermissions.ShowHelp
        If HelpPlug Is Nothing = False Then HelpPlug.ShowContent(CreateSets)
    End Sub
    Private Sub ResetUserCmd_ShowHelp() Handles ResetUserCmd.ShowHelp, LogonUserCmd.ShowHelp
        If HelpPlug Is Nothing = False Then HelpPlug.ShowContent(SetSets)
    End Sub
    Private Sub LockComputerCmd_ShowHelp() Handles LockComputerCmd.ShowHelp
        If HelpPlug Is Nothing = False Then HelpPlug.ShowContent(LockComputerHelp)
    End Sub

    Private Sub UnLockComputerCmd_ShowHelp() Handles UnLockComputerCmd.ShowHelp
        If HelpPlug Is Nothing = False Then HelpPlug.ShowContent(LockComputerHelp)
    End Sub
    ''' <summary>
    ''' Public, unlike the other help handlers, and shared by three program commands.
    ''' </summary>
    Public Sub ShowProgramLauncherHelp() Handles StartProgramCmd.ShowHelp, ExecuteCommandLineCmd.ShowHelp, StopProgramCmd.ShowHelp
        If HelpPlug Is Nothing = False Then HelpPlug.ShowContent(UseProgramLauncher)
    End Sub
    Private Sub CmdViewFile_ShowHelp() Handles CmdViewFile.ShowHelp
        If HelpPlug Is Nothing = False Then HelpPlug.ShowContent(ViewFiles)
    End Sub
    'Das Event wird ausgelöst, um zu prüfen ob der Programmstarter ausgeführt werden kann.
    Private Sub ExecuteCommandLineCmd_SelectionChanged(ByRef Cancel As Boolean) Handles ExecuteCommandLineCmd.SelectionChanged
        'Prüfen ob eine Verbindung zu einem Cient Computer vorhanden ist.
        If Roomview.GetSelectedComputers.Count = 0 Then
            ' Setting Cancel stops the command when nothing is selected in Roomview. Unlike the
            ' lock check, this one does not require a logged-on user.
            MsgBox("Sie haben keine verbundenen Computer in der Raumansicht ausgewählt. " & _
                    "Um ein Kommando auszuführen, müssen Sie mindestens einen verbundenen " & _
                    "Computer in der Raumansicht auswählen.", MsgBoxStyle.Exclamation, _
                    "Kein Computer ausgewählt")
            Cancel = True
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Delegate signatures for handlers that receive a locally applied rights set, a program change
    ''' reported by a socket, or a rights set change reported by a socket.
    ''' </summary>
    Public Delegate Sub LocalPolicyAppliedEventHandler(ByVal Policy As RightSet)
    Public Delegate Sub ProgramChangedEventHandler(ByVal SenderSocket As CommSocket, ByVal ProgName As String)
    Public Delegate Sub RightSetChangedEventHandler(ByVal SenderSocket As CommSocket, ByVal RightSet As RightSet)

End Class
End Namespace
