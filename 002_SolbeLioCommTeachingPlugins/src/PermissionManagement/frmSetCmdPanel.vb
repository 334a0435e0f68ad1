' A docked panel lists the plugin's permission sets and applies the chosen set to the computers
' selected in the room view. The constructor and RefreshList fill the list from Myc.RightSets, and
' Button1_Click reads the chosen set back from the item's Tag. Button1_Click checks the selection
' and shows non-blocking warnings for each computer and for missing folder or internet sharing. It
' then calls SetRights, rebuilds the related-task list and sets the hosting form's DialogResult. A
' double-click goes through the same path.
Imports SolbeLio.CommTeaching.Engine.Networking
Imports SolbeLio.CommTeaching.Extensions.Collections
Imports SolbeLio.CommTeaching.Extensions.Win32Api
Imports SolbeLio.CommTeaching.Plugins.SoftWare.GUI
Namespace PermissionManagement
Friend Class frmSetCmdPanel
    Inherits Docking.DockChild


    ''' <summary>
    ''' The plugin passed to the constructor supplies the permission sets, the selected computers,
    ''' the optional group plugin and the command list that this panel updates.
    ''' </summary>
    Private Myc As PermissionManagementPlugin

    Sub New(ByVal Mycs As PermissionManagementPlugin)
        MyBase.New()
        InitializeComponent()
        Myc = Mycs
        Dim Ras As RightSet
        For Each Ras In Myc.RightSets
            ' Each item keeps its RightSet in Tag so Button1_Click can recover the set without
            ' looking it up by name.
            ListView1.Items.Add(Ras.Name).Tag = Ras
        Next

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If ListView1.SelectedItems.Count = 0 Then
            MsgBox("Sie müssen eine Berechtigung markieren, um sie auf einen Computer zu übertragen.", MsgBoxStyle.Critical, "Keine Auswahl")
            Return


        End If
        ' If several items are selected, only the first one's set is applied.
        Dim R As RightSet = CType(ListView1.SelectedItems(0).Tag, RightSet)

        Dim Cs As List = Myc.Roomview.GetSelectedCommSockets
        Dim Cso As CommNetworking.CommSocket
        For Each Cso In Cs.Values
            ' The warnings in this loop are informational only: nothing exits the loop or the
            ' method, so every selected computer still gets the set.
            If Not Myc.BasePlug.ComputerLoggedOn(CType(Cso, CommTeaching.Engine.Networking.CommNetworking.CommSocket)) Then
                MsgBox("Auf dem Computer """ & CType(Cso, CommTeaching.Engine.Networking.CommNetworking.CommSocket).OwnKey _
                & """ ist kein Benutzer angemeldet. Die Berechtigungen werden erst übernommen, wenn ein Benutzer sich angemeldet hat. Trotzdem werden die Berechtigungen aber übertragen, sie haben nur nicht sofort einen Effekt.")
            End If
            If Myc.CommGroup IsNot Nothing Then
                Dim G As CommTeaching.Plugins.CommGroup.CommGroupPlugin.Group.Member = Myc.CommGroup.GetMemberForComputer(CType(Cso, CommTeaching.Engine.Networking.CommNetworking.CommSocket))
                If G IsNot Nothing Then


                    ' A RightsData field under this plugin's Name on the course member or on its
                    ' parent group marks course-specific rights, and the message says the new set
                    ' only takes effect after the course ends.
                    If G.ExtraData.ContainsField(Myc.Name, "RightsData") OrElse G.Parent.ExtraData.ContainsField(Myc.Name, "RightsData") Then
                        MsgBox("Auf dem Computer """ & CType(Cso, CommTeaching.Engine.Networking.CommNetworking.CommSocket).OwnKey _
                        & """ ist ein Kurs gestartet und speziell für diesen Kurs wurden Berechtigungen gesetzt. Deshalb wird diese Berechtigung erst übernommen, sobald der Kurs beendet wurde.", MsgBoxStyle.Information, "Berechtigung bereits durch Gruppe/Mitglied gesetzt")

                    End If


                End If
            End If
        Next

        ' This check comes after the loop, which does nothing for an empty selection, so this
        ' message is the first one the user sees in that case.
        If Cs.Count = 0 Then
            MsgBox("Sie müssen mindestens einen Computer in der Raumansicht markieren, um die Berechtigungen zu übertragen.", MsgBoxStyle.Critical, "Keine Computer markiert")
            Exit Sub
        End If


        ' An empty RootFolder counts as unconfigured folder sharing. The balloon appears only if
        ' the set uses any of the four folder kinds, and it does not stop the transfer.
        If PermissionManagementPlugin.RootFolder = "" Then

            If R.FolderAccessRights.HasGroupFolder OrElse R.FolderAccessRights.HasGeneralFolder OrElse R.FolderAccessRights.HasPupilFolder OrElse R.FolderAccessRights.HasTeacherFolder Then


                Myc.SoftPlug.ShowTipBalloon("Ordnerfreigabe nicht konfiguriert", "Die Ordnerfreigabe ist nicht konfiguriert. Deshalb wird diese auf den Client- Computern nicht verfügbar sein." & vbNewLine & vbNewLine & "Richten Sie die Ordnerfreigabe im Menü ""Extras"", ""Optionen..."" unter ""Internet- und Ordnereinstellungen"" ein.", IconConstants.Exclamation, False)

            End If
        End If

        ' An empty ProxyComputer also only raises a balloon, and SetRights still runs.
        If Myc.ProxyComputer = "" Then
            Myc.SoftPlug.ShowTipBalloon("Internetfreigabe nicht konfiguriert", "Die Internetfreigabe ist nicht konfiguriert. Deshalb können auf den Client- Computern keine Internet- Zugriffsrechte gesetzt werden und der Internetzugriff bleibt ungeschützt." & vbNewLine & vbNewLine & "Richten Sie die Internetfreigabe im Menü ""Extras"", ""Optionen..."" unter ""Internet- und Ordnereinstellungen"" ein.", IconConstants.Exclamation, False)


        End If

        Myc.SetRights(Cs, R)

        ' The related tasks are rebuilt from scratch: the reset and edit commands are always
        ' added, and the group editor only when the group plugin is present.
        Myc.CommandList.ClearRelatedTasks()
        Myc.CommandList.AddRelatedTask(Myc.ResetUserCmd)
        Myc.CommandList.AddRelatedTask(Myc.EditPermissions)
        If Myc.CommGroup IsNot Nothing Then
            Myc.CommandList.AddRelatedTask(Myc.CommGroup.GroupEditorCommand)
        End If
        Myc.CommandList.RefreshRelatedTaskList()
        ' Setting DialogResult to OK on the form that hosts this panel reports success; for a
        ' modally shown form, this also closes it.
        Me.MainForm.FindForm().DialogResult = DialogResult.OK
    End Sub
    Public Sub RefreshList()
        ' BeginUpdate and EndUpdate keep the list from redrawing while items are cleared and added
        ' again.
        ListView1.BeginUpdate()

        ListView1.Items.Clear()

        Dim Ras As RightSet
        For Each Ras In Myc.RightSets
            ListView1.Items.Add(Ras.Name, 0).Tag = Ras
        Next
        ListView1.EndUpdate()

    End Sub
    Private Sub HelpControl1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpControl1.Click
        If Myc.HelpPlug Is Nothing Then
            MsgBox("Die Hilfe ist nicht verfügbar, bitte wenden Sie sich an Ihren Administrator oder fügen Sie das Hilfe- Plugin mit dem Pluginmanager unter ""Extras"", ""Optionen..."" unter ""Plugins"" ein.", MsgBoxStyle.Critical, "Hilfe nicht verfügbar")
        Else
            Myc.HelpPlug.ShowContent(Myc.SetSets)
        End If


    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        ' The guard avoids Button1_Click's no-selection error box when nothing is selected.
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Button1_Click(Button1, System.EventArgs.Empty)
    End Sub
End Class
End Namespace
