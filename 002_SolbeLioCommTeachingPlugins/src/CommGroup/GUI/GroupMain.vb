Imports Crownwood.Magic.Menus
Imports SolbeLio.CommTeaching.Docking
Imports SolbeLio.CommTeaching.Plugins.Roomview

Namespace CommGroup.GUI
    ''' <summary>
    ''' The group manager ("Gruppen verwalten"): the groups on the left, the members of the chosen
    ''' group on the right, each list with its commands and the task menu that other plugins fill
    ''' (CommGroupPlugin.AddGroupTask/AddMemberTask). Choosing members selects their computers in the
    ''' room view; a selection in the room view comes back through SelectMembers/SelectGroups.
    ''' </summary>
    Friend NotInheritable Class GroupMain
        Inherits DockChild

        Private WithEvents Connection As CommGroupPlugin
        Friend GroupTaskMenu As New PopupMenu
        Friend MembersTaskMenu As New PopupMenu
        Private WithEvents lvGroups As New ListView
        Private WithEvents lvMembers As New ListView
        Private _CurrentGroup As CommGroupPlugin.Group
        Private Updating As Boolean

        Public Sub New(ByVal Connection As CommGroupPlugin)
            MyBase.New()
            Me.Connection = Connection
            Text = "Gruppenverwaltung"
            Dim Table As New TableLayoutPanel
            Table.Dock = DockStyle.Fill
            Table.ColumnCount = 2
            Table.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
            Table.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
            Table.Controls.Add(NewList("Gruppen", lvGroups, New String() {"Gruppe"}, New String() {"Hinzufügen...", "Kopieren...", "Umbenennen...", "Löschen", "Aufgaben"}, AddressOf GroupButton_Click), 0, 0)
            Table.Controls.Add(NewList("Mitglieder", lvMembers, New String() {"Mitglied", "Angemeldet an"}, New String() {"Hinzufügen...", "Kopieren...", "Umbenennen...", "Löschen", "Aufgaben"}, AddressOf MemberButton_Click), 1, 0)
            MainForm.Controls.Add(Table)
            For Each G As CommGroupPlugin.Group In Connection.Groups.Values
                Connection_GroupAdded(G)
            Next
        End Sub

        Private Function NewList(ByVal Title As String, ByVal List As ListView, ByVal Columns() As String, ByVal Buttons() As String, ByVal Handler As EventHandler) As Control
            Dim Box As New GroupBox
            Box.Text = Title
            Box.Dock = DockStyle.Fill
            List.View = View.Details
            List.FullRowSelect = True
            List.HideSelection = False
            List.Dock = DockStyle.Fill
            For Each C As String In Columns
                List.Columns.Add(C, 140, HorizontalAlignment.Left)
            Next
            Dim Bar As New FlowLayoutPanel
            Bar.Dock = DockStyle.Bottom
            Bar.AutoSize = True
            For Each B As String In Buttons
                Dim Cmd As New Button
                Cmd.Text = B
                Cmd.FlatStyle = FlatStyle.Popup
                Cmd.AutoSize = True
                AddHandler Cmd.Click, Handler
                Bar.Controls.Add(Cmd)
            Next
            Box.Controls.Add(List)
            Box.Controls.Add(Bar)
            Return Box
        End Function

#Region "Selection"
        Public ReadOnly Property CurrentGroup() As CommGroupPlugin.Group
            Get
                Return _CurrentGroup
            End Get
        End Property

        Public ReadOnly Property CurrentMember() As CommGroupPlugin.Group.Member
            Get
                If lvMembers.SelectedItems.Count = 0 Then Return Nothing
                Return lvMembers.SelectedItems(0).Tag
            End Get
        End Property

        Public Function GetSelectedGroups() As CommGroupPlugin.Group()
            Dim Result As New ArrayList
            For Each Item As ListViewItem In lvGroups.SelectedItems
                Result.Add(Item.Tag)
            Next
            Return Result.ToArray(GetType(CommGroupPlugin.Group))
        End Function

        Public Function GetSelectedMembers() As CommGroupPlugin.Group.Member()
            Dim Result As New ArrayList
            For Each Item As ListViewItem In lvMembers.SelectedItems
                Result.Add(Item.Tag)
            Next
            Return Result.ToArray(GetType(CommGroupPlugin.Group.Member))
        End Function

        Public Sub SelectMembers(ByVal Group As CommGroupPlugin.Group, ByVal Members As ArrayList)
            SelectGroups(New ArrayList(New Object() {Group}))
            Updating = True
            For Each Item As ListViewItem In lvMembers.Items
                Item.Selected = Members.Contains(Item.Tag)
            Next
            Updating = False
        End Sub

        Public Sub SelectGroups(ByVal Groups As ArrayList)
            Updating = True
            For Each Item As ListViewItem In lvGroups.Items
                Item.Selected = Groups.Contains(Item.Tag)
            Next
            Updating = False
            ShowMembers()
        End Sub

        Public Sub DeselectAll()
            SelectGroups(New ArrayList)
        End Sub

        Private Sub lvGroups_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvGroups.SelectedIndexChanged
            If Updating Then Exit Sub
            ShowMembers()
            SelectComputers()
        End Sub

        Private Sub lvMembers_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvMembers.SelectedIndexChanged
            If Not Updating Then SelectComputers()
        End Sub

        ''' <summary>Selects in the room view the computers of the chosen members (or groups).</summary>
        Private Sub SelectComputers()
            Dim Members As New ArrayList(GetSelectedMembers)
            If Members.Count = 0 Then
                For Each G As CommGroupPlugin.Group In GetSelectedGroups()
                    Members.AddRange(G.Members.Values)
                Next
            End If
            Dim PCs As New ArrayList
            For Each M As CommGroupPlugin.Group.Member In Members
                PCs.AddRange(M.ComputersLoadedOn.Keys)
            Next
            If PCs.Count = 0 OrElse Connection.Roomview Is Nothing Then Exit Sub
            Connection.DontHandleRVSelChanges = True
            Try
                For Each Comp As Computer In Connection.Roomview.GetAllComputers()
                    If Comp.IsSelected <> PCs.Contains(Comp.Name) Then Comp.SelectDeselect()
                Next
            Finally
                Connection.DontHandleRVSelChanges = False
            End Try
        End Sub
#End Region

#Region "Lists"
        ''' <summary>Fills the member list with the members of the first chosen group.</summary>
        Private Sub ShowMembers()
            Dim Selected As CommGroupPlugin.Group.Member() = GetSelectedMembers()
            _CurrentGroup = Nothing
            If lvGroups.SelectedItems.Count > 0 Then _CurrentGroup = lvGroups.SelectedItems(0).Tag
            Updating = True
            lvMembers.Items.Clear()
            If _CurrentGroup IsNot Nothing Then
                For Each M As CommGroupPlugin.Group.Member In _CurrentGroup.Members.Values
                    Dim Item As ListViewItem = lvMembers.Items.Add(M.Name)
                    Item.Tag = M
                    Item.SubItems.Add(String.Join(", ", CType(New ArrayList(M.ComputersLoadedOn.Keys).ToArray(GetType(String)), String())))
                    Item.Selected = Array.IndexOf(Selected, M) > -1
                Next
            End If
            Updating = False
        End Sub

        Private Sub Connection_GroupAdded(ByVal Group As CommGroupPlugin.Group) Handles Connection.GroupAdded
            For Each Item As ListViewItem In lvGroups.Items
                If Item.Tag Is Group Then Exit Sub
            Next
            lvGroups.Items.Add(Group.Name).Tag = Group
        End Sub

        Private Sub Connection_GroupBeforeRemoved(ByVal Group As CommGroupPlugin.Group) Handles Connection.GroupBeforeRemoved
            For Each Item As ListViewItem In lvGroups.Items
                If Item.Tag Is Group Then Item.Remove()
            Next
            If Group Is _CurrentGroup Then ShowMembers()
        End Sub

        Private Sub Connection_MemberChanged(ByVal Sender As CommGroupPlugin.Group, ByVal Member As CommGroupPlugin.Group.Member) Handles Connection.MemberAdded, Connection.MemberRemoved
            If Sender Is _CurrentGroup Then ShowMembers()
        End Sub

        Private Sub Connection_RemoteLogon(ByVal Computer As Engine.Networking.CommNetworking.CommSocket, ByVal Member As CommGroupPlugin.Group.Member) Handles Connection.RemoteLogon
            If Member.Parent Is _CurrentGroup Then ShowMembers()
        End Sub

        Private Sub Connection_RemoteLogoff(ByVal Computer As Engine.Networking.CommNetworking.CommSocket, ByVal Member As CommGroupPlugin.Group.Member, ByVal ComputerAvailable As Boolean) Handles Connection.RemoteLogoff
            If Member.Parent Is _CurrentGroup Then ShowMembers()
        End Sub
#End Region

#Region "Commands"
        ''' <summary>Shows a name dialog; returns its name, or Nothing when cancelled or not valid.</summary>
        Private Function AskName(ByVal Dialog As Form, ByVal Box As TextBox, ByVal OldName As String) As String
            Box.Text = OldName
            If Dialog.ShowDialog(MainForm.FindForm) <> DialogResult.OK Then Return Nothing
            Dim Name As String = Box.Text.Trim
            If Name = "" OrElse Name.Contains("±") Then
                MsgBox("Bitte geben Sie einen Namen an, der das Zeichen ""±"" nicht enthält.", MsgBoxStyle.Exclamation, "Ungültiger Name")
                Return Nothing
            End If
            Return Name
        End Function

        Private Shared Sub NameExists()
            MsgBox("Dieser Name ist bereits vergeben. Bitte wählen Sie einen anderen.", MsgBoxStyle.Exclamation, "Name vergeben")
        End Sub

        Private Sub GroupButton_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim Cmd As Button = sender
            Dim Name As String
            If Cmd.Text = "Aufgaben" Then
                GroupTaskMenu.TrackPopup(Cmd.PointToScreen(New Point(0, Cmd.Height)))
            ElseIf Cmd.Text = "Hinzufügen..." Then
                Dim Dlg As New GroupAdd(Connection)
                Name = AskName(Dlg, Dlg.txtGroupName, "")
                If Name <> "" AndAlso Connection.AddGroup(Name) Is Nothing Then NameExists()
            ElseIf CurrentGroup Is Nothing Then
                MsgBox("Bitte wählen Sie zuerst eine Gruppe aus.", MsgBoxStyle.Exclamation, "Keine Gruppe gewählt")
            ElseIf Cmd.Text = "Kopieren..." Then
                Dim Dlg As New GroupCopy(Connection)
                Name = AskName(Dlg, Dlg.txtGroupName, "")
                If Name = "" Then Exit Sub
                Dim Copy As CommGroupPlugin.Group = Connection.AddGroup(Name)
                If Copy Is Nothing Then
                    NameExists()
                Else
                    Copy.CopyFrom(CurrentGroup)
                    Copy.Name = Name
                    SelectGroups(New ArrayList(New Object() {Copy}))
                End If
            ElseIf Cmd.Text = "Umbenennen..." Then
                Dim Dlg As New GroupRename(Connection)
                Name = AskName(Dlg, Dlg.txtGroupName, CurrentGroup.Name)
                If Name = "" OrElse Name = CurrentGroup.Name Then Exit Sub
                If Connection.ContainsGroup(Name) Then
                    NameExists()
                Else
                    Dim Renamed As CommGroupPlugin.Group = CurrentGroup
                    Connection.RenameGroup(Renamed.Name, Name)
                    SelectGroups(New ArrayList(New Object() {Renamed}))
                End If
            ElseIf MsgBox("Sollen die gewählten Gruppen mit allen Mitgliedern gelöscht werden?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Gruppen löschen") = MsgBoxResult.Yes Then
                For Each G As CommGroupPlugin.Group In GetSelectedGroups()
                    Connection.RemoveGroup(G)
                Next
            End If
        End Sub

        Private Sub MemberButton_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim Cmd As Button = sender
            Dim Name As String
            If Cmd.Text = "Aufgaben" Then
                MembersTaskMenu.TrackPopup(Cmd.PointToScreen(New Point(0, Cmd.Height)))
            ElseIf CurrentGroup Is Nothing Then
                MsgBox("Bitte wählen Sie zuerst eine Gruppe aus.", MsgBoxStyle.Exclamation, "Keine Gruppe gewählt")
            ElseIf Cmd.Text = "Hinzufügen..." Then
                Dim Dlg As New MemberAdd(Connection)
                Name = AskName(Dlg, Dlg.txtMemberName, "")
                If Name <> "" AndAlso CurrentGroup.AddMember(Name) Is Nothing Then NameExists()
            ElseIf CurrentMember Is Nothing Then
                MsgBox("Bitte wählen Sie zuerst ein Mitglied aus.", MsgBoxStyle.Exclamation, "Kein Mitglied gewählt")
            ElseIf Cmd.Text = "Kopieren..." Then
                Dim Source As CommGroupPlugin.Group.Member = CurrentMember
                Dim Dlg As New MemberCopy(Connection)
                Name = AskName(Dlg, Dlg.txtMemberName, "")
                If Name = "" Then Exit Sub
                Dim Copy As CommGroupPlugin.Group.Member = CurrentGroup.AddMember(Name)
                If Copy Is Nothing Then
                    NameExists()
                Else
                    Copy.CopyFrom(Source)
                    Copy.Name = Name
                End If
            ElseIf Cmd.Text = "Umbenennen..." Then
                Dim Dlg As New MemberRename(Connection)
                Name = AskName(Dlg, Dlg.txtMemberName, CurrentMember.Name)
                If Name = "" OrElse Name = CurrentMember.Name Then Exit Sub
                If CurrentGroup.ContainsMember(Name) Then
                    NameExists()
                Else
                    CurrentGroup.RenameMember(CurrentMember.Name, Name)
                End If
            ElseIf MsgBox("Sollen die gewählten Mitglieder gelöscht werden?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Mitglieder löschen") = MsgBoxResult.Yes Then
                For Each M As CommGroupPlugin.Group.Member In GetSelectedMembers()
                    CurrentGroup.RemoveMember(M.Name)
                Next
            End If
        End Sub
#End Region

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then Connection = Nothing
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Namespace
