' Shows a tree of FAQ topics on the student side, displays the selected topic in detail controls,
' and sends every add, change and delete as a message to the teacher computer through the plugin
' connection. Selecting an item runs FAQList_AfterSelect, which first sends any edits made to the
' previously shown topic and then calls RefreshCurrent to load the new one. CurrentItem,
' CurrentEdited and LastSelected are shared by these methods. After the tree is rebuilt,
' CheckAllTexts redraws the rows, and RestoreSelection uses LastSelected to find the same path
' again.
Imports SolbeLio.CommTeaching.GUIExtensions
Imports SolbeLio.CommTeaching.Engine.Networking
Namespace CommLearning.FAQCenter
    Friend Class StudentFAQCenter

        ''' <summary>
        ''' Plugin used for every send, for checking that a teacher is available, and for the local
        ''' member's name and group in ItemIsMine.
        ''' </summary>
        Private Connection As CommLearningPlugin
        Public Sub New(ByVal c As CommLearningPlugin)
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call
            Connection = c
        End Sub
        ''' <summary>
        ''' Full tree path of the shown or just-added item; RestoreSelection looks for a node with
        ''' exactly this path.
        ''' </summary>
        Private LastSelected As String
        ''' <summary>
        ''' Topic whose values are in the detail controls; FAQList_AfterSelect compares it with the
        ''' controls before the selection moves.
        ''' </summary>
        Private CurrentEdited As FAQTopic
        ''' <summary>
        ''' Tree item holding CurrentEdited; its FullPath names the topic in the change message.
        ''' </summary>
        Private CurrentItem As TreeListViewItem
        ''' <summary>
        ''' While True, FAQList_AfterSelect returns at once, so pending edits are neither sent nor
        ''' replaced by a refresh.
        ''' </summary>
        Friend IgnoreUpdates As Boolean
        ''' <summary>
        ''' Only top-level items are walked here; UpdateItem recurses into children, so the whole
        ''' tree is redrawn.
        ''' </summary>
        Public Sub CheckAllTexts(ByVal Items As TreeListViewItemCollection)
            For Each ComparableItem As TreeListViewItem In Items
                UpdateItem(ComparableItem)
            Next
        End Sub
        ''' <summary>
        ''' Children are updated before their parent. Items whose Tag is not an FAQTopic keep their
        ''' text. The sub-item order (author [group], category, date, status, text) must match the
        ''' column order of FAQList.
        ''' </summary>
        Public Sub UpdateItem(ByVal Item As TreeListViewItem)
            For Each i As TreeListViewItem In Item.Items
                UpdateItem(i)
            Next
            If TypeOf Item.Tag Is FAQTopic Then
                Dim it As FAQTopic = Item.Tag
                With Item
                    .SubItems.Clear()
                    .Text = it.Topic
                    ' Line breaks are stripped so the description fits one row, e.g. "a" & vbCrLf
                    ' & "b" shows as "ab".
                    .SubItems.AddRange(New String() {it.Author & " [" & it.AuthorGroup & "]", it.Category, it.Date.ToString, it.Status, it.Text.Replace(vbCrLf, "")})

                    ' Only items deeper than level 1 get a status icon: 4 when completed, 2
                    ' otherwise.
                    If TreeListView.GetLevelForItem(Item) > 1 Then
                        If it.Completed Then
                            FAQList.ChangeItemIcons(4, Item)
                        Else
                            FAQList.ChangeItemIcons(2, Item)
                        End If
                    End If
                End With
            End If
        End Sub

        ''' <summary>
        ''' The message payload is the parent path, then "\" and the checkbox state, then "\" and
        ''' the name. For example, with "Net\Wifi" selected, the box unchecked and the name "Slow",
        ''' the payload is "Net\Wifi\False\Slow" and LastSelected is "Net\Wifi\Slow". With the box
        ''' checked, the parent path is dropped, giving "\True\Slow".
        ''' </summary>
        Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReply.Click
            If Not Connection.BasePlugin.TeacherIsAvailable Then
                MsgBox("Keine Verbindung zum Lehrer- Computer.", MsgBoxStyle.Critical, "Keine Verbindung")
            Else
                Dim AddDialog As New AddTopic(FAQList.GetCurrentLevel = 0)
                If AddDialog.ShowDialog = DialogResult.OK Then
                    If AddDialog.NewName.Text <> "" Then
                        Dim Name As String = AddDialog.NewName.Text
                        Dim Item As String
                        If FAQList.SelectedItem Is Nothing OrElse AddDialog.CheckBox1.Checked Then Item = "" Else Item = FAQList.SelectedItem.FullPath

                        ' LastSelected is set before sending so that RestoreSelection can select
                        ' the new entry once it appears in the list.
                        If Item <> "" Then LastSelected = Item & "\" & Name Else LastSelected = Name

                        Item &= "\" & AddDialog.CheckBox1.Checked
                        Item &= "\" & Name

                        Dim cmd As New CommNetworking.Command("AddFAQItem", Item, Connection.Name, True)
                        cmd.Encrypted = True
                        Connection.SendSomething(cmd, Connection.BasePlugin.Teacher)
                    Else
                        MsgBox("Sie haben keinen gültigen Namen angegeben.", MsgBoxStyle.Information, "Ungültiger Name")
                    End If
                End If
            End If
        End Sub

        Private Sub FAQList_AfterSelect(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FAQList.SelectedIndexChanged
            If IgnoreUpdates Then Exit Sub
            ' Edits are flushed only when a topic was shown, the selection really left it, the
            ' topic is not completed, and at least one of the four fields differs.
            If CurrentEdited IsNot Nothing AndAlso (FAQList.SelectedItem Is Nothing OrElse CurrentEdited IsNot FAQList.SelectedItem.Tag) AndAlso ItemIsEditable(CurrentEdited) Then
                If CurrentEdited.Category <> cboCategory.Text OrElse CurrentEdited.Status <> txtStatus.Text OrElse _
                    CurrentEdited.Text <> txtDescription.Text OrElse CurrentEdited.Reply <> txtReply.Text Then
                    CurrentEdited.Category = cboCategory.Text
                    CurrentEdited.Status = txtStatus.Text
                    CurrentEdited.Text = txtDescription.Text
                    CurrentEdited.Reply = txtReply.Text
                    ' Completed is derived from the status text, so choosing "Erledigt" locks the
                    ' topic against later edits.
                    CurrentEdited.Completed = txtStatus.Text = "Erledigt"
                    If Not Connection.BasePlugin.TeacherIsAvailable Then
                        MsgBox("Kein Lehrer verbunden. Element kann nicht gespeichert werden.", MsgBoxStyle.Critical, "Kein Lehrer verbunden.")
                        ' The local topic is already changed, but the handler leaves before
                        ' CurrentItem and the details are updated.
                        Exit Sub
                    Else
                        ' CurrentItem still points to the previous item here, because it is
                        ' reassigned only after this block.
                        Connection.SendSomething(New CommNetworking.CommData(Connection.Name, CurrentEdited.Save, "FAQItemChanged\" & CurrentItem.FullPath, False, True), Connection.BasePlugin.Teacher)
                    End If
                End If
            End If
            CurrentItem = FAQList.SelectedItem
            RefreshCurrent()
        End Sub

        ''' <summary>
        ''' The reply can be edited for any uncompleted topic, but the control is enabled only below
        ''' level 1. Description, status and category can be edited only for the user's own
        ''' uncompleted topics. cmdDelete is assigned twice; the later, ownership-based value is the
        ''' one that stays.
        ''' </summary>
        Private Sub RefreshCurrent()
            If CurrentItem IsNot Nothing Then LastSelected = CurrentItem.FullPath Else LastSelected = ""
            Dim SelectedTopic As FAQTopic
            If CurrentItem IsNot Nothing Then SelectedTopic = CType(CurrentItem, TreeListViewItem).Tag
            CurrentEdited = SelectedTopic
            cmdDelete.Enabled = FAQList.GetCurrentLevel > 0
            If SelectedTopic Is Nothing Then
                txtReply.Text = ""
            Else
                txtReply.Text = SelectedTopic.Reply
            End If
            txtReply.Enabled = FAQList.GetCurrentLevel > 1
            txtReply.ReadOnly = Not ItemIsEditable(CurrentEdited)

            If SelectedTopic Is Nothing Then
                txtDescription.Text = ""
            Else
                txtDescription.Text = SelectedTopic.Text
            End If
            txtDescription.ReadOnly = Not ItemIsMine(CurrentEdited)
            txtDescription.Enabled = True

            If SelectedTopic Is Nothing Then
                txtInfo.Text = ""
            Else
                ' Builds a one-line summary with the title, author, group, date, category and
                ' status.
                txtInfo.Text = """" & SelectedTopic.Topic & """, erstellt von """ & SelectedTopic.Author & """ [""" & SelectedTopic.AuthorGroup & """] am " & SelectedTopic.Date.ToString & " unter der Kategorie """ & SelectedTopic.Category & """. Status: " & SelectedTopic.Status
            End If
            txtStatus.Enabled = FAQList.GetCurrentLevel > 1 AndAlso ItemIsMine(CurrentEdited)
            If SelectedTopic Is Nothing Then
                txtStatus.SelectedItem = Nothing
            Else
                txtStatus.SelectedItem = SelectedTopic.Status
            End If

            cboCategory.Enabled = ItemIsMine(CurrentEdited)
            If SelectedTopic Is Nothing Then
                cboCategory.Text = ""
            Else
                cboCategory.Text = SelectedTopic.Category
            End If
            cmdDelete.Enabled = ItemIsMine(CurrentEdited)
        End Sub

        ''' <summary>
        ''' Asks the teacher for the full FAQ list; does nothing when no teacher is available.
        ''' </summary>
        Public Sub RefreshFAQ()
            If Connection.BasePlugin.TeacherIsAvailable Then
                Connection.SendSomething(New CommNetworking.Command("GetFAQs", "", Connection.Name, True), Connection.BasePlugin.Teacher)
            End If
        End Sub

        Private Sub HelpControl1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpControl1.Click
            Plugins.SoftWare.SoftPlugin.ShowTipBalloonWithoutCheck("Info zur Problemzentrale", "In der Liste oben sehen sie die Problemliste. Um eine Kategorie zur Liste hinzuzufügen, müssen Sie auf ""Hinzufügen..."" klicken. Um zu einer Kategorie ein Problem hinzuzufügen, müssen Sie die Kategorie auswählen und auf ""Hinzufügen..."" klicken. Wenn sie ein Problem markiert haben, erscheinen unter ""Problemdetails"" weitere Informationen zu dem Problem, die Sie auch bearbeiten können.", Plugins.SoftWare.GUI.IconConstants.Info)
        End Sub

        ''' <summary>
        ''' Selects the first node, searching the top-level items in order, whose path equals
        ''' LastSelected. RefreshCurrent is called directly only when that node holds a different
        ''' topic than the one already shown.
        ''' </summary>
        Friend Sub RestoreSelection()
            Dim _item As TreeListViewItem
            For Each i As TreeListViewItem In FAQList.Items
                _item = _RestoreSelection(i)
                If _item IsNot Nothing Then
                    CurrentItem = _item
                    FAQList.SelectedItem = CurrentItem
                    If Not CType(CurrentItem, TreeListViewItem).Tag.Equals(CurrentEdited) Then RefreshCurrent()
                    Exit For
                End If
            Next
        End Sub
        ''' <summary>
        ''' Pre-order depth-first search: the node itself is checked first, then each child subtree;
        ''' returns Nothing when no path matches.
        ''' </summary>
        Private Function _RestoreSelection(ByVal BaseNode As TreeListViewItem) As TreeListViewItem
            If BaseNode.FullPath = LastSelected Then Return BaseNode
            Dim fQueryTemp As TreeListViewItem
            For Each c As TreeListViewItem In BaseNode.Items
                fQueryTemp = _RestoreSelection(c)
                If fQueryTemp IsNot Nothing Then Return fQueryTemp
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' The topic must exist, be uncompleted, and have the local member as author and the
        ''' member's parent group as author group.
        ''' </summary>
        Private Function ItemIsMine(ByVal FAQTopic As FAQTopic) As Boolean
            Return FAQTopic IsNot Nothing AndAlso Not FAQTopic.Completed AndAlso FAQTopic.Author = Connection.CommGroup.LocalMember.Name AndAlso FAQTopic.AuthorGroup = Connection.CommGroup.LocalMember.Parent.Name
        End Function
        ''' <summary>
        ''' The author is not checked here, so any uncompleted topic counts as editable.
        ''' </summary>
        Private Function ItemIsEditable(ByVal FAQTopic As FAQTopic) As Boolean
            Return FAQTopic IsNot Nothing AndAlso Not FAQTopic.Completed
        End Function

        ''' <summary>
        ''' Only leaf items can be removed, and only after a Yes to the confirmation. The check here
        ''' is ItemIsEditable, not ItemIsMine, so the author is not tested. The request carries the
        ''' item's full path and is encrypted.
        ''' </summary>
        Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
            If FAQList.SelectedItem Is Nothing Then Exit Sub
            If Not Connection.BasePlugin.TeacherIsAvailable Then
                MsgBox("Keine Verbindung zum Lehrer- Computer.", MsgBoxStyle.Critical, "Keine Verbindung")
            ElseIf FAQList.SelectedItem.Items.Count > 0 Then
                MsgBox("Das ausgewählte Element enthält Unterelemente. Sie können nur Elemente ohne Unterelemente entfernen.", MsgBoxStyle.Exclamation, "Entfernen nicht möglich")
            ElseIf ItemIsEditable(CType(FAQList.SelectedItem, TreeListViewItem).Tag) Then
                If MsgBox("Dieser Vorgang lässt sich nicht rückgängig machen. Sind Sie sicher, dass Sie das betreffende Element entfernen möchten?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Element entfernen?") = MsgBoxResult.No Then Exit Sub
                Dim cmd As New CommNetworking.Command("RemoveFAQItem", FAQList.SelectedItem.FullPath, Connection.Name, True)
                cmd.Encrypted = True
                Connection.SendSomething(cmd, Connection.BasePlugin.Teacher)
            Else
                MsgBox("Das Element wurde nicht von Ihnen erstellt oder ist als erledigt gekenntzeichnet.", MsgBoxStyle.Exclamation, "Entfernen nicht möglich")
            End If
        End Sub

        ''' <summary>
        ''' The status is not sent from here; it is stored and sent when the selection moves in
        ''' FAQList_AfterSelect. Choosing "Erledigt" asks for confirmation, and answering No
        ''' restores the stored status text. Otherwise, items below level 1 get icon 4 or 2 at once.
        ''' </summary>
        Private Sub txtStatus_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStatus.SelectedIndexChanged
            If CurrentEdited IsNot Nothing Then
                If txtStatus.Enabled AndAlso Not ItemIsEditable(CurrentEdited) Then
                    MsgBox("Sie dürfen dieses Element nicht bearbeiten.", MsgBoxStyle.Exclamation, "Bearbeitung nicht möglich")
                Else
                    Dim IsComplete As Boolean = txtStatus.Text = "Erledigt"
                    If txtStatus.Enabled AndAlso IsComplete AndAlso MsgBox("Wenn Sie den Status des Elements auf ""Erledigt"" setzen, können Sie das Element nicht mehr bearbeiten. Sind Sie sicher, dass Sie fortfahren möchten?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Weitere Bearbeitung nicht möglich") = MsgBoxResult.No Then
                        txtStatus.Text = CurrentEdited.Status
                    ElseIf FAQList.GetCurrentLevel > 1 Then
                        If IsComplete Then
                            FAQList.ChangeItemIcons(4, FAQList.SelectedItem)
                        Else
                            FAQList.ChangeItemIcons(2, FAQList.SelectedItem)
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Adds up the widths of the columns before ColumnHeader6 and gives that column the
        ''' remaining width. For example, with a list 600 wide and 450 used, it gets 150. The width
        ''' is applied only when more than 5 pixels remain.
        ''' </summary>
        Private Sub FAQList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles FAQList.Resize
            Dim n As Integer
            For Each c As ColumnHeader In FAQList.Columns
                If Not c Is ColumnHeader6 Then
                    n += c.Width
                Else
                    n = FAQList.Width - n
                    If n > 5 Then c.Width = n
                End If
            Next
        End Sub
    End Class
End Namespace
