' Shows the room plugin's container tree in two ways: a graphical tab that hosts a base container
' panel, and a list tab with a tree of rooms beside a list of the computers in the selected room.
' The constructor connects the plugin to the form, hands it the base container and the list view,
' builds the context menus and adds the root container as the single top node of the tree.
' Selections in the tree and list are passed to the plugin's SelectedItems, while renames,
' deletions and settings go through plugin calls and are followed by rebuilding the tree or list.
' The plugin's UpdateList event rebuilds only while the list tab is current, and the toolbar tabs
' switch the plugin between selecting and drawing new computers or rooms.
Namespace Plugins.Roomview.GUI
Partial Friend NotInheritable Class RoomviewForm
    Inherits SolbeLio.CommTeaching.Docking.DockChild

    ''' <summary>
    ''' Tree context menu; the constructor fills it with rename and delete.
    ''' </summary>
    Private ctxTV As New Crownwood.Magic.Menus.PopupMenu
    Private WithEvents ctxTV_Rename As New Crownwood.Magic.Menus.MenuCommand("Umbenennen")
    ''' <summary>
    ''' List context menu; the constructor fills it with the plugin's connect and split commands
    ''' followed by this form's remove and settings commands.
    ''' </summary>
    Private ctxLv As New Crownwood.Magic.Menus.PopupMenu
    Private WithEvents ctxLv_Remove As New Crownwood.Magic.Menus.MenuCommand("Entfernen")
    Private WithEvents ctxLv_Settings As New Crownwood.Magic.Menus.MenuCommand("Einstellungen")
    Private WithEvents ctx_Del As New Crownwood.Magic.Menus.MenuCommand("Entfernen")

#Region "Roomview-Events"
    ''' <summary>
    ''' Source of the UpdateList and AddByRectComplete events handled below; it stays Nothing when
    ''' the parameterless constructor is used.
    ''' </summary>
    Private WithEvents Roomview As Plugins.Roomview.RoomviewPlugin

#End Region

#Region "Locale CommFrame"
    ''' <summary>
    ''' Hosted in pnlCont and passed to the plugin's DoInit, so the graphical tab draws into it.
    ''' </summary>
    Private WithEvents BaseCont As BaseContainer
#End Region

#Region "TreeView-Events"
    Private Sub tvConts_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvConts.AfterSelect
        ' Hat sich die Selection geändert, muss auch lvChildren aktualisiert werden.
        Dim Cont As Container = CType(e.Node.Tag, Container)
        ' The list then shows only the computers directly inside the chosen container, not those
        ' of nested rooms.
        ListChildren(Cont)
        Me.Roomview.SelectedItems.SetSingleSelection(Cont)
    End Sub

    Private Sub tvConts_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tvConts.AfterLabelEdit
        ' Leaving a label unchanged skips the plugin call, so an unchanged name is never reported
        ' as a duplicate of itself.
        If e.Label = e.Node.Text Then
            ' Name hat sich nicht geändert
            Exit Sub
        End If
        ' A Nothing label means the edit was cancelled without typing, so there is nothing to
        ' rename.
        If e.Label Is Nothing Then
            Exit Sub
        End If
        ' In VB comparing a string to Nothing is also true for an empty string, so this branch
        ' catches a name that was erased.
        If e.Label = Nothing Then
            MsgBox("Sie müssen einen Namen für den Raum angeben.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Kein Name eingegeben")
            e.CancelEdit = True
            Exit Sub
        End If
        ' Nun wird versucht, den Container umzubennen
        Try
            Me.Roomview.UpdateContainer(CType(e.Node.Tag, Container), e.Label)
        Catch ex As RoomviewPlugin.RVException
            ' For the duplicate-name code the edit is cancelled, so the node keeps its old text
            ' and stays in line with the container's name.
            Select Case ex.Code
                Case RoomviewPlugin.RVException.ExCodes.ContainerAlreadyExists
                    MsgBox("Ein Raum mit dem angegebene Namen ist bereit vorhanden, bitte wählen Sie einen andern Namen.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Raum umbennenen")
                    e.CancelEdit = True
            End Select
        End Try
    End Sub

    Private Sub tvConts_BeforeLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tvConts.BeforeLabelEdit
        ' Node 0 is the root container, whose label is the software name and may not be renamed.
        If e.Node Is tvConts.Nodes(0) Then
            e.CancelEdit = True
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds every room under the root node; computers are left out here because they appear
    ''' only in lvChildren.
    ''' </summary>
    Private Sub PopulateTreeView()
        ' Löscht den ganzen TreeView
        tvConts.Nodes(0).Nodes.Clear()
        Dim Cont As Container
        Dim Node As TreeNode
        ' Only Container children become nodes, and each one recurses through
        ' AddAllChildContainers, so the tree depth equals how deeply rooms are nested.
        For Each c As Child In Roomview.RootContainer.Children
            If TypeOf c Is Container Then
                Cont = CType(c, Container)
                Node = New TreeNode(Cont.Name)
                Node.Tag = Cont
                tvConts.Nodes(0).Nodes.Add(Node)
                'AddAllChildContainers rekursiv aufrufen
                AddAllChildContainers(Cont, Node)
            End If
        Next
        tvConts.Nodes(0).Expand()
    End Sub
    ''' <summary>
    ''' Adds one node per nested container below ParentNode, with the container in Tag so selection
    ''' and rename handlers can read it back.
    ''' </summary>
    Private Sub AddAllChildContainers(ByVal StartCont As Container, ByVal ParentNode As TreeNode)
        Dim Cont As Container
        Dim Node As TreeNode
        For Each c As Child In StartCont.Children
            If TypeOf c Is Container Then
                Cont = CType(c, Container)
                Node = New TreeNode(Cont.Name)
                Node.Tag = Cont
                ParentNode.Nodes.Add(Node)
                'AddAllChildContainers rekursiv aufrufen
                AddAllChildContainers(Cont, Node)
            End If
        Next
    End Sub
    Private Sub ListChildren(ByVal Cont As Container)
        lvChildren.Items.Clear()
        Dim Comp As Computer
        For Each c As Child In Cont.Children
            If TypeOf c Is Computer Then
                Comp = CType(c, Computer)
                ' Items(4) gives five columns, indexes 0 to 4: name, host, power state, logged-on
                ' user and IP address.
                Dim Items(4) As String
                Items(0) = Comp.Name
                Items(1) = Comp.Connection.Host
                ' The IP address is read only for a computer that is on; one that is off shows
                ' "k.A." in that column.
                If Comp.ComputerIsOn = True Then
                    Items(2) = "Angeschaltet"
                    Items(4) = Comp.Connection.IPAddress.ToString
                Else
                    Items(2) = "Ausgeschaltet"
                    Items(4) = "k.A."
                End If
                If Comp.UserLoggedOn = True Then
                    ' The user name comes from the base plugin's connection stored under the
                    ' computer's name.
                    Items(3) = Roomview.BasePlug.Connections(Comp.Name).UserLoggedOn
                Else
                    Items(3) = "Nicht angemeldet."
                End If
                ' The computer object is stored in the item's Tag, where the selection handler
                ' casts it back to Computer.
                lvChildren.Items.Add(New ListViewItem(Items)).Tag = c
            End If
        Next
    End Sub
#End Region

    Private Sub RV_UpdateList() Handles Roomview.UpdateList
        ' While the graphical view is current, the hidden tree and list are not refreshed;
        ' switching tabs rebuilds them anyway.
        If Me.Roomview.CurrentView = RoomviewPlugin.ViewStyles.List Then
            PopulateTreeView()
            If tvConts.SelectedNode IsNot Nothing Then
                ListChildren(CType(tvConts.SelectedNode.Tag, Container))
            End If
        End If
    End Sub

    Private Sub tcMain_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tcMain.SelectionChanged
        If tcMain.SelectedIndex = 0 Then
            ' Graphical View
            If Me.Roomview Is Nothing = False Then
                Me.Roomview._CurrentView = RoomviewPlugin.ViewStyles.Graphical
            End If
            pnlGraphical.BringToFront()
        Else
            ' List View
            If Me.Roomview Is Nothing = False Then
                Me.Roomview._CurrentView = RoomviewPlugin.ViewStyles.List
            End If
            PopulateTreeView()
            ' Right after switching, the list shows the root container's computers whatever node
            ' was selected before.
            ListChildren(Roomview.RootContainer)
            pnlList.BringToFront()
            ' Returns the toolbar to tab 0; if another tab was active, its handler calls
            ' CancelSelection so no draw mode stays armed.
            tcToolbar.SelectedIndex = 0

        End If
    End Sub

#Region " Windows Form Designer generated code "

    'Erforderlich für Windows Form-Designer-Unterstützung
    Public Sub New(ByVal RoomviewPlugin As RoomviewPlugin)
        MyBase.New()

        'HINWEIS: Die folgende Prozedur is für den Windows Form-Designer erforderlich.
        'Sie kann mit dem Windows Form-Designer modifiziert werden.  
        'Die Verwendung des Code-Editors zur Bearbeitung ist nicht möglich.
        InitializeComponent()
        ' Mono takes the anchor distances anew when a window is made with no room (the main window opening small with the log docked), so the views would cover the strip for good; the room view keeps at least the height of its strips.
        MainForm.MinimumSize = New Size(0, MainForm.Height - pnlGraphical.Height)
        ' The base container is named after the software and given a fixed 1400 x 700 size inside
        ' pnlCont.
        Me.BaseCont = New BaseContainer(RoomviewPlugin)
        Me.BaseCont.Name = SolbeLio.CommTeaching.Plugins.CommBase.Localization.CurrentSoftwareName
        Me.BaseCont.Size = New Size(1400, 700)
        Me.pnlCont.Controls.Add(Me.BaseCont)

        Me.Roomview = RoomviewPlugin
        ' DoInit receives the base container built just above, and the list view is passed over on
        ' the next line.
        Me.Roomview.DoInit(Me.BaseCont)
        Me.Roomview.ListViewCtrl = lvChildren

        ctxTV.MenuCommands.AddRange(New Crownwood.Magic.Menus.MenuCommand() {ctxTV_Rename, ctx_Del})
        ' The plugin's own menu commands sit in this menu, so their clicks are handled by the
        ' plugin.
        ctxLv.MenuCommands.AddRange(New Crownwood.Magic.Menus.MenuCommand() {Me.Roomview.ctx_Connect, Me.Roomview.ctx_Split, ctxLv_Remove, ctxLv_Settings})

        ' Den RootContainer in den TV füllen
        Dim n As New TreeNode(SolbeLio.CommTeaching.Plugins.CommBase.Localization.CurrentSoftwareName)
        ' The root container goes into Tag like every other node, so the handlers can cast any
        ' node's Tag to Container.
        n.Tag = Me.Roomview.RootContainer
        tvConts.Nodes.Add(n)
        ' The handler is attached only now, after Roomview is set, because it calls into Roomview.
        AddHandler tcToolbar.SelectionChanged, AddressOf tcToolbar_SelectionChanged
    End Sub

#End Region

    ''' <summary>
    ''' Creates the form without InitializeComponent and without a plugin, so Roomview stays
    ''' Nothing.
    ''' </summary>
    Public Sub New()
    End Sub

    Private Sub tvConts_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvConts.MouseUp
        ' Button is a flag value, so the And result is nonzero, and thus True, whenever the right
        ' button is among those reported.
        If e.Button And MouseButtons.Right Then
            ctxTV.Dismiss()
            ctxTV.TrackPopup(tvConts.PointToScreen(New Point(e.X, e.Y)))
        End If
    End Sub

    Private Sub ctx_Del_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctx_Del.Click
        ' The root node cannot be deleted; any other selected node's container is removed and the
        ' tree rebuilt.
        If tvConts.Nodes(0).IsSelected = False Then
            Me.Roomview.RemoveChild(CType(tvConts.SelectedNode.Tag, Child), True)
            PopulateTreeView()
        Else
            MsgBox("Sie können diesen Raum nicht löschen.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Raum entfernen")
        End If
    End Sub

    Private Sub ctxTV_Rename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxTV_Rename.Click
        ' Starts in-place editing, which goes through BeforeLabelEdit, where the root node is
        ' refused, and then AfterLabelEdit.
        tvConts.SelectedNode.BeginEdit()
    End Sub

#Region "ListView-Events"
    Private Sub lvChildren_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvChildren.SelectedIndexChanged
        ' With several rows the selection is rebuilt from scratch: cleared, then each selected
        ' computer added.
        If lvChildren.SelectedItems.Count > 1 Then
            ' Es sind mehr als 1 Computer in der LV selektiert
            Me.Roomview.SelectedItems.Clear()
            For Each it As ListViewItem In lvChildren.SelectedItems
                Me.Roomview.SelectedItems.Add(CType(it.Tag, Computer))
            Next
        ElseIf lvChildren.SelectedItems.Count = 1 Then
            ' Ist nur 1 Computer in der LV selektiert
            Me.Roomview.SelectedItems.SetSingleSelection(CType(lvChildren.SelectedItems(0).Tag, Computer))
        Else
            ' Nichts in der LV selektiert => selektiert wird der in der TV - ist nähmlich immer nur 1 Knoten sichtbar selektiert
            If tvConts.SelectedNode Is Nothing = True Then
                ' Wenn es keinen Knoten gibt im TV, ist er selektiert
                Me.Roomview.SelectedItems.SetSingleSelection(Roomview.RootContainer)
            Else
                Me.Roomview.SelectedItems.SetSingleSelection(CType(tvConts.SelectedNode.Tag, Container))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same popup handling as the tree, placed at the mouse position in screen coordinates.
    ''' </summary>
    Private Sub lvChildren_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvChildren.MouseUp
        If e.Button And MouseButtons.Right Then
            ctxLv.Dismiss()
            ctxLv.TrackPopup(lvChildren.PointToScreen(New Point(e.X, e.Y)))
        End If
    End Sub
#End Region

    Private Sub ctxLv_Remove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxLv_Remove.Click
        ' After the plugin removes the selected items, the list is rebuilt for the current tree
        ' node, or for the root container when no node is selected.
        Me.Roomview.RemoveFromSelection()

        If tvConts.SelectedNode Is Nothing = True Then
            ListChildren(Roomview.RootContainer)
        Else
            ListChildren(CType(tvConts.SelectedNode.Tag, Container))
        End If
    End Sub

    Private Sub ctxLv_Settings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxLv_Settings.Click
        ' Settings are handled by the plugin's own handler, and the list is refreshed afterwards
        ' so changes to names or state appear.
        Me.Roomview.ctx_Settings_Click(sender, e)

        If tvConts.SelectedNode Is Nothing = True Then
            ListChildren(Roomview.RootContainer)
        Else
            ListChildren(CType(tvConts.SelectedNode.Tag, Container))
        End If
    End Sub


    ''' <summary>
    ''' Tab 1 draws a computer, tab 2 a room; tab 0 ("Markieren") selects again.
    ''' </summary>
    Private Sub tcToolbar_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Select Case tcToolbar.SelectedIndex
            Case 1
                ' The plugin is given the method that builds a computer from the rectangle drawn
                ' next; tab 2 does the same for a room.
                Roomview.StartSelection(AddressOf Roomview.AddComputerByRect)
            Case 2
                Roomview.StartSelection(AddressOf Roomview.AddContainerByRect)
            Case Else
                Roomview.CancelSelection()
        End Select
    End Sub

    Private Sub RV_AddByRectComplete() Handles Roomview.AddByRectComplete
        ' Once a shape is drawn, going back to tab 0 fires tcToolbar_SelectionChanged, which
        ' cancels the draw mode.
        tcToolbar.SelectedIndex = 0
    End Sub

    Private Sub MainForm_Hiding(ByRef CancelHide As Boolean) Handles MyBase.Hiding
        ' Every hide request is refused, so this docked window cannot be closed away.
        CancelHide = True
    End Sub

    Private Sub BasecontDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BasecontDown.Click
        ' With nothing selected, the root container is added so the main menu has something to act
        ' on.
        If Me.Roomview.SelectedItems.Count = 0 Then
            Me.Roomview.SelectedItems.Add(Me.Roomview.RootContainer)
        End If
        Me.Roomview.ctxMain.Dismiss()
        ' Opens the plugin's main menu at the lower left corner of the button, converted to screen
        ' coordinates.
        Me.Roomview.ctxMain.TrackPopup(BasecontDown.PointToScreen(New Point(0, BasecontDown.Height)))
    End Sub
End Class
End Namespace
