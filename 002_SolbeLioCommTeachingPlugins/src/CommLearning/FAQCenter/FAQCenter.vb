' Implements the teacher's FAQ/problem center form, which shows FAQTopic objects as rows of a
' TreeListView, edits them in side controls and lets the teacher react to a topic's author by chat
' or remote control. Each row's Tag holds its FAQTopic, and UpdateItem rebuilds the row's columns
' and icon from that tag. CurrentEdited and CurrentItem remember the last selected topic, and the
' next selection change writes the edit controls back into it. Every change to the topics is
' followed by Connection.UpdateFAQCenters(). The author's computers are looked up through the
' CommGroup plugin, and the Chat2 or RemoteControl plugin is fetched by its default name.
Imports SolbeLio.CommTeaching.Plugins.CommGroup.CommGroupPlugin
Imports SolbeLio.CommTeaching.Plugins.CommLearning.CommLearningPlugin
Imports SolbeLio.CommTeaching.Plugins.Chat2.Chat2Plugin
Imports SolbeLio.CommTeaching.Plugins.RemoteControl.RemoteControlPlugin
Imports SolbeLio.CommTeaching.Docking
Imports SolbeLio.CommTeaching.DataContainer.Communication.Protocol
Imports SolbeLio.CommTeaching.DataContainer.Communication.Computer
Imports SolbeLio.CommTeaching.GUIExtensions

Namespace CommLearning.FAQCenter
    Friend Class FAQCenter
        ''' <summary>
        ''' The owning plugin, used for UpdateFAQCenters, the CommGroup member lookup, the plugin
        ''' interface and the help plugin.
        ''' </summary>
        Private Connection As CommLearningPlugin

        ''' <summary>
        ''' InitializeComponent must run first so the designer controls exist before anything else
        ''' touches them.
        ''' </summary>
        Sub New(ByVal c As CommLearningPlugin)
            MyBase.New()

            ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
            InitializeComponent()

            Connection = c

        End Sub

        ''' <summary>
        ''' The topic currently loaded into the edit controls; FAQList_AfterSelect writes the
        ''' controls back into it when the selection moves away.
        ''' </summary>
        Private CurrentEdited As FAQTopic
        ''' <summary>
        ''' The row that shows CurrentEdited, refreshed with UpdateItem after a write-back and only
        ''' reassigned afterwards.
        ''' </summary>
        Private CurrentItem As TreeListViewItem
        ''' <summary>
        ''' Refreshes every row under the given collection, because UpdateItem recurses through all
        ''' descendants.
        ''' </summary>
        Public Sub CheckAllTexts(ByVal Items As TreeListViewItemCollection)
            Dim curitem As TreeListViewItem
            For Each curitem In Items

                UpdateItem(curitem)
            Next

        End Sub
        ''' <summary>
        ''' Works bottom-up: children are refreshed before the item itself, and rows whose Tag is
        ''' not a FAQTopic keep their text while their children are still refreshed.
        ''' </summary>
        Public Sub UpdateItem(ByVal Item As TreeListViewItem)
            Dim curitem As TreeListViewItem
            For Each curitem In Item.Items

                UpdateItem(curitem)
            Next
            If Not TypeOf Item.Tag Is FAQTopic Then
                Exit Sub
            End If
            Dim tps As FAQTopic = CType(Item.Tag, FAQTopic)
            ' Columns are cleared and rebuilt from the tag in the order author, category, date,
            ' status, description. For example, author "Lehrer" in group "-" shows as "Lehrer
            ' [-]". Line breaks are removed from the description so it fits one row.
            Item.SubItems.Clear()
            Item.Text = tps.Topic
            Item.SubItems.AddRange(New String() {tps.Author & " [" & tps.AuthorGroup & "]", tps.Category, tps.Date.ToString, tps.Status, tps.Text.Replace(vbCrLf, "")})
            ' Only rows deeper than level 1 get a status icon: 4 when completed, 2 otherwise.
            ' txtStatus_SelectedIndexChanged uses the same mapping.
            If TreeListView.GetLevelForItem(Item) > 1 Then

                If tps.Completed Then
                    FAQList.ChangeItemIcons(4, Item)
                Else
                    FAQList.ChangeItemIcons(2, Item)

                End If
            End If
        End Sub

        Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdReply.Click
            ' The dialog is told whether the current level is 1. New entries are authored as
            ' "Lehrer" with group "-", which are the values ItemIsOwn recognizes as the teacher's
            ' own.
            Dim ad As New AddTopic(FAQList.GetCurrentLevel = 1)
            If ad.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                If Not ad.NewName.Text = "" Then
                    ' Goes to the root when the current level is below 1 or the dialog checkbox is
                    ' ticked, otherwise under the selected row. The string array fills the row's
                    ' first columns and the FAQTopic becomes its Tag.
                    If FAQList.GetCurrentLevel < 1 OrElse ad.CheckBox1.Checked Then
                        ' Root entries use icon 0 and carry no category, date or status text in
                        ' the row.
                        FAQList.AddToRoot(New String() {ad.NewName.Text, "Lehrer [-]", "(Keine Kategorie)", "", "", ""}, New FAQTopic(ad.NewName.Text, False, "Lehrer", "-", "", Now, "", "", ""), 0)
                    Else
                        ' Child entries use icon 2 and start with status "Nicht angefangen", the
                        ' same icon UpdateItem gives an uncompleted topic.
                        FAQList.AddToCurrentItem(New String() {ad.NewName.Text, "Lehrer [-]", "(Keine Kategorie)", Now.ToString, "Nicht angefangen", ""}, New FAQTopic(ad.NewName.Text, False, "Lehrer", "-", "(Keine Kategorie)", Now, "", "", "Nicht angefangen"), 2)
                    End If
                    Connection.UpdateFAQCenters()
                Else
                    MsgBox("Sie haben keinen gültigen Namen angegeben.", MsgBoxStyle.Information, "Ungültiger Name")
                End If
            End If
        End Sub

        ''' <summary>
        ''' Opens a popup holding the chat and remote-control commands just below the button,
        ''' converting the button's bottom-left corner to screen coordinates.
        ''' </summary>
        Private Sub cmdReact_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdReact.Click
            Dim pm As Crownwood.Magic.Menus.PopupMenu = New Crownwood.Magic.Menus.PopupMenu
            pm.MenuCommands.Add(MnustartChat)
            pm.MenuCommands.Add(MnustartRC)
            pm.TrackPopup(cmdReact.PointToScreen(New System.Drawing.Point(0, cmdReact.Height)))
        End Sub
        ''' <summary>
        ''' Nothing counts as not own. Otherwise a topic is own only when it carries the author and
        ''' group written by the reply button.
        ''' </summary>
        Private Function ItemIsOwn(ByVal FAQTopic As FAQTopic) As Boolean
            Return Not FAQTopic Is Nothing AndAlso FAQTopic.Author = "Lehrer" AndAlso FAQTopic.AuthorGroup = "-"
        End Function
        ''' <summary>
        ''' Runs in two phases: first commit pending edits of the previously selected topic, then
        ''' load the new selection into the controls.
        ''' </summary>
        Private Sub FAQList_AfterSelect(ByVal sender As Object, ByVal e As System.EventArgs) Handles FAQList.SelectedIndexChanged

            If Not CurrentEdited Is Nothing Then
                ' Commits only when the selection is cleared or now points at a different topic,
                ' so reselecting the same topic writes nothing.
                If FAQList.SelectedItem Is Nothing OrElse Not CurrentEdited Is FAQList.SelectedItem.Tag Then
                    ' When all four fields are unchanged the write-back and the broadcast are
                    ' skipped.
                    If CurrentEdited.Category = cboCategory.Text AndAlso CurrentEdited.Status = txtStatus.Text AndAlso CurrentEdited.Text = txtDescription.Text AndAlso CurrentEdited.Reply = txtReply.Text Then

                    Else
                        CurrentEdited.Category = cboCategory.Text
                        CurrentEdited.Status = txtStatus.Text
                        CurrentEdited.Text = txtDescription.Text
                        CurrentEdited.Reply = txtReply.Text
                        ' Completion is derived solely from the status text being "Erledigt".
                        CurrentEdited.Completed = txtStatus.Text = "Erledigt"
                        ' The old row is refreshed before CurrentItem is reassigned below;
                        ' reversing this order would refresh the newly selected row instead.
                        UpdateItem(CurrentItem)
                        Connection.UpdateFAQCenters()
                    End If

                End If
            End If
            CurrentItem = FAQList.SelectedItem
            Dim tp As FAQTopic
            ' With no selection, tp stays Nothing and every edit control below is cleared.
            If Not CurrentItem Is Nothing Then
                tp = CType(CurrentItem.Tag, FAQTopic)

            End If
            ' From here on, the new topic is the one the next selection change will write back.
            CurrentEdited = tp

            cmdDelete.Enabled = FAQList.GetCurrentLevel > 0
            If tp Is Nothing Then
                txtReply.Text = ""
            Else
                txtReply.Text = tp.Reply
            End If
            ' Reply and status can only be edited at levels above 1, the same levels that get
            ' status icons.
            txtReply.Enabled = FAQList.GetCurrentLevel > 1
            If tp Is Nothing Then
                txtDescription.Text = ""
            Else
                txtDescription.Text = tp.Text
            End If
            ' The description can be edited only for the teacher's own topics; for other topics it
            ' stays readable but not editable.
            txtDescription.ReadOnly = Not ItemIsOwn(CurrentEdited)

            txtDescription.Enabled = True

            If tp Is Nothing Then
                txtInfo.Text = ""
            Else
                txtInfo.Text = """" & tp.Topic & """, erstellt von """ & tp.Author & """ [""" & tp.AuthorGroup & """] am " & tp.Date.ToString & " unter der Kategorie """ & tp.Category & """. Status: " & tp.Status
            End If
            txtStatus.Enabled = FAQList.GetCurrentLevel > 1
            If tp Is Nothing Then
                txtStatus.SelectedItem = Nothing
            Else
                txtStatus.SelectedItem = tp.Status
            End If

            ' Category can be edited whenever any row is selected.
            cboCategory.Enabled = Not CurrentItem Is Nothing
            If tp Is Nothing Then
                cboCategory.Text = ""
            Else
                cboCategory.Text = tp.Category
            End If
            cmdDelete.Enabled = Not CurrentItem Is Nothing
        End Sub

        Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
            If MsgBox("Dieser Vorgang lässt sich nicht rückgängig machen. Sind Sie sicher, dass Sie das betreffende Element entfernen möchten?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Element entfernen?") = MsgBoxResult.No Then
                Exit Sub
            End If
            ' Removal happens only after a Yes answer and is then broadcast to the other FAQ
            ' centers.
            FAQList.RemoveCurrent()

            Connection.UpdateFAQCenters()

        End Sub


        Private Sub MnustartChat_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnustartChat.Click

            ' Without a selected topic nothing happens. Otherwise only an empty author group is
            ' refused here. The teacher's own topics carry "-" and pass this test.
            If CurrentEdited Is Nothing Then Exit Sub
            If CurrentEdited.AuthorGroup = "" Then

                MsgBox("Sie können nicht auf eigene Beiträge reagieren.", MsgBoxStyle.Exclamation, "Reagieren nicht möglich")
                Exit Sub
            End If
            ' The member is looked up by group and author. A missing member, a member with no
            ' loaded computers, or any exception during lookup all end with the same offline
            ' message.
            Dim cg As SolbeLio.CommTeaching.Plugins.CommGroup.CommGroupPlugin.Group.Member
            Try

                cg = Connection.CommGroup.GetGroup(CurrentEdited.AuthorGroup).GetMember(CurrentEdited.Author)
                If cg Is Nothing Then
                    MsgBox("Das Mitglied, welches diesen Beitrag gesendet hat, ist zurzeit nicht online. Sie können deshalb nicht mit dem Chat reagieren, sondern nur, indem Sie eine Antwort hinzufügen (Schaltfläche 'Hinzufügen...' oder das Problem bearbeiten und anschließend auf 'Speichern' klicken.", MsgBoxStyle.Exclamation, "Reagieren nicht möglich")
                    Exit Sub
                End If

                If cg.ComputersLoadedOn.Count = 0 Then

                    MsgBox("Das Mitglied, welches diesen Beitrag gesendet hat, ist zurzeit nicht online. Sie können deshalb nicht mit dem Chat reagieren, sondern nur, indem Sie eine Antwort hinzufügen (Schaltfläche 'Hinzufügen...' oder das Problem bearbeiten und anschließend auf 'Speichern' klicken.", MsgBoxStyle.Exclamation, "Reagieren nicht möglich")
                    Exit Sub
                End If
            Catch
                MsgBox("Das Mitglied, welches diesen Beitrag gesendet hat, ist zurzeit nicht online. Sie können deshalb nicht mit dem Chat reagieren, sondern nur, indem Sie eine Antwort hinzufügen (Schaltfläche 'Hinzufügen...' oder das Problem bearbeiten und anschließend auf 'Speichern' klicken.", MsgBoxStyle.Exclamation, "Reagieren nicht möglich")
                Exit Sub
            End Try

            If Connection.PluginInterface.ContainsPlugin(SolbeLio.CommTeaching.Plugins.Chat2.Chat2Plugin.DefaultName) Then
                Dim cp As SolbeLio.CommTeaching.Plugins.Chat2.Chat2Plugin = CType(Connection.PluginInterface.GetPlugin(SolbeLio.CommTeaching.Plugins.Chat2.Chat2Plugin.DefaultName), SolbeLio.CommTeaching.Plugins.Chat2.Chat2Plugin)
                ' Builds a list of every computer the member is loaded on, keyed by each socket's
                ' OwnKey, and hands it to the chat plugin.
                Dim ncp As New SolbeLio.CommTeaching.Extensions.Collections.List
                For Each a As SolbeLio.CommTeaching.Engine.Networking.CommNetworking.CommSocket In cg.ComputersLoadedOn.Values
                    ncp.Add(a.OwnKey, a)
                Next
                cp.StartChat(ncp, False, False, True, True, False, True)


            Else
                ' Reached when no plugin with the chat's default name is registered.
                MsgBox("Der Chat ist nicht vorhanden. Wenden Sie sich an den Adminstrator.", MsgBoxStyle.Exclamation, "Chat nicht vorhanden")
            End If
        End Sub

        Private Sub MnustartRC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnustartRC.Click
            ' Applies the same empty-group and online checks as the chat command.
            If CurrentEdited Is Nothing Then Exit Sub
            If CurrentEdited.AuthorGroup = "" Then

                MsgBox("Sie können nicht auf eigene Beiträge reagieren.", MsgBoxStyle.Exclamation, "Reagieren nicht möglich")
                Exit Sub
            End If
            Dim cg As SolbeLio.CommTeaching.Plugins.CommGroup.CommGroupPlugin.Group.Member
            Try

                cg = Connection.CommGroup.GetGroup(CurrentEdited.AuthorGroup).GetMember(CurrentEdited.Author)
                If cg Is Nothing Then

                    MsgBox("Das Mitglied, welches diesen Beitrag gesendet hat, ist zurzeit nicht online. Sie können deshalb nicht mit der Fernsteuerung reagieren, sondern nur, indem Sie eine Antwort hinzufügen (Schaltfläche 'Hinzufügen...' oder das Problem bearbeiten und anschließend auf 'Speichern' klicken.", MsgBoxStyle.Exclamation, "Reagieren nicht möglich")
                    Exit Sub
                End If

                If cg.ComputersLoadedOn.Count = 0 Then

                    MsgBox("Das Mitglied, welches diesen Beitrag gesendet hat, ist zurzeit nicht online. Sie können deshalb nicht mit der Fernsteuerung reagieren, sondern nur, indem Sie eine Antwort hinzufügen (Schaltfläche 'Hinzufügen...' oder das Problem bearbeiten und anschließend auf 'Speichern' klicken.", MsgBoxStyle.Exclamation, "Reagieren nicht möglich")
                    Exit Sub
                End If
            Catch
                MsgBox("Das Mitglied, welches diesen Beitrag gesendet hat, ist zurzeit nicht online. Sie können deshalb nicht mit der Fernsteuerung reagieren, sondern nur, indem Sie eine Antwort hinzufügen (Schaltfläche 'Hinzufügen...' oder das Problem bearbeiten und anschließend auf 'Speichern' klicken.", MsgBoxStyle.Exclamation, "Reagieren nicht möglich")
                Exit Sub
            End Try

            Dim cp As SolbeLio.CommTeaching.Plugins.RemoteControl.RemoteControlPlugin
            If Connection.PluginInterface.ContainsPlugin(SolbeLio.CommTeaching.Plugins.RemoteControl.RemoteControlPlugin.DefaultName) Then
                cp = CType(Connection.PluginInterface.GetPlugin(SolbeLio.CommTeaching.Plugins.RemoteControl.RemoteControlPlugin.DefaultName), SolbeLio.CommTeaching.Plugins.RemoteControl.RemoteControlPlugin)
            Else
                MsgBox("Die Fernsteuerung ist nicht vorhanden. Wenden Sie sich an den Adminstrator.", MsgBoxStyle.Exclamation, "Fernsteuerung nicht vorhanden")
                Exit Sub
            End If
            ' Only the first of the member's computers is used. The earlier count check ensures
            ' there is at least one.
            cp.StartUniDemo(New ArrayList, cg.ComputersLoadedOn.GetByIndex(0), False, True, True, False, Nothing, False, True, True)

        End Sub

        Private Sub HelpControl1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpControl1.Click
            If Connection.HelpPlug Is Nothing Then
                MsgBox("Die Hilfe ist nicht verfügbar, bitte wenden Sie sich an Ihren Administrator oder fügen Sie das Hilfe- Plugin mit dem Pluginmanager unter ""Extras"", ""Optionen..."" unter ""Plugins"" ein.", MsgBoxStyle.Critical, "Hilfe nicht verfügbar")
            Else
                ' Opens the help content selected by the plugin's UseProblemCentral setting.
                Connection.HelpPlug.ShowContent(Connection.UseProblemCentral)
            End If
        End Sub

        Private Sub FAQList_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles FAQList.AfterLabelEdit
            ' e.Item indexes the underlying ListView's Items, so the row is fetched through the
            ' ListView cast.
            Dim litem As ListViewItem = CType(FAQList, ListView).Items.Item(e.Item)

            ' In VB, a Nothing label compares equal to "", so a cancelled edit is also treated as
            ' empty and the text reverts. Only a non-empty label on a topic row renames it and is
            ' broadcast.
            If TypeOf litem.Tag Is FAQTopic AndAlso Not e.Label = "" Then
                CType(litem.Tag, FAQTopic).Topic = e.Label
                Connection.UpdateFAQCenters()
            Else
                e.CancelEdit = True
            End If
        End Sub

        ''' <summary>
        ''' Only the icon changes immediately. The topic's Status and Completed are updated on the
        ''' next selection change.
        ''' </summary>
        Private Sub txtStatus_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStatus.SelectedIndexChanged
            If Not CurrentEdited Is Nothing Then
                Dim ed As Boolean = txtStatus.Text = "Erledigt"
                If FAQList.GetCurrentLevel > 1 Then
                    If ed = True Then

                        FAQList.ChangeItemIcons(4, FAQList.SelectedItem)
                    Else

                        FAQList.ChangeItemIcons(2, FAQList.SelectedItem)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Sums the widths of the columns before ColumnHeader6 and gives ColumnHeader6 the rest of
        ''' the list's width. For example, a 600-pixel list with preceding columns of 150, 100 and
        ''' 120 gives it 230. The width is kept when the rest is 5 or less.
        ''' </summary>
        Private Sub FAQList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles FAQList.Resize
            Dim curwidth As Integer
            Dim col As ColumnHeader
            For Each col In CType(FAQList, ListView).Columns
                If Not col Is ColumnHeader6 Then
                    curwidth += col.Width
                Else
                    curwidth = FAQList.Width - curwidth
                    If curwidth > 5 Then
                        col.Width = curwidth
                    End If
                End If
            Next
        End Sub
    End Class
End Namespace
