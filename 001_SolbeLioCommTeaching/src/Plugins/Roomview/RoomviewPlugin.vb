' Shows the admin's computers and rooms as a room view. Rooms are containers, and each item is
' held twice: once in one flat collection and once as a control nested inside its parent
' container, so every add, move, rename or removal updates both. OnInsert builds the menus, the
' docked form and the default screen, loads the saved layout, and then starts multicast
' authorization. Authorized hosts are queued, placed automatically if enabled, and connected
' through an asynchronous DNS resolver that registers them with the base networking plugin. That
' plugin's connection and certificate events update the computers, the layout is written back on
' config save, and OnBeforeRemove tears it all down.
Imports System.Net, System.Threading
Imports SolbeLio.CommTeaching.Plugins.Roomview.GUI
Imports SolbeLio.CommTeaching.Plugins.SoftWare
Imports SolbeLio.CommTeaching.Plugins.CommBase
Imports SolbeLio.CommTeaching.Plugins.Logging
Imports SolbeLio.CommTeaching.Plugins.CmdLineOptions
Imports SolbeLio.CommTeaching.Engine
Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking
Imports SolbeLio.CommTeaching.Engine.Networking
Imports SolbeLio.CommTeaching.Engine.Networking.Authorization

Namespace Plugins.Roomview
''' <summary>
''' Only does work in the admin software: OnInsert and OnBeforeRemove both return early otherwise,
''' so on other installs almost every field stays Nothing.
''' </summary>
Public NotInheritable Class RoomviewPlugin
    Inherits CommBase.PluginPrototypes.CommPluginPrototype

    'Listview oder Rasteransicht sind möglich.
    Public Enum ViewStyles
        Graphical
        List
    End Enum

    'Der aktuelle Stil der Raumansicht.
    Public ReadOnly Property CurrentView() As ViewStyles
        Get
            Return _CurrentView
        End Get
    End Property

    ''' <summary>
    ''' The base networking plugin that owns the sockets; computers are registered in it under their
    ''' display name, which is why a rename removes the socket and connects again.
    ''' </summary>
    Friend WithEvents BasePlug As BasePlugin

    ''' <summary>
    ''' Backing field for CurrentView; Friend so other classes of the plugin can switch the style.
    ''' </summary>
    Friend _CurrentView As ViewStyles

#Region " Menu "

    'Das Rechtsklickmenu.
    Friend ctxMain As Crownwood.Magic.Menus.PopupMenu

    'Bei den Splittern handelt es sich um simple Menuseparatoren.
    Friend ctx_Split As Crownwood.Magic.Menus.MenuCommand
    Private ctx_Split2 As Crownwood.Magic.Menus.MenuCommand

    'Ansicht - beinhaltet alle angeschlossenen ComputerScreens.
    Private ctx_ViewsExt As Crownwood.Magic.Menus.MenuCommand

    'Entfernen von Computern
    Friend WithEvents ctx_Remove As Crownwood.Magic.Menus.MenuCommand

    'Einstellungen eines Computers/Containers
    Friend WithEvents ctx_Settings As Crownwood.Magic.Menus.MenuCommand

    'Die Sicherheitseinstellungen.
    Friend WithEvents ctx_Security As Crownwood.Magic.Menus.MenuCommand

    'Computer die noch nicht verbunden sind manuel verbinden.
    Friend WithEvents ctx_Connect As Crownwood.Magic.Menus.MenuCommand

    'Die Computer im Roomview anordnen.
    Friend WithEvents ctx_Arrange As Crownwood.Magic.Menus.MenuCommand

    'Neu automatisch eingefügte Computer ja oder nein.
    Friend WithEvents ctx_AutoInsert As Crownwood.Magic.Menus.MenuCommand

    'Die Menus, welche später einen andern Kontext beinhalten als das Hauptmenu.
    Friend ctxSmall As Crownwood.Magic.Collections.MenuCommandCollection
    ''' <summary>
    ''' Built in OnInsert from the entries of ctxSmall plus arranging and automatic insertion.
    ''' </summary>
    Friend ctxRoom As Crownwood.Magic.Collections.MenuCommandCollection
    ''' <summary>
    ''' Holds one menu entry per registered computer screen, the same entry objects that go into the
    ''' Ansicht submenu.
    ''' </summary>
    Friend ctxPCViews As Crownwood.Magic.Collections.MenuCommandCollection

#End Region

#Region " PCViews "

    'Alle verfügbaren Views.
    Private PCViews As SortedList

#End Region

    ''' <summary>
    ''' OnBeforeRemove disposes this without a null check, so it is expected to be assigned before
    ''' the plugin is removed.
    ''' </summary>
    Friend ListViewCtrl As GUIExtensions.SortedListView

    ''' <summary>
    ''' The docked form showing the view; created in OnInsert with this plugin and handed to the
    ''' software plugin as an MDI child.
    ''' </summary>
    Private DockFrm As RoomviewForm

#Region " Selection "

    'Wenn dies auf True gesetzt ist, so wird der Benutzer selber Bestimmen, welche Objekten markiert werden sollen.
    Private _DoNotAutoSelectItems As Boolean

    ''' <summary>
    ''' Signature of the action run when a user-drawn placement rectangle is finished: the container
    ''' it was drawn in and the rectangle. AddComputerByRect and AddContainerByRect match it.
    ''' </summary>
    Friend Delegate Sub CallBySelection(ByVal Container As Container, ByVal Rect As Rectangle)

    'Wenn eine Funktion nach der Auswahl aufgerufen werden muss.
    Friend FunctionToCallAfterSelect As CallBySelection

    'Der Mauszeiger beim Markieren von Objekten.
    Private _SelectionCursor As Cursor = Cursors.Default
    ''' <summary>
    ''' The view reads this to show a cross while a placement is pending; StartSelection,
    ''' CancelSelection and CompleteSelection are what switch it.
    ''' </summary>
    Public Property SelectionCursor() As Cursor
        Get
            Return _SelectionCursor
        End Get
        Set(ByVal Value As Cursor)
            _SelectionCursor = Value
        End Set
    End Property

    ''' <summary>
    ''' Puts the view into placement mode: the next drawn rectangle is not used for ordinary marking
    ''' but passed to FunctionToCall through CompleteSelection. A second call replaces any action
    ''' still pending.
    ''' </summary>
    Friend Sub StartSelection(ByVal FunctionToCall As CallBySelection)
        SelectionCursor = Cursors.Cross
        DoNotAutoSelectItems = True
        FunctionToCallAfterSelect = FunctionToCall
    End Sub

    ''' <summary>
    ''' Leaves placement mode without running the action; all three pieces of state return to their
    ''' defaults together, so none is left half set.
    ''' </summary>
    Friend Sub CancelSelection()
        SelectionCursor = Cursors.Default
        DoNotAutoSelectItems = False
        FunctionToCallAfterSelect = Nothing
    End Sub

    'Verarbeitet die Auswahl und sorgt, dass das Feedback erhalten bleibt und der Parent erstellt wird. MUSS verwendet werden!
    'Ausserdem wird DoNotAutoSelectItems wieder auf false gesetzt.
    Friend Sub CompleteSelection(ByVal Cont As Container, ByVal Rect As Rectangle)
        'Rückänderungen.
        SelectionCursor = Cursors.Default

        'Funktion aufrufen.
        FunctionToCallAfterSelect.Invoke(Cont, Rect)

        'Funktionenvariable löschen.
        FunctionToCallAfterSelect = Nothing

        'Wieder Automatik einschalten
        DoNotAutoSelectItems = False
    End Sub

    ''' <summary>
    ''' True while a placement rectangle is awaited; the view then leaves marking to the caller
    ''' instead of selecting the items under the rectangle.
    ''' </summary>
    Public Property DoNotAutoSelectItems() As Boolean
        Get
            Return _DoNotAutoSelectItems
        End Get
        Set(ByVal Value As Boolean)
            _DoNotAutoSelectItems = Value
        End Set
    End Property

    'Gibt an, ob sich in der Auswahl ein Computer befindet.
    Public ReadOnly Property SelectionContainsComputer() As Boolean
        Get
            ' Stops at the first computer found; an empty selection yields False.
            For Each C As Child In SelectedItems
                If TypeOf C Is Computer Then
                    Return True
                End If
            Next

            Return False
        End Get
    End Property

#End Region

#Region " GUIName "

    'Der Name, der dem User angezeigt wird.
    Public Overrides ReadOnly Property GUIName() As String
        Get
            ' Also used as the source name of the log entry written by Load.
            Return "Raumansicht"
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Return "Stellt eine Raumansicht zur Verfügung, die es ermöglicht, die Computer grafisch zu verwalten"
        End Get
    End Property

#End Region

#Region "Children"

    'Der RootContainer
    Public ReadOnly Property RootContainer() As BaseContainer
        Get
            Return _RootContainer
        End Get
    End Property

    'Alle Children.
    Public ReadOnly Property Children() As ChildCollection
        Get
            Return _Children
        End Get
    End Property

    ''' <summary>
    ''' _RootContainer is set once by DoInit. _Children is a flat list of the root, every room and
    ''' every computer at any depth, which is why name and connection lookups search all levels at
    ''' once.
    ''' </summary>
    Private _RootContainer As BaseContainer
    Private _Children As ChildCollection

    'Alle Children, welche derzeit ausgewählt sind.
    Private WithEvents _SelectedItems As ChildCollectionWithConnection
    ''' <summary>
    ''' Its Changed and ComputersChanged events are forwarded as this plugin's SelectionChanged and
    ''' SelectedComputersChanged.
    ''' </summary>
    Public ReadOnly Property SelectedItems() As ChildCollectionWithConnection
        Get
            Return _SelectedItems
        End Get
    End Property

    ''' <summary>
    ''' Registers the root container and puts it first in Children. Everything added later,
    ''' including the loaded layout, is placed relative to RootContainer, so this has to run before
    ''' any add.
    ''' </summary>
    Friend Sub DoInit(ByVal RootContainer As BaseContainer)
        _RootContainer = RootContainer
        Children.Add(RootContainer)
    End Sub

    'If the SoftwareEdition allows only a limited ammount of computers, then this function returns it. Otherwise, it returns -1.
    Friend Shared ReadOnly Property ComputerLimit() As Integer
        Get
            ' -1 means no limit. The value is compared with the count of all computers: in a small
            ' business edition with 25 computers present, AddComputer throws TooManyComputers, and
            ' Load stops after the 25th saved record; a trial edition allows exactly one.
            Select Case CommBase.Localization.CurrentEdition
                Case CommBase.Localization.CommEditionConstants.CNAEnterprise, CommBase.Localization.CommEditionConstants.CTEnterprise
                    Return -1

                Case CommBase.Localization.CommEditionConstants.CNASmallBusiness, CommBase.Localization.CommEditionConstants.CTSmallBusiness
                    Return 25

                Case CommBase.Localization.CommEditionConstants.CTCampusAndSchool
                    Return -1

                Case CommBase.Localization.CommEditionConstants.CNATrial, CommBase.Localization.CommEditionConstants.CTTrial
                    Return 1
            End Select
        End Get
    End Property

#End Region

#Region " Event-Driven "

#Region " AddByRect "

    ''' <summary>
    ''' Set only while the add dialog is open; PCAuthorized checks it for Nothing, so hosts are not
    ''' auto-added while the user is adding one by hand.
    ''' </summary>
    Private AddComputerFrm As AddComputerForm

    'Fügt einen Computer in die Raumansicht ein - asynchron, Event-Driven wie im Main-Form üblich.
    Public Sub AddComputerByRect(ByVal Container As Container, ByVal Rect As Rectangle)
        ' Runs as the CompleteSelection action: the top left corner of Rect becomes the new
        ' computer's position inside Container.
        AddComputerFrm = New AddComputerForm(Me)
        Dim R As DialogResult = AddComputerFrm.ShowDialog()

        ' Every exit of this method raises AddByRectComplete, so the caller can leave placement
        ' mode whatever the outcome.
        If Not R = DialogResult.OK Then
            'OK-Event des Formulars spricht nicht an. Die Form wird einfach nicht eingefügt.

            RaiseEvent AddByRectComplete()
            AddComputerFrm = Nothing
            Return
        End If

        Dim [Alias] As String = AddComputerFrm.txtAlias.Text
        Dim Net As String = AddComputerFrm.txtNet.Text.ToLower
        Dim Port As Integer = Decimal.ToInt32(AddComputerFrm.numPort.Value)

        ' Zero means the user left the port unset; 0 becomes PortServant.StandardPort, any other
        ' value is kept.
        If Port = 0 Then Port = PortServant.StandardPort

        ' The IP address stays Nothing here; it is filled in when the resolver answers.
        Dim CI As New ConnectionInfo(Net, Port, Nothing)

        ' Cleared before the checks, so an early return does not leave the dialog marked as open
        ' for PCAuthorized.
        AddComputerFrm = Nothing

        ' Comparing a string with Nothing in VB also matches an empty text box.
        If Net = Nothing Then
            MsgBox("Sie müssen eine IP-Addresse oder einen Hostnamen angeben.", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "Keine IP oder kein Host")
            RaiseEvent AddByRectComplete()
            Return
        End If

        ' Without an alias the lower-cased host becomes the display name.
        If [Alias] = Nothing Then
            [Alias] = Net
        End If

        ' Names and connections must be unique over all computers at any depth, since Children is
        ' flat.
        If Children.ContainsComputerByName([Alias]) Then
            MsgBox("Ein Computer mit dem angegebenen Namen existiert bereits. Bitte wählen Sie einen anderen Namen.", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "Neuen Computer hinzufügen")
            RaiseEvent AddByRectComplete()
            Return
        End If

        If Children.ContainsComputerByConnection(CI) Then
            MsgBox("Ein Computer mit dem angegebenen Hostnamen existiert bereits.", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "Neuen Computer hinzufügen")
            RaiseEvent AddByRectComplete()
            Return
        End If

        ' Unlike AddComputer, this path uses Rect's coordinates as they are, without subtracting
        ' the control container's offset.
        Dim NewPC As New Computer(Me, CI)
        ' Added to the flat list first; the name and the default screen are set before the control
        ' is placed in its container.
        Children.Add(NewPC)
        NewPC.Name = [Alias]
        ' ApplyScreen clones the default screen into this computer's own panel.
        ApplyScreen(_DefaultScreen, NewPC)
        Dim Pos As New Point(Rect.X, Rect.Y)
        NewPC.Location = Pos
        ' Three links must stay in step: the control's parent, the container's Children list and
        ' ParentContainer. Dragging, removal and saving all rely on each of them.
        Container.ControlContainer.Controls.Add(NewPC)
        Container.Children.Add(NewPC)
        NewPC.ParentContainer = Container
        NewPC.Show()
        ' BringToFront keeps computers above rooms, which are sent to the back.
        NewPC.BringToFront()
        SelectedItems.SetSingleSelection(NewPC)
        ' ComputerAdded is raised only after the computer is placed and selected, with its final
        ' name.
        DoComputerAdded(NewPC.Name, NewPC)

        ' If this host had already authorized itself and was waiting in the unadded list, it
        ' leaves that list and is connected at once instead of waiting for another announcement.
        Dim Connection As ConnectionInfo = AuthedButNotAddedPCs.GetByHost(CI.Host)
        If Connection IsNot Nothing Then
            AuthedButNotAddedPCs.Remove(Connection)
            RaiseEvent AuthedPCsChanged()
            ConnectComputerManually(NewPC)
        End If

        RaiseEvent AddByRectComplete()
    End Sub

    Public Event AddByRectComplete()


#End Region

#Region " Selection "

    'Der Komponentenwechsel ist beendet.
    Private Sub SelectedItems_SelectionChanged() Handles _SelectedItems.Changed
        RaiseEvent SelectionChanged()
    End Sub

    'Die aktuelle Auswahl von Computern hat sich verändert.
    Private Sub SelectedItems_SelectedComputersChanged() Handles _SelectedItems.ComputersChanged
        RaiseEvent SelectedComputersChanged()
    End Sub

    'Eigentlich verbergen sich ein paar Tonnen Protokoll hinter diesem Event - es wird streng eingehalten.
    Public Event SelectionChanged()

#End Region

#Region " Collection "

    ''' <summary>
    ''' Raised through the private Do helpers: ComputerAdded after a computer is placed,
    ''' ComputerRemoved after it has left every collection but before it is disposed, so handlers
    ''' can still read its name.
    ''' </summary>
    Public Event ComputerAdded(ByVal Name As String, ByVal Computer As Computer)
    Public Event ComputerRemoved(ByVal Name As String, ByVal Computer As Computer)


    Public Event ComputerUpdated(ByVal OldName As String, ByVal NewName As String, ByVal OldHostname As String, ByVal NewHostname As String)

    ''' <summary>
    ''' Raised once at the end of Load, after the whole saved layout is in place.
    ''' </summary>
    Public Event UpdateList()

    Private Sub DoUpdateList()
        RaiseEvent UpdateList()
    End Sub

#End Region

#End Region

#Region " Collection "

#Region " Add Computer "

    ''' <summary>
    ''' Loaded from the AutoInsert config entry with True as default, mirrored by the check mark of
    ''' ctx_AutoInsert and written back by Save.
    ''' </summary>
    Private AutoAddComputersEnabled As Boolean

    ''' <summary>
    ''' Raised whenever the list of authorized but not yet added hosts changes, so a view of that
    ''' list can refresh.
    ''' </summary>
    Friend Event AuthedPCsChanged()
    Public Event SelectedComputersChanged()

    'Löst die Events ComputerAdded, ComputerRemoved und ComputerUpdated aus.
    Private Sub DoComputerAdded(ByVal Name As String, ByVal Computer As Computer)
        RaiseEvent ComputerAdded(Name, Computer)
    End Sub

    Private Sub DoComputerRemoved(ByVal Name As String, ByVal Computer As Computer)
        RaiseEvent ComputerRemoved(Name, Computer)
    End Sub

    Private Sub DoComputerUpdated(ByVal OldName As String, ByVal NewName As String, ByVal OldHostname As String, ByVal NewHostname As String)
        RaiseEvent ComputerUpdated(OldName, NewName, OldHostname, NewHostname)
    End Sub

    ''' <summary>
    ''' The checks run in order and the first failure throws an RVException with its code. Pos is in
    ''' the coordinates of Container itself; the offset of its control container is subtracted
    ''' before placing. Example: Pos (200, 150) in a room whose control container sits at (4, 24)
    ''' puts the computer at (196, 126). Load and AutoAddComputers rely on this, Load by adding the
    ''' offset first.
    ''' </summary>
    Public Function AddComputer(ByVal Name As String, ByVal Connection As ConnectionInfo, ByVal Container As Container, ByVal Pos As Point) As Computer
        If Container Is Nothing Then
            Throw New RVException(RVException.ExCodes.ContainerIsNothing)

        ElseIf Connection.Host = Nothing Then
            Throw New RVException(RVException.ExCodes.PCHostnameIsEmpty)

        ElseIf Name = Nothing Then
            Throw New RVException(RVException.ExCodes.PCNameIsEmpty)

        ElseIf Children.ContainsComputerByName(Name) Then
            Throw New RVException(RVException.ExCodes.PCNameAlreadyExists)

        Else

            ' The new connection is compared with every existing computer in both comparison modes
            ' of ConnectionInfo.Equals; a match in either throws HostnameAlreadyExists.
            For Each Child As Child In Children
                If TypeOf Child Is Computer Then
                    Dim Comp As Computer = DirectCast(Child, Computer)

                    If Comp.Connection.Equals(Connection, True, False) OrElse Comp.Connection.Equals(Connection, False, True) Then
                        Throw New RVException(RVException.ExCodes.HostnameAlreadyExists)
                    End If

                End If
            Next

            ' ComputerCount counts the computers already present: with a limit of 1, the first add
            ' passes at count 0 and the second throws at count 1.
            If ComputerLimit > -1 AndAlso Children.ComputerCount >= ComputerLimit Then
                Throw New RVException(RVException.ExCodes.TooManyComputers)
            End If

            Dim NewPC As New Computer(Me, Connection)
            Children.Add(NewPC)
            NewPC.Name = Name
            ApplyScreen(_DefaultScreen, NewPC)
            Pos.X -= Container.ControlContainer.Left
            Pos.Y -= Container.ControlContainer.Top
            NewPC.Location = Pos
            Container.ControlContainer.Controls.Add(NewPC)
            Container.Children.Add(NewPC)
            NewPC.ParentContainer = Container
            NewPC.Show()
            NewPC.BringToFront()
            ' The new computer becomes the only selected item.
            SelectedItems.SetSingleSelection(NewPC)

            DoComputerAdded(NewPC.Name, NewPC)
            Return NewPC
        End If
    End Function

    ''' <summary>
    ''' Places an existing container object, which must already have its control container. Pos is
    ''' converted as in AddComputer, and a duplicate object or a container name already used
    ''' anywhere throws ContainerAlreadyExists. Load uses this to rebuild the saved rooms.
    ''' </summary>
    Public Sub AddContainer(ByVal Name As String, ByVal NewContainer As Container, ByVal Container As Container, ByVal Pos As Point)
        'Add a container to the children

        If NewContainer Is Nothing Then
            Throw New RVException(RVException.ExCodes.NewContainerIsNothing)

        ElseIf NewContainer.ControlContainer Is Nothing Then
            Throw New RVException(RVException.ExCodes.ContainerDoesNotHaveControlContainer)

        ElseIf Container Is Nothing Then
            Throw New RVException(RVException.ExCodes.ContainerIsNothing)

        ElseIf Children.Contains(NewContainer) OrElse Children.ContainsContainerByName(Name) Then
            Throw New RVException(RVException.ExCodes.ContainerAlreadyExists)

        Else
            Children.Add(NewContainer)
            NewContainer.Name = Name
            Pos.X -= Container.ControlContainer.Left
            Pos.Y -= Container.ControlContainer.Top
            NewContainer.Location = Pos
            Container.ControlContainer.Controls.Add(NewContainer)
            NewContainer.Visible = True
            NewContainer.ParentContainer = Container
            Container.Children.Add(NewContainer)
            NewContainer.Show()
            ' SendToBack keeps rooms beneath the computers and rooms already in the parent.
            NewContainer.SendToBack()
            SelectedItems.SetSingleSelection(NewContainer)
        End If
    End Sub

    'Fügt einen Raum in die Raumansicht ein - asynchron, Event-Driven wie im Main-Form üblich.
    Public Sub AddContainerByRect(ByVal Container As Container, ByVal Rect As Rectangle)
        ' Runs as the CompleteSelection action. The Room object is created before the dialog, but
        ' it is only added to the view once the name checks pass.
        Dim AddRoomForm As New AddRoomForm()
        Dim NewCont As New Room(Me)
        Dim R As DialogResult = AddRoomForm.ShowDialog()

        ' Only Cancel aborts; any other dialog result goes on to the name checks.
        If R = DialogResult.Cancel Then
            'OK-Event des Formulars spricht nicht an. Die Form wird einfach nicht eingefügt.

            RaiseEvent AddByRectComplete()
            Return
        End If

        Dim Name As String = AddRoomForm.txtName.Text

        ' Every exit raises AddByRectComplete, as in AddComputerByRect.
        If Children.ContainsContainerByName(Name) Then
            MsgBox("Ein Raum mit dem angegebenen Namen ist bereits vorhanden, bitte geben Sie einen anderen Namen an.", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "Neuen Raum hinzufügen")
            RaiseEvent AddByRectComplete()
            Return
        End If

        If Name = "" Then
            MsgBox("Sie haben keinen Namen eingegeben. Der Computer wird nicht eingefügt.", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "Neuen Raum hinzufügen")
            RaiseEvent AddByRectComplete()
            Return
        End If

        Children.Add(NewCont)

        NewCont.Name = Name
        ' Rect is used as given, in the coordinates of Container's control container, with no
        ' offset subtracted.
        NewCont.Location = Rect.Location
        NewCont.Size = Rect.Size

        ' A room is at least 100 by 100; a 40 by 250 drag becomes a 100 by 250 room.
        If NewCont.Width < 100 Then NewCont.Width = 100
        If NewCont.Height < 100 Then NewCont.Height = 100

        Container.ControlContainer.Controls.Add(NewCont)
        NewCont.Visible = True
        Container.Children.Add(NewCont)
        NewCont.ParentContainer = Container

        'Neue Computer des Containers einreihen.
        Dim TmpCol As New ChildCollection
        ' Adopts the direct children of Container that lie strictly inside Rect. All four edges
        ' must be inside, so an item touching the rectangle's border stays where it is. Adopted
        ' items get the new room as parent, their positions converted and clamped at zero.
        For Each Ctrl As Control In Container.Children
            If Ctrl IsNot NewCont Then
                If TypeOf Ctrl Is Container Then
                    Dim Cont As Container = DirectCast(Ctrl, Container)

                    If Cont.Left > Rect.Left AndAlso Cont.Top > Rect.Top AndAlso _
                       Cont.Right < Rect.Right AndAlso Cont.Bottom < Rect.Bottom Then
                        TmpCol.Add(Cont)
                        NewCont.Children.Add(Cont)
                        ' Converts from the old control container to the new room's control
                        ' container through screen coordinates, so the item stays where it was on
                        ' screen.
                        Cont.Location = NewCont.ControlContainer.PointToClient(Container.ControlContainer.PointToScreen(Cont.Location))

                        If Cont.Left < 0 Then Cont.Left = 0
                        If Cont.Top < 0 Then Cont.Top = 0

                        Cont.ParentContainer = NewCont
                        NewCont.ControlContainer.Controls.Add(Cont)
                    End If

                ElseIf TypeOf Ctrl Is Computer Then
                    Dim CompSock As Computer = DirectCast(Ctrl, Computer)

                    If CompSock.Left > Rect.Left AndAlso CompSock.Top > Rect.Top AndAlso _
                       CompSock.Right < Rect.Right AndAlso CompSock.Bottom < Rect.Bottom Then
                        TmpCol.Add(CompSock)
                        NewCont.Children.Add(CompSock)
                        CompSock.Location = NewCont.ControlContainer.PointToClient(Container.ControlContainer.PointToScreen(CompSock.Location))

                        If CompSock.Left < 0 Then CompSock.Left = 0
                        If CompSock.Top < 0 Then CompSock.Top = 0

                        CompSock.ParentContainer = NewCont
                        NewCont.ControlContainer.Controls.Add(CompSock)
                    End If
                End If
            End If
        Next

        'Gupfen löschen.
        For Each Child As Child In TmpCol
            ' Removal from Container.Children is delayed until after the loop, because the loop
            ' above enumerates that same collection.
            If Container.Children.Contains(Child) Then
                Container.Children.Remove(Child)
            End If
        Next

        NewCont.Show()
        NewCont.SendToBack()
        SelectedItems.SetSingleSelection(NewCont)

        RaiseEvent AddByRectComplete()
    End Sub

    ''' <summary>
    ''' Pos is converted as in AddComputer and then clamped at zero. Unlike the other add methods,
    ''' this neither sets the selection nor raises an event.
    ''' </summary>
    Public Sub AddChild(ByVal NewChild As Child, ByVal Container As Container, ByVal Pos As Point)
        'Add a generic child to the children. This method should only be used in very unique situations, because
        'it bypasses all sorts of checks that have to be done. However, it was necessary for implementing container
        'resizing directly related action inversion without the necessity to create a fully fledged class.
        If NewChild Is Nothing Then
            Throw New RVException(RVException.ExCodes.NewChildIsNothing)

        ElseIf Container Is Nothing Then
            Throw New RVException(RVException.ExCodes.ContainerIsNothing)

        ElseIf Children.Contains(NewChild) Then
            Throw New RVException(RVException.ExCodes.ContainerAlreadyExists)

        Else
            Try
                Children.Add(NewChild)
                NewChild.Name = Name
                Pos.X -= Container.ControlContainer.Left
                Pos.Y -= Container.ControlContainer.Top

                ' Clamping keeps the child inside its parent when subtracting the offset goes
                ' negative: Pos.X 2 with an offset of 4 gives -2, which is stored as 0.
                If Pos.X < 0 Then Pos.X = 0
                If Pos.Y < 0 Then Pos.Y = 0

                NewChild.Location = Pos
                Container.ControlContainer.Controls.Add(NewChild)
                Container.Children.Add(NewChild)
                NewChild.ParentContainer = Container
                NewChild.Show()
                NewChild.BringToFront()
            Catch ex As Exception
                Throw ex
            End Try
        End If
    End Sub

#End Region

#Region " Remove Component "

    ''' <summary>
    ''' Always takes item 0 and loops until the selection is empty, because RemoveChild changes the
    ''' selection while it runs.
    ''' </summary>
    Public Sub RemoveFromSelection()
        Do While SelectedItems.Count > 0
            Dim C As Child = SelectedItems.Item(0)

            ' Selecting the root means clearing the whole view; the confirmation is asked only
            ' when the root has children.
            If C Is RootContainer Then
                If RootContainer.Children.Count > 0 AndAlso _
                   MsgBox("Möchten Sie tatsächlich alle Computer und Räume aus der Raumansicht entfernen?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Alle Computer und Räume entfernen?") = MsgBoxResult.Yes Then

                    ' False is passed because the root's list is cleared in one step afterwards,
                    ' so it is not changed while being walked.
                    For Each Child As Child In RootContainer.Children
                        RemoveChild(Child, False)
                    Next

                    RootContainer.Children.Clear()
                End If

                ' Clearing the selection ends the loop even when the user declined, so any other
                ' selected items are left in place.
                SelectedItems.Clear()
            Else
                RemoveChild(C, True)
                ' RemoveChild returns early for items that are not Removable; removing the item
                ' here still shrinks the selection, so the loop cannot spin on it.
                If SelectedItems.Contains(C) Then SelectedItems.Remove(C)
            End If
        Loop
    End Sub


    ''' <summary>
    ''' The short overload also detaches the child from its parent's list.
    ''' </summary>
    Public Sub RemoveChild(ByVal Child As Child)
        RemoveChild(Child, True)
    End Sub

    ''' <summary>
    ''' Tears a child down in a fixed order: its subtree, hiding, detaching, network cleanup for
    ''' computers, the plugin's collections, the ComputerRemoved event and finally Dispose.
    ''' </summary>
    Public Sub RemoveChild(ByVal Child As Child, ByVal RemoveFromParent As Boolean)
        'Only call these lines if the code actually wants to remove the child from the collection.
        'Removing from the collection is also important, to remove the children of a container too.
        If Not Child.Removable Then Exit Sub

        ' Children are removed first, depth first. The collection is walked from the end, so a
        ' removed child does not shift the ones still to come. A child that is not Removable keeps its
        ' whole subtree.
        For I As Integer = Child.Children.Count - 1 To 0 Step -1
            RemoveChild(Child.Children.Item(I), True)
        Next

        Child.Hide()

        If RemoveFromParent Then
            ' Skipped when the caller clears the parent's list itself afterwards.
            Child.ParentContainer.Children.Remove(Child)
        End If

        If TypeOf Child Is Computer Then
            Dim Computer As Computer = DirectCast(Child, Computer)

            ' For computers, the logged-on flag and connection state are reset and any pending DNS
            ' request is dropped, so a late resolver answer no longer finds the computer.
            Computer.UserLoggedOn = False

            If WaitingForResolve.Contains(Computer) Then
                WaitingForResolve.Remove(Computer)
            End If

            ' The base plugin keys sockets by computer name.
            If BasePlug.ContainsComputer(Computer.Name) Then
                BasePlug.RemoveComputer(Computer.Name)
            End If

            Computer.ComputerIsOn = False
        End If

        ' The child leaves the selection and the flat list before the event, so handlers see the
        ' final state. The name is still readable because Dispose comes last.
        If SelectedItems.Contains(Child) Then SelectedItems.Remove(Child)
        If Children.Contains(Child) Then Children.Remove(Child)

        If TypeOf Child Is Computer Then
            Dim Comp As Computer = DirectCast(Child, Computer)
            DoComputerRemoved(Comp.Name, Comp)
        End If

        Child.Dispose()
    End Sub

#End Region

#End Region

#Region " Selection "

    'Markiert alle Items innerhalb eines Rects in einem Container.
    Public Sub SelectItemsFromRect(ByVal Rect As Rectangle, ByVal Cont As Container)
        ' A container without a children list leaves the current selection untouched.
        If Cont.Children Is Nothing Then Return

        'Remove all children from the selection
        SelectedItems.Clear()

        ' Only direct children of Cont whose bounds lie fully inside Rect are selected. The
        ' previous selection is dropped before this, even when nothing matches.
        For Each Component As Child In Cont.Children
            If Rect.Contains(Component.Bounds) Then
                SelectedItems.Add(Component)
            End If
        Next
    End Sub

    'Findet den innersten Container zu einem Punkt X im Container Cont.
    Public Function GetContainerFromPoint(ByVal Pos As Point, ByVal Caller As Child) As Container

        ' Pos is in screen coordinates; each container converts it with PointToClient, and only
        ' points strictly inside count, so a point on an edge misses. The first hit in flat-list
        ' order other than Caller wins and is searched further if it has children. When no
        ' container holds the point, the function ends without a Return and yields Nothing.
        For Each Component As Child In Children
            If TypeOf Component Is Container Then
                Dim NewPoint As Point = Component.PointToClient(Pos)

                If Component IsNot Caller AndAlso NewPoint.X > 0 AndAlso NewPoint.Y > 0 AndAlso _
                   NewPoint.X < Component.Width AndAlso _
                   NewPoint.Y < Component.Height Then
                    If Component.Children.Count > 0 Then
                        Return FindBestChildContainer(DirectCast(Component, Container), Pos, Caller)
                    Else
                        Return DirectCast(Component, Container)
                    End If
                End If
            End If
        Next

    End Function

    'Findet den innersten Container zu einer Position auf einem Container.
    Public Function FindBestChildContainer(ByVal ParentContainer As Container, ByVal Position As Point, ByVal Caller As Child) As Container

        ' Walks only the direct children of ParentContainer, skipping Caller, and recurses into
        ' the first container that holds the point. With no hit, ParentContainer itself is the
        ' answer.
        For Each Component As Child In ParentContainer.Children
            If TypeOf Component Is Container AndAlso Component IsNot Caller Then
                Dim Cont As Container = DirectCast(Component, Container)
                Dim NewPoint As Point = Component.PointToClient(Position)

                If NewPoint.X > 0 AndAlso NewPoint.Y > 0 AndAlso _
                   NewPoint.X < Component.Width AndAlso _
                   NewPoint.Y < Component.Height Then
                    If Cont.Children.Count > 0 Then
                        Return FindBestChildContainer(DirectCast(Component, Container), Position, Caller)
                    Else
                        Return DirectCast(Component, Container)
                    End If
                End If
            End If
        Next

        Return ParentContainer
    End Function

    'Nimmt alle Computer ab einem Controleelement gleich welches Typs innerhalb des ParentContainers und gibt eine liste von
    'Computerobjekten zurück.
    Public Function GetAllComputers() As ComputerCollection
        ' Returns every computer at any depth, since Children is flat.
        Dim Bulk As New ComputerCollection

        For Each Child As Child In Children
            If TypeOf Child Is Computer Then
                Bulk.Add(DirectCast(Child, Computer))
            End If
        Next

        Return Bulk
    End Function

    'Nimmt alle Container ab einem Controleelement gleich welches Typs innerhalb des ParentContainers und gibt eine liste von
    'Containerobjekten zurück.
    Public Function GetAllContainers() As ChildCollection
        Dim Bulk As New ChildCollection

        For Each Child As Child In Children
            If TypeOf Child Is Container Then
                Bulk.Add(Child)
            End If
        Next

        Return Bulk
    End Function

    'Nimmt alle Computer eines Children
    Public Sub GetComputersFromChild(ByVal Child As Child, ByVal ConnectedOnly As Boolean, ByVal PCList As ComputerCollection)
        ' Recurses through every child that is not a computer and appends the computers to the
        ' caller's PCList, which is not cleared first. With ConnectedOnly, only computers whose
        ' ComputerIsOn is True are added.
        For Each C As Child In Child.Children
            If TypeOf C IsNot Computer Then
                GetComputersFromChild(C, ConnectedOnly, PCList)
            Else
                Dim PC As Computer = DirectCast(C, Computer)
                If PC.ComputerIsOn OrElse Not ConnectedOnly Then
                    PCList.Add(PC)
                End If
            End If
        Next
    End Sub

    'Gibt eine Liste alles selektierten und verbundenen Computersockets zurück. 
    Public Function GetSelectedCommSockets() As CommSocketList
        ' Uses only the connected selected computers and looks each socket up in the base plugin
        ' by computer name.
        Dim Bulk As New CommSocketList

        For Each Comp As Computer In GetSelectedComputers()
            Bulk.Add(Comp.Name, BasePlug.GetComputer(Comp.Name))
        Next

        Return Bulk
    End Function


    'Nimmt alle Computer die aktuell ausgewählt sind und gibt eine liste von Computerobjekten zurück.
    Public Function GetAllSelectedComputers() As ComputerCollection
        ' All selected computers, connected or not.
        Return GetSelectedComputers(False)
    End Function

    Public Function GetSelectedComputers() As ComputerCollection
        Return GetSelectedComputers(True)
    End Function

    ''' <summary>
    ''' Containers in the selection are skipped; computers inside a selected room are not included.
    ''' </summary>
    Public Function GetSelectedComputers(ByVal ConnectedOnly As Boolean) As ComputerCollection
        Dim Bulk As New ComputerCollection

        If SelectedItems.Count = 0 Then Return Bulk 'Wenn keine Elemente ausgewählt sind, dann nix pr0cessing.

        For Each Component As Child In SelectedItems
            If TypeOf Component Is Computer Then
                Dim C As Computer = DirectCast(Component, Computer)
                If C.ComputerIsOn OrElse Not ConnectedOnly Then Bulk.Add(C)
            End If
        Next

        Return Bulk
    End Function

    'Speichert jedes Element innerhalb der Raumansicht.
    Private Sub Save()
        ' Builds records that each end in !^!, with fields split by |. A room record is
        ' top|left|height|width|name|parent name; a computer record adds host and port. Names and
        ' hosts are Base64 of their UTF-16 bytes, so | or !^! inside them cannot break the format.
        ' Numbers use the invariant culture, so Load parses them the same way on any system.
        Dim SContainers As String         'Beinhaltet alle Raumelemente die gespeichert werden sollen. 
        Dim SPCs As String
        ' An empty array is written when there is nothing to store, so an emptied list overwrites
        ' the old entry.
        Dim NullBytes(-1) As Byte

        Dim SRV As String

        SRV = "-1"

        'Alle Elemente Verarbeiten.
        For Each Child As Child In Children
            If TypeOf Child Is Container Then
                Dim Cont As Container = DirectCast(Child, Container)

                If Cont IsNot RootContainer Then
                    SContainers &= Cont.Top.ToString(Globalization.NumberFormatInfo.InvariantInfo) & _
                                    "|" & Cont.Left.ToString(Globalization.NumberFormatInfo.InvariantInfo) & _
                                    "|" & Cont.Height.ToString(Globalization.NumberFormatInfo.InvariantInfo) & _
                                    "|" & Cont.Width.ToString(Globalization.NumberFormatInfo.InvariantInfo) & _
                                    "|" & Convert.ToBase64String(System.Text.Encoding.Unicode.GetBytes(Cont.Name)) & _
                                    "|" & Convert.ToBase64String(System.Text.Encoding.Unicode.GetBytes(Cont.ParentContainer.Name)) & "!^!"
                Else
                    ' The root record ends with | before the separator, so its parent field splits
                    ' as an empty string, which Load uses to recognize the root.
                    SContainers &= Cont.Top.ToString(Globalization.NumberFormatInfo.InvariantInfo) & "|" & _
                                   Cont.Left.ToString(Globalization.NumberFormatInfo.InvariantInfo) & "|" & _
                                   Cont.Height.ToString(Globalization.NumberFormatInfo.InvariantInfo) & "|" & _
                                   Cont.Width.ToString(Globalization.NumberFormatInfo.InvariantInfo) & "|" & _
                       Convert.ToBase64String(System.Text.Encoding.Unicode.GetBytes(Cont.Name)) & "|!^!"
                End If

            ElseIf TypeOf Child Is Computer Then
                Dim Comp As Computer = DirectCast(Child, Computer)

                ' Positions are the child's Left and Top, relative to its parent's control
                ' container.
                SPCs &= Comp.Top.ToString(Globalization.NumberFormatInfo.InvariantInfo) & "|" & _
                         Comp.Left.ToString(Globalization.NumberFormatInfo.InvariantInfo) & "|" & _
                         Comp.Height.ToString(Globalization.NumberFormatInfo.InvariantInfo) & "|" & _
                         Comp.Width.ToString(Globalization.NumberFormatInfo.InvariantInfo) & "|" & _
                    Convert.ToBase64String(System.Text.Encoding.Unicode.GetBytes(Comp.Name)) & "|" & _
                    Convert.ToBase64String(System.Text.Encoding.Unicode.GetBytes(Comp.ParentContainer.Name)) & "|" & _
                    Convert.ToBase64String(System.Text.Encoding.Unicode.GetBytes(Comp.Connection.Host)) & "|" & _
                    Comp.Connection.Port.ToString(Globalization.NumberFormatInfo.InvariantInfo) & "!^!"

            End If
        Next

        If SRV IsNot Nothing Then
            SoftPlug.SaveIntoConfig(Me.Name, "RV", System.Text.Encoding.Unicode.GetBytes(SRV))
        End If

        If SContainers IsNot Nothing Then
            SoftPlug.SaveIntoConfig(Me.Name, "Conts", System.Text.Encoding.Unicode.GetBytes(SContainers))
        Else
            SoftPlug.SaveIntoConfig(Me.Name, "Conts", NullBytes)
        End If

        If SPCs IsNot Nothing Then
            SoftPlug.SaveIntoConfig(Me.Name, "PCs", System.Text.Encoding.Unicode.GetBytes(SPCs))
        Else
            SoftPlug.SaveIntoConfig(Me.Name, "PCs", NullBytes)
        End If

        ' The certificate is kept in one place only: storing it globally deletes the local copy,
        ' and the reverse. Load looks locally first, so a leftover local copy would otherwise win
        ' over a newer global one.
        If Certificate IsNot Nothing Then
            If StoreCertificateGlobal Then
                SoftPlug.RemoveFromConfig(Name, "Certificate")
                SoftPlug.SaveIntoGlobalConfig(Name, "Certificate", System.Text.Encoding.Unicode.GetBytes(Certificate))
            Else
                SoftPlug.RemoveFromGlobalConfig(Name, "Certificate")
                SoftPlug.SaveIntoConfig(Name, "Certificate", System.Text.Encoding.Unicode.GetBytes(Certificate))
            End If
        End If

        ' Stored as BitConverter's one-byte Boolean; Load reads it back with ToBoolean at offset
        ' 0.
        SoftPlug.SaveIntoConfig(Me.Name, "AutoInsert", BitConverter.GetBytes(AutoAddComputersEnabled))
    End Sub

    ''' <summary>
    ''' True when the certificate lives in the global config; set by Load from where it was found
    ''' and by the security dialog.
    ''' </summary>
    Private StoreCertificateGlobal As Boolean

    'Lädt alle Elemente der Raumansicht. Die Argumente sind dict als Byte-Arrays. Übergibt man bei einem Parameter in der Funktion Nothing, so wird dieser nicht geladen.
    Private Sub Load(ByVal bRV As Byte(), ByVal bConts As Byte(), ByVal bPCs As Byte())
        'Die Zertifizierung der RV laden.

        Dim bCertificate As Byte() = Nothing
        ' Local copy first; only when it is missing is the global store read, which also decides
        ' where Save will write it.
        SoftPlug.LoadFromConfig(bCertificate, Me.Name, "Certificate") 'Zuerst Lokal laden

        If bCertificate Is Nothing Then
            'Lokal kein Zertifikat
            SoftPlug.LoadFromGlobalConfig(bCertificate, Me.Name, "Certificate")
            If bCertificate IsNot Nothing Then
                Try
                    Certificate = System.Text.Encoding.Unicode.GetString(bCertificate)
                    StoreCertificateGlobal = True
                Catch
                End Try
            Else
                ' Without any certificate, an informational log entry tells the user where to
                ' enable one.
                LogPlug.Log(LoggingPlugin.ErrorImportance.Irrelevant, LoggingPlugin.ErrorType.Information, LoggingPlugin.ErrorSource.User, "Zertifizierung nicht aktiviert.", "Klicken Sie mit der rechten Maustaste auf den Hintergrund der Raumansicht und dann auf ""Sicherheit...""", 0, GUIName, "N/A")
            End If
        Else
            'Lokal ein Zertifikat
            Try
                Certificate = System.Text.Encoding.Unicode.GetString(bCertificate)
                StoreCertificateGlobal = False
            Catch
            End Try
        End If

        ' The same variable is reused for the AutoInsert entry.
        bCertificate = Nothing 'Um Zeit zu sparen.
        SoftPlug.LoadFromConfig(bCertificate, Me.Name, "AutoInsert")
        If bCertificate IsNot Nothing Then
            AutoAddComputersEnabled = BitConverter.ToBoolean(bCertificate, 0)
        Else
            ' A missing entry turns automatic insertion on.
            AutoAddComputersEnabled = True
        End If

        ctx_AutoInsert.Checked = AutoAddComputersEnabled


        'Die Computer und Räume einladen.

        If bConts IsNot Nothing Then
            'Tempstring beschaffen.
            If ((bConts Is Nothing) OrElse (bConts.Length = 0)) Then
                'Es wurde im Einstellungscache kein Eintrag gefunden. Also werden ganz einfach alle Standardkomponenten eingeladen.
            Else
                'Alle Daten wurden vorhanden und können nun verarbeitet werden.
                Dim Lines As String() = Split(System.Text.Encoding.Unicode.GetString(bConts), "!^!")
                Dim LineData() As String
                Dim CperInfos As ChildCollection = New ChildCollection
                Dim TmpBounds As Rectangle

                ' Splitting on !^! leaves an empty part after the last separator, so the loop
                ' stops at Length - 2: two records give three parts, and indices 0 and 1 are read.
                For I = 0 To Lines.Length - 2
                    LineData = Split(Lines(I), "|")
                    ' Field order matches Save: top, left, height, width, name, parent.
                    TmpBounds.Y = Integer.Parse(LineData(0), Globalization.NumberFormatInfo.InvariantInfo)
                    TmpBounds.X = Integer.Parse(LineData(1), Globalization.NumberFormatInfo.InvariantInfo)
                    TmpBounds.Height = Integer.Parse(LineData(2), Globalization.NumberFormatInfo.InvariantInfo)
                    TmpBounds.Width = Integer.Parse(LineData(3), Globalization.NumberFormatInfo.InvariantInfo)
                    Dim ParentContName As String = System.Text.Encoding.Unicode.GetString(Convert.FromBase64String(LineData(5)))
                    Dim SelfName As String = System.Text.Encoding.Unicode.GetString(Convert.FromBase64String(LineData(4)))

                    ' An empty parent field marks the root record: only its size and name are
                    ' applied to the root that already exists.
                    If ParentContName = Nothing Then
                        'Bodenecontainer
                        RootContainer.Size = TmpBounds.Size
                        RootContainer.Name = SelfName
                        CperInfos.Add(RootContainer)
                    Else

                        'Normaler Container

                        Dim TmpCont As Room = New Room(Me) With {.Name = SelfName, .Bounds = TmpBounds}
                        TmpCont.Visible = True
                        ' The parent may not be created yet, so a TempContainer that holds only
                        ' the parent's name stands in until all records are read.
                        TmpCont.ParentContainer = New TempContainer(Me, ParentContName)
                        CperInfos.Add(TmpCont)
                    End If
                Next

                ' Second pass: the real parent is found by name among the loaded records, the
                ' placeholder is disposed and AddContainer places the room. The parent's control
                ' container offset is added first because AddContainer subtracts it again, so the
                ' saved relative position survives.
                For Each PCinfo As Container In CperInfos
                    If PCinfo IsNot RootContainer Then
                        Dim ParentContainer As Container = CperInfos.GetByContainerName(DirectCast(PCinfo.ParentContainer, TempContainer).ParentName)
                        PCinfo.ParentContainer.Dispose()
                        PCinfo.Left += ParentContainer.ControlContainer.Left
                        PCinfo.Top += ParentContainer.ControlContainer.Top
                        AddContainer(PCinfo.Name, PCinfo, ParentContainer, PCinfo.Location)
                    End If
                Next

                ' After loading, the root's display name is replaced by the software name,
                ' whatever was saved.
                RootContainer.Name = CommBase.Localization.CurrentSoftwareName

            End If
        End If

        'Die Computer einreihen.
        If bPCs IsNot Nothing Then
            If ((bPCs Is Nothing) OrElse (bPCs.Length = 0)) Then
                'Es wurde kein Eintrag beim PCs-Dict gefunden. Also ist es gut.
            Else
                'Tempstring beschaffen.
                Dim limit As Integer = ComputerLimit

                'Alle Daten wurden vorhanden und können nun verarbeitet werden.
                Dim Lines As String() = Split(System.Text.Encoding.Unicode.GetString(bPCs), "!^!")
                Dim LineData() As String
                For I = 0 To Lines.Length - 2
                    ' Records beyond the edition limit are skipped: with a limit of 25, I = 25 is
                    ' the 26th record and ends the loop.
                    If limit > -1 AndAlso I >= limit Then Exit For
                    LineData = Split(Lines(I), "|")

                    Dim Port As Integer

                    ' Records with only seven fields carry no port and fall back to the standard
                    ' port.
                    If LineData.Length > 7 Then
                        Port = Integer.Parse(LineData(7), Globalization.NumberFormatInfo.InvariantInfo)
                    Else
                        Port = PortServant.StandardPort
                    End If

                    Dim Host As String = System.Text.Encoding.Unicode.GetString(Convert.FromBase64String(LineData(6)))
                    Dim PCName As String = System.Text.Encoding.Unicode.GetString(Convert.FromBase64String(LineData(4)))
                    ' This temporary Computer only carries the parsed values; AddComputer creates
                    ' the real one, and this object is disposed afterwards.
                    Dim Comp As New Computer(Me, New ConnectionInfo(Host.ToLower(), Port, Nothing))
                    Comp.Top = Integer.Parse(LineData(0), Globalization.NumberFormatInfo.InvariantInfo)
                    Comp.Left = Integer.Parse(LineData(1), Globalization.NumberFormatInfo.InvariantInfo)
                    Comp.Height = Integer.Parse(LineData(2), Globalization.NumberFormatInfo.InvariantInfo)
                    Comp.Width = Integer.Parse(LineData(3), Globalization.NumberFormatInfo.InvariantInfo)
                    Comp.Name = PCName

                    Dim ContName As String = System.Text.Encoding.Unicode.GetString(Convert.FromBase64String(LineData(5)))
                    Dim Cont As Container = Children.GetByContainerName(ContName)

                    ' A computer whose room is not found goes into the root.
                    If Cont Is Nothing Then Cont = RootContainer

                    Comp.ParentContainer = Cont
                    ' The offset is added here because AddComputer subtracts it.
                    Comp.Left += Cont.ControlContainer.Left
                    Comp.Top += Cont.ControlContainer.Top

                    Comp.Visible = False

                    ' Any rejection, such as a duplicate name or host or the edition limit,
                    ' silently drops that record.
                    Try
                        AddComputer(Comp.Name, Comp.Connection, Comp.ParentContainer, Comp.Location)
                    Catch
                    End Try

                    Comp.Dispose()
                Next
            End If
        End If

        ' Listeners rebuild their lists once, after everything is loaded; the selection left by
        ' the last add is then cleared.
        DoUpdateList()
        SelectedItems.Clear()
    End Sub

    ''' <summary>
    ''' Renames a container and lets it react through DoNameChanged; only the name check can throw.
    ''' </summary>
    Public Sub UpdateContainer(ByVal Container As Container, ByVal Name As String)
        ' The check takes in every container; keeping the current name is not counted as taken.
        If Name <> Container.Name AndAlso Children.ContainsContainerByName(Name) Then
            Throw New RVException(RVException.ExCodes.ContainerAlreadyExists)
        End If

        Container.Name = Name
        Container.DoNameChanged()

    End Sub

    ''' <summary>
    ''' Applies a new name and connection to a computer in place. NameExists and HostExists include
    ''' the computer itself, so an unchanged name or host counts as existing and is simply not
    ''' reassigned. Whenever the base plugin holds a socket for the computer, that socket is dropped
    ''' and a new connection follows, because the base plugin keys sockets by the old name.
    ''' </summary>
    Public Sub UpdateComputer(ByVal Computer As Computer, ByVal Name As String, ByVal Connection As ConnectionInfo)
        Dim OldName As String = Computer.Name
        Dim OldConnection As ConnectionInfo = Computer.Connection

        ' No change at all returns before anything is touched.
        If OldName = Name AndAlso OldConnection.Equals(Connection) Then Exit Sub

        Dim NameExists As Boolean = Children.ContainsComputerByName(Name)
        Dim HostExists As Boolean = Children.ContainsComputerByConnection(Connection)

        ' Moving to a host that another computer uses throws, while keeping the computer's own
        ' host passes this check.
        If HostExists AndAlso Not Connection.Equals(OldConnection, True, False) Then
            'Der Hostname soll geändert werden, aber existiert bereits.
            Throw New RVException(RVException.ExCodes.HostnameAlreadyExists)
        End If

        If NameExists AndAlso Name <> OldName Then
            'Der Name soll geändert werden, aber einen solchen Computer gibt es bereits.
            Throw New RVException(RVException.ExCodes.PCNameAlreadyExists)
        End If

        Dim Connect As Boolean = Computer.ComputerIsOn AndAlso Not HostExists
        Dim ChangeConnectionInfo As Boolean = Not HostExists
        Dim ChangeName As Boolean = Not NameExists

        If BasePlug.ContainsComputer(Computer.Name) Then
            BasePlug.RemoveComputer(Computer.Name)
            Computer.ComputerIsOn = False
            Connect = True
        End If

        If ChangeName Then
            Computer.Name = Name
            Computer.DoNameChanged()
        End If

        If ChangeConnectionInfo Then
            ' The existing ConnectionInfo object is updated field by field instead of being
            ' replaced, so everything else holding it sees the new values.
            Computer.Connection.IPAddress = Connection.IPAddress
            Computer.Connection.Host = Connection.Host
            Computer.Connection.Port = Connection.Port
            ' ComputerIsOn is cleared so ConnectComputerManually does not return early.
            Computer.ComputerIsOn = False
            Computer.DoHostnameChanged()
        End If

        If Connect Then
            ConnectComputerManually(Computer)
        End If

    End Sub


#End Region


#Region " Authorizer "

    ''' <summary>
    ''' Starts a connection by queuing a DNS lookup of the host. Connected computers and those
    ''' already waiting are ignored, so repeated clicks send one request. MyResolver_Resolved
    ''' receives the answer and finds the computer again by its host string.
    ''' </summary>
    Public Sub ConnectComputerManually(ByVal Computer As Computer)
        If Computer.ComputerIsOn OrElse WaitingForResolve.Contains(Computer) Then Return
        WaitingForResolve.Add(Computer)
        MyResolver.Resolve(Computer.Connection.Host)
    End Sub

    ''' <summary>
    ''' Created at the end of OnInsert, after the saved layout is loaded.
    ''' </summary>
    Friend WithEvents MyAuthorizer As MulticastAuthorizer
    Friend WithEvents MyResolver As AsyncDNSResolver

    ''' <summary>
    ''' Called when a host announces its address, port and name. Names are lower-cased to match the
    ''' stored hosts. A known computer that is off gets connected; an unknown host is queued in
    ''' AuthedButNotAddedPCs and, when automatic insertion is on and no add dialog is open, placed
    ''' at once.
    ''' </summary>
    Private Sub MyAuthorizer_PCAuthorized(ByVal PCName As System.Net.IPAddress, ByVal RemotePort As Integer, ByVal Hostname As String) Handles MyAuthorizer.PCAuthorized
        If Hostname Is Nothing Then
            Exit Sub
        End If

        Hostname = Hostname.ToLower()

        ' An announcement for a host that is already being resolved or already queued changes
        ' nothing.
        If WaitingForResolve.ContainsComputerByHost(Hostname) Then Exit Sub 'Wird schon verbunden.
        If AuthedButNotAddedPCs.ContainsHost(Hostname) Then Exit Sub 'Wurde bereits eingefügt.

        For Each Component As Child In Children
            If TypeOf Component Is Computer Then
                Dim Comp As Computer = DirectCast(Component, Computer)

                ' A computer matches when its host equals the announced address text or hostname,
                ' or when its resolved address equals the announced one; any other computer is
                ' skipped.
                If Comp.Connection.Host = PCName.ToString() OrElse Comp.Connection.Host = Hostname Then
                    'Das hänget bereits
                ElseIf Comp.Connection.IPAddress Is Nothing OrElse Not Comp.Connection.IPAddress.Equals(PCName) Then
                    'IP-Addresse ist verschieden.
                    Continue For
                End If

                'Computer bereits vorhanden, aber nicht verbunden.
                If Not Comp.ComputerIsOn Then
                    ' Known but disconnected: resolve and connect it. The first matching computer
                    ' ends the handler either way.
                    WaitingForResolve.Add(Comp)
                    MyResolver.Resolve(Comp.Connection.Host)
                End If

                Return
            End If
        Next

        'Computer muss noch eingereiht werden.
        AuthedButNotAddedPCs.Add(New ConnectionInfo(Hostname, RemotePort, PCName))
        If AddComputerFrm Is Nothing AndAlso AutoAddComputersEnabled Then AutoAddComputers()
        RaiseEvent AuthedPCsChanged()
    End Sub

    ''' <summary>
    ''' Works the queue from its head: each pass reads item 0 and removes it, on the skip path or in
    ''' Finally, so the number of passes fixed at the start empties the queue.
    ''' </summary>
    Private Sub AutoAddComputers()
        If AuthedButNotAddedPCs.Count = 0 Then Exit Sub

        'Die zu einsortierenden PCs abarbeiten.
        For I = 0 To AuthedButNotAddedPCs.Count - 1
            Dim PC As ConnectionInfo = AuthedButNotAddedPCs(0)

            ' Hosts already in the view are dropped without adding.
            If Children.ContainsComputerByConnection(PC) Then
                AuthedButNotAddedPCs.Remove(PC)
                Continue For
            End If

            Dim PCName As String = PC.Host

            Dim PCNameSuffix As Integer

            ' A name that is taken gets a number: host pc7, with pc7 and pc7 #1 taken, becomes pc7
            ' #2.
            While Children.ContainsComputerByName(PCName)
                PCNameSuffix += 1
                PCName = PC.Host & " #" & PCNameSuffix.ToString()
            End While

            'Einen geeigneten Pos finden.
            Dim PosX As Integer = 16
            Dim PosY As Integer = 16

            If RootContainer.Children.Count > 0 Then
                Dim Exaxt As Boolean = True

                Do
                    Exaxt = False

                    For Each C As Child In RootContainer.Children
                        If C.Bounds.IntersectsWith(New Rectangle(PosX - 16, PosY - 16, 128 + 16, 128 + 16)) Then
                            PosX = C.Bounds.Right

                            Exaxt = True
                        End If
                    Next

                    If Exaxt Then
                        If (PosX + 128) > RootContainer.ControlContainer.Width Then
                            PosX = 16
                            PosY += 16
                        Else
                            PosX += 16
                        End If
                    End If

                Loop While Exaxt
            Else
                PosX = 16
                PosY = 16
            End If

            Try
                ' Any failure of AddComputer, such as the edition limit, is ignored; Finally still
                ' takes the host off the queue. A successful add connects the new computer at
                ' once.
                ConnectComputerManually(AddComputer(PCName, PC, RootContainer, New Point(PosX, PosY)))
            Catch
            Finally
                AuthedButNotAddedPCs.Remove(PC)
            End Try

        Next

    End Sub

    ''' <summary>
    ''' Undoes pending work for a host that withdrew: it leaves the waiting list and the unadded
    ''' queue, so a later DNS answer connects nothing. Computers already in the view stay there.
    ''' </summary>
    Private Sub MyAuthorizer_PCDeAuthorized(ByVal PCName As System.Net.IPAddress, ByVal RemotePort As Integer, ByVal Hostname As String) Handles MyAuthorizer.PCDeAuthorized
        If Hostname = Nothing Then
            Exit Sub
        End If

        Hostname = Hostname.ToLower()

        Dim R As Computer = WaitingForResolve.GetByComputerHost(Hostname)

        If R IsNot Nothing Then
            WaitingForResolve.Remove(R)
        End If

        Dim Connection As ConnectionInfo = AuthedButNotAddedPCs.GetByHost(Hostname)

        If Connection IsNot Nothing Then
            AuthedButNotAddedPCs.Remove(Connection)
            RaiseEvent AuthedPCsChanged()
        End If

    End Sub

#End Region

#Region " Resolver "

    ''' <summary>
    ''' Computers with a DNS lookup in flight; membership prevents duplicate lookups and lets the
    ''' answer be matched back by host.
    ''' </summary>
    Friend WaitingForResolve As ComputerCollection
    ''' <summary>
    ''' Hosts that authorized but are not in the view; resolver answers fill in their address.
    ''' </summary>
    Friend AuthedButNotAddedPCs As ConnectionInfoCollection

    ''' <summary>
    ''' Runs on the UI thread, since the resolver marshals its answers there. Both lists are matched
    ''' by the host string that was resolved. On success the computer gets the address and is
    ''' registered in the base plugin with its port and the current certificate; on failure the
    ''' pending entries are dropped and the user is told.
    ''' </summary>
    Private Sub MyResolver_Resolved(ByVal SuccessFull As Boolean, ByVal Name As String, ByVal IP As System.Net.IPAddress) Handles MyResolver.Resolved
        Dim PC As Computer = WaitingForResolve.GetByComputerHost(Name)
        Dim PC2 As ConnectionInfo = AuthedButNotAddedPCs.GetByHost(Name)

        If SuccessFull Then

            If PC IsNot Nothing Then
                PC.Connection.IPAddress = IP

                Try
                    BasePlug.AddComputer(PC.Name, New IPEndPoint(IP, PC.Connection.Port), Certificate)
                Catch ex As BasePlugin.ComputerAlreadyAddedException
                    MsgBox("Der Computer wurde bereits hinzugefügt.", MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "Computer bereits vorhanden")
                Catch ex2 As BasePlugin.CouldntResolveException
                    MsgBox("Der Computer wurde im Netzwerk nicht gefunden.", MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "Computer nicht gefunden")
                End Try

                ' Removed after the attempt, whether or not the base plugin accepted it.
                WaitingForResolve.Remove(PC)
            End If

            If PC2 IsNot Nothing Then
                PC2.IPAddress = IP
            End If

        Else
            If PC IsNot Nothing Then WaitingForResolve.Remove(PC)

            If PC2 IsNot Nothing Then
                AuthedButNotAddedPCs.Remove(PC2)
                RaiseEvent AuthedPCsChanged()
            End If

            MsgBox("Der Computer """ & Name & """ konnte im Netzwerk nicht gefunden werden.", MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "Computer nicht gefunden.")
        End If
    End Sub

#End Region

#Region " Main-Methods "

    ''' <summary>
    ''' The software plugin is fetched first because it decides whether this is the admin software;
    ''' on other installs nothing else is created.
    ''' </summary>
    Public Overrides Sub OnInsert()
        SoftPlug = DirectCast(Me.PluginInterface.GetPlugin(SoftPlugin.DefaultName), SoftPlugin)

        If Not SoftPlug.IsAdminSoftware Then
            Exit Sub
        End If

        _Children = New ChildCollection

        AuthedButNotAddedPCs = New ConnectionInfoCollection
        WaitingForResolve = New ComputerCollection

        _SelectedItems = New ChildCollectionWithConnection

        'Funktionsteil initialisieren.
        ctxMain = New Crownwood.Magic.Menus.PopupMenu
        ctx_Split = New Crownwood.Magic.Menus.MenuCommand("-")
        ctx_Split2 = New Crownwood.Magic.Menus.MenuCommand("-")
        ctx_ViewsExt = New Crownwood.Magic.Menus.MenuCommand("Ansicht")
        ctx_Remove = New Crownwood.Magic.Menus.MenuCommand("Entfernen")
        ctx_Settings = New Crownwood.Magic.Menus.MenuCommand("Einstellungen...")
        ctx_Security = New Crownwood.Magic.Menus.MenuCommand("Sicherheit...")
        ctx_Connect = New Crownwood.Magic.Menus.MenuCommand("Verbinden")
        ctx_Arrange = New Crownwood.Magic.Menus.MenuCommand("Computer anordnen")
        ctx_AutoInsert = New Crownwood.Magic.Menus.MenuCommand("Automatisch einfügen")

        ctxSmall = New Crownwood.Magic.Collections.MenuCommandCollection
        ctxRoom = New Crownwood.Magic.Collections.MenuCommandCollection
        ctxPCViews = New Crownwood.Magic.Collections.MenuCommandCollection

        ' The main and small menus share the same command objects, so a state set on one command,
        ' such as the automatic insertion check mark, is the same in both.
        ctxMain.MenuCommands.AddRange(New Crownwood.Magic.Menus.MenuCommand() {ctx_Connect, ctx_Split, ctx_Remove, ctx_Security, ctx_Settings, ctx_Split, ctx_ViewsExt, ctx_Split2, ctx_Arrange, ctx_AutoInsert})
        ctxSmall.AddRange(New Crownwood.Magic.Menus.MenuCommand() {ctx_Connect, ctx_Split, ctx_Remove, ctx_Settings, ctx_Security, ctx_Split, ctx_ViewsExt})

        ctxRoom.Clear()
        DockFrm = New RoomviewForm(Me)

        PCViews = New SortedList
        ' The default screen gets a menu entry like any other; ApplyScreen clones it for each
        ' computer.
        _DefaultScreen = New GUI.DefaultScreen(Me)
        RegisterComputerScreen(_DefaultScreen)

        ' The room menu is the small menu plus arranging and automatic insertion.
        For Each Men As Crownwood.Magic.Menus.MenuCommand In ctxSmall
            ctxRoom.Add(Men)
        Next

        ctxRoom.Add(ctx_Arrange)
        ctxRoom.Add(ctx_AutoInsert)

        ' The resolver starts its worker thread in its constructor and must exist before anything
        ' can be connected.
        MyResolver = New AsyncDNSResolver

        ' The base and logging plugins are looked up before Load, which writes to the log.
        BasePlug = DirectCast(PluginInterface.GetPlugin(BasePlugin.DefaultName), BasePlugin)
        LogPlug = DirectCast(PluginInterface.GetPlugin(LoggingPlugin.DefaultName), LoggingPlugin)

        'Funktionsteil einbinden.
        SoftPlug.AddContent(SoftPlugin.ContentTypeEnum.MDIChild, DockFrm)

        Dim ConstString As Byte(), ConstString2 As Byte(), ConstString3 As Byte()

        ' The saved layout is read before the authorizer starts, so announcements are matched
        ' against the loaded computers.
        SoftPlug.LoadFromConfig(ConstString3, Me.Name, "RV")
        SoftPlug.LoadFromConfig(ConstString, Me.Name, "Conts")
        SoftPlug.LoadFromConfig(ConstString2, Me.Name, "PCs")

        Load(ConstString3, ConstString, ConstString2)

        ' Starts receiving, then sends a get request with this machine's name and its first
        ' resolved address to the authorization port.
        MyAuthorizer = New MulticastAuthorizer
        MyAuthorizer.ReceiveData(False)
        MyAuthorizer.SendGetRequest(System.Windows.Forms.SystemInformation.ComputerName, Dns.GetHostByName(SystemInformation.ComputerName).AddressList(0), PortServant.AuthPort)

    End Sub

    ''' <summary>
    ''' WithEvents so that its BeforeConfigSave event triggers Save.
    ''' </summary>
    Friend WithEvents SoftPlug As SoftPlugin

#End Region

#Region " Drag "

    Public Sub DragToContainer(ByVal PC As Child, ByVal NewCont As Container)
        DragToContainer(PC, NewCont, False)
    End Sub

    ''' <summary>
    ''' Moves a child into another container. Nothing, the current parent or the child itself as
    ''' target leave it untouched. The new position is computed before ParentContainer is
    ''' reassigned, because the conversion uses the old parent's screen position; it is then shifted
    ''' by the control container's offset and clamped at zero.
    ''' </summary>
    Public Sub DragToContainer(ByVal PC As Child, ByVal NewCont As Container, ByVal SkipCheck As Boolean)

        If NewCont Is Nothing Then

        ElseIf NewCont IsNot PC.ParentContainer AndAlso PC IsNot NewCont Then
            PC.Hide()
            NewCont.ControlContainer.Controls.Add(PC)
            PC.Location = NewCont.PointToClient(PC.ParentContainer.PointToScreen(New Point(PC.Left, PC.Top)))
            PC.Left -= NewCont.ControlContainer.Left
            If PC.Left < 0 Then PC.Left = 0
            PC.Top -= NewCont.ControlContainer.Top
            If PC.Top < 0 Then PC.Top = 0
            PC.Show()
            ' The lists change after the control is shown: the old parent loses the child and the
            ' new one gains it.
            PC.ParentContainer.Children.Remove(PC)
            PC.ParentContainer = NewCont
            NewCont.Children.Add(PC)
            ' Rooms go to the back so the computers in the target stay visible above them.
            If TypeOf PC Is Container Then PC.SendToBack()
        End If
    End Sub

    ''' <summary>
    ''' Lifts a child one level up. It returns False for the root and for direct children of the
    ''' root, which have no higher container. Pos is in the old parent's coordinates and is
    ''' converted to the grandparent's, then clamped at zero.
    ''' </summary>
    Public Function DragToParentContainer(ByVal Cont As Child, ByVal Pos As Point) As Boolean
        If Cont Is RootContainer OrElse Cont.ParentContainer Is RootContainer Then
            Return False
        End If

        Cont.Hide()
        Cont.ParentContainer.ParentContainer.ControlContainer.Controls.Add(Cont)
        Cont.Location = Cont.ParentContainer.ParentContainer.PointToClient(Cont.ParentContainer.PointToScreen(Pos))
        If Cont.Left < 0 Then Cont.Left = 0
        If Cont.Top < 0 Then Cont.Top = 0
        Cont.Show()
        Cont.ParentContainer.Children.Remove(Cont)
        ' ParentContainer changes only after the location has used the old value, and the
        ' grandparent's list is then reached through the new one.
        Cont.ParentContainer = Cont.ParentContainer.ParentContainer
        Cont.ParentContainer.Children.Add(Cont)
        Cont.BringToFront()
        Return True
    End Function


#End Region

#Region " RemoveChild "

    'Das Plugin wird nicht nachgeladen, sondern aus dem Arbeitsspeicher eliminiert.
    Public Overrides ReadOnly Property ReloadOnNextStartup() As Boolean
        Get
            Return False
        End Get
    End Property

    'Entfernt das Child aus der Auswahl.
    Public Sub ctx_Remove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctx_Remove.Click
        ' After the removal the root is selected, so the selection is never left empty.
        RemoveFromSelection()

        'Den obersten Komponenten neu auswählen, sonst tapezierts ein.
        SelectedItems.SetSingleSelection(RootContainer)
    End Sub

#End Region

#Region " Views "

    Public ReadOnly Property DefaultScreen() As ComputerScreen
        Get
            Return _DefaultScreen
        End Get
    End Property

    Private _DefaultScreen As ComputerScreen

    ''' <summary>
    ''' Screens are keyed by ScreenName; Nothing, an empty name or a name already registered is
    ''' ignored. Each registration makes one menu entry used both in the screen list and in the
    ''' Ansicht submenu, and its click handler finds the screen again by the entry's text.
    ''' </summary>
    Public Sub RegisterComputerScreen(ByVal Screen As ComputerScreen)
        If Screen Is Nothing OrElse PCViews.Contains(Screen.ScreenName) OrElse Screen.ScreenName = Nothing Then Exit Sub

        Dim ScreenSelector As New Crownwood.Magic.Menus.MenuCommand(Screen.ScreenName, AddressOf ctxPCViews_Items_Click)

        ctxPCViews.Add(ScreenSelector)
        ctx_ViewsExt.MenuCommands.Add(ScreenSelector)

        PCViews.Add(Screen.ScreenName, Screen)
    End Sub

    ''' <summary>
    ''' Computers that show this screen are switched to the default screen; then the menu entry with
    ''' the same text is removed, and the screen leaves the registry and is disposed.
    ''' </summary>
    Public Sub UnregisterComputerScreen(ByVal Screen As ComputerScreen)
        If Screen Is Nothing OrElse Not PCViews.Contains(Screen.ScreenName) Then Exit Sub

        'Computer auf die Default-Ansicht transportieren.
        For Each Ch As Child In Children
            If TypeOf Ch Is Computer Then
                Dim PC As Computer = DirectCast(Ch, Computer)

                If PC.CurrentScreen IsNot Nothing AndAlso PC.CurrentScreen.ScreenName = Screen.ScreenName Then
                    If PCViews.Count > 0 Then
                        ApplyScreen(_DefaultScreen, PC)
                    Else
                        ApplyScreen(Nothing, PC)
                    End If
                End If
            End If
        Next

        Dim Exist As Boolean = False
        Dim Men As Crownwood.Magic.Menus.MenuCommand

        ' Men keeps the last entry visited, so only the Exist flag tells whether it matched.
        For Each Men In ctxPCViews
            If Men.Text = Screen.ScreenName Then
                Exist = True
                Exit For
            End If
        Next

        If Exist Then
            ctxPCViews.Remove(Men)
            ctx_ViewsExt.MenuCommands.Remove(Men)
            Men = Nothing
        End If

        PCViews.Remove(Screen.ScreenName)
        Screen.Dispose()
    End Sub

    ''' <summary>
    ''' The clicked entry's text is the registry key. A container in the selection passes the screen
    ''' to every computer below it, at any depth.
    ''' </summary>
    Private Sub ctxPCViews_Items_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not PCViews.Contains(CType(sender, Crownwood.Magic.Menus.MenuCommand).Text) Then
            Exit Sub
        End If

        ' Nothing to apply with an empty selection.
        If SelectedItems.Count <= 0 Then Exit Sub

        Dim Ansichtsname As String = CType(sender, Crownwood.Magic.Menus.MenuCommand).Text

        If PCViews.Contains(Ansichtsname) Then
            Dim Screen As ComputerScreen = CType(PCViews.Item(Ansichtsname), ComputerScreen)

            For Each Component As Child In SelectedItems
                If TypeOf Component Is Container Then
                    ApplyToContainerChildren(DirectCast(Component, Container), Screen)
                ElseIf TypeOf Component Is Computer Then
                    ApplyScreen(Screen, DirectCast(Component, Computer))
                End If
            Next
        End If

    End Sub

    Friend LogPlug As LoggingPlugin

    ''' <summary>
    ''' The current certificate text; passed with every new connection in MyResolver_Resolved and
    ''' applied to connected clients by the security dialog.
    ''' </summary>
    Public Property Certificate() As String

    ''' <summary>
    ''' Looks the computer up by display name; unknown names are ignored.
    ''' </summary>
    Public Sub ApplyScreen(ByVal Screen As ComputerScreen, ByVal ComputerKey As String)
        Dim PC As Computer = Children.GetByComputerName(ComputerKey)

        If PC Is Nothing Then Exit Sub
        ApplyScreen(Screen, PC)
    End Sub

    ''' <summary>
    ''' Shows a screen inside a computer control. A screen with the same name as the current one is
    ''' left alone. Otherwise the old screen and its panel are disposed, and the registered screen
    ''' is cloned through GetInstanceOfMySelf so each computer owns its own instance, with its panel
    ''' at (6, 32). Passing Nothing only removes the current screen.
    ''' </summary>
    Public Sub ApplyScreen(ByVal Screen As ComputerScreen, ByVal Computer As Computer)

        If Computer.CurrentScreen IsNot Nothing AndAlso Screen IsNot Nothing AndAlso Computer.CurrentScreen.ScreenName = Screen.ScreenName Then Exit Sub

        If Computer.CurrentScreen IsNot Nothing Then
            Computer.CurrentScreen.pnlScreen.Dispose() 'Vorheriges Pflaster abreissen
            Computer.CurrentScreen.Dispose()
        End If

        If Screen IsNot Nothing Then
            Screen = Screen.GetInstanceOfMySelf
            Computer.CurrentScreen = Screen
            Screen.pnlScreen.Location = New Point(6, 32)

            Computer.Controls.Add(Screen.pnlScreen)

            ' OnShow gets the name and connection state, so the new screen starts matching the
            ' computer.
            Screen.OnShow(Computer.Name, Computer.ComputerIsOn)
        End If

    End Sub

    ''' <summary>
    ''' Recursive, so computers in nested rooms get the screen too.
    ''' </summary>
    Private Sub ApplyToContainerChildren(ByVal Cont As Container, ByVal Screen As ComputerScreen)
        For Each C As Child In Cont.Children
            If TypeOf C Is Container Then
                ApplyToContainerChildren(DirectCast(C, Container), Screen)
            ElseIf TypeOf C Is Computer Then
                ApplyScreen(Screen, DirectCast(C, Computer))
            End If
        Next
    End Sub

#End Region

    'Kommt vor dem Entfernen.
    Public Overrides Sub OnBeforeRemove()
        ' Mirrors OnInsert: on other installs only the software plugin reference was set.
        If Not SoftPlug.IsAdminSoftware Then
            SoftPlug = Nothing
            Exit Sub
        End If

        ' The authorizer stops first, so no announcement arrives while the lists are torn down;
        ' closing the resolver queue next lets its worker finish the names it already holds.
        MyAuthorizer.StopListening()
        MyAuthorizer = Nothing

        MyResolver.ShutDown()
        MyResolver = Nothing
        ' Unregistering moves computers off the default screen and removes its menu entry.
        UnregisterComputerScreen(_DefaultScreen)
        _DefaultScreen.Dispose()
        _DefaultScreen = Nothing

        ' The form is withdrawn from the software plugin before it is disposed.
        If DockFrm IsNot Nothing Then SoftPlug.RemoveContent(SoftPlugin.ContentTypeEnum.MDIChild, DockFrm)
        DockFrm.Dispose()
        DockFrm = Nothing

        'Menus freigeben.
        ctxMain = Nothing
        ctx_Split = Nothing
        ctx_Split2 = Nothing
        ctx_ViewsExt = Nothing
        ctx_Remove = Nothing
        ctx_Settings = Nothing
        ctx_Security = Nothing
        ctx_Connect = Nothing
        ctx_Arrange = Nothing
        ctx_AutoInsert = Nothing

        ctxSmall = Nothing

        ListViewCtrl.Dispose()
        ListViewCtrl = Nothing

        SelectionCursor = Nothing

        ctxRoom = Nothing
        ctxPCViews = Nothing
        PCViews = Nothing
        ' The collections are cleared before they are released.
        AuthedButNotAddedPCs.Clear()
        AuthedButNotAddedPCs = Nothing
        WaitingForResolve.Clear()
        WaitingForResolve = Nothing
        _SelectedItems.Clear()
        _SelectedItems = Nothing
        _Children.Clear()
        _Children = Nothing
        _DefaultScreen = Nothing
        _RootContainer.Dispose()
        _RootContainer = Nothing
        LogPlug = Nothing

        SoftPlug = Nothing
        BasePlug = Nothing

    End Sub

#Region " Settings "

    ''' <summary>
    ''' Edits exactly one selected item; any other count only shows a warning. The root cannot be
    ''' edited. Rooms are renamed through UpdateContainer, computers through UpdateComputer, and
    ''' their RVException codes become messages.
    ''' </summary>
    Public Sub ctx_Settings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctx_Settings.Click

        If SelectedItems.Count = 1 Then

            Dim C As Child = SelectedItems.Item(0)

            If TypeOf C Is Container Then
                If C Is RootContainer Then
                    MsgBox("Sie dürfen die Einstellungen dieses Objektes nicht bearbeiten.", MsgBoxStyle.OKOnly Or MsgBoxStyle.Information, "Einstellungen")

                Else
                    Dim UpdateRoomForm As UpdateRoomForm = New UpdateRoomForm
                    UpdateRoomForm.txtName.Text = C.Name
                    If UpdateRoomForm.ShowDialog() = DialogResult.OK Then
                        ' An empty name is refused before UpdateContainer is called.
                        If UpdateRoomForm.txtName.Text = Nothing Then
                            MsgBox("Sie müssen einen Namen angeben.", MsgBoxStyle.OKOnly Or MsgBoxStyle.Exclamation, "Einstellungen")
                        Else
                            Try
                                UpdateContainer(DirectCast(C, Container), UpdateRoomForm.txtName.Text)
                            Catch ex As RVException
                                Select Case ex.Code
                                    Case RVException.ExCodes.ContainerAlreadyExists
                                        MsgBox("Ein Raum mit dem angegebene Namen ist bereit vorhanden, bitte wählen Sie einen andern Namen.", MsgBoxStyle.OKOnly Or MsgBoxStyle.Exclamation, "Einstellungen")
                                End Select
                            End Try
                        End If
                    End If
                End If
            ElseIf TypeOf C Is Computer Then
                Dim Comp As Computer = DirectCast(C, Computer)

                Dim UpdateComputerForm As UpdateComputerForm = New UpdateComputerForm

                UpdateComputerForm.txtAlias.Text = Comp.Name
                UpdateComputerForm.txtNet.Text = Comp.Connection.Host
                UpdateComputerForm.numPort.Value = Comp.Connection.Port

                If UpdateComputerForm.ShowDialog() = DialogResult.OK Then
                    ' The host is lower-cased as on every other entry path, so string comparisons
                    ' with stored hosts match.
                    UpdateComputerForm.txtNet.Text = UpdateComputerForm.txtNet.Text.ToLower
                    Try
                        ' An empty alias becomes the host before the host itself is checked.
                        If UpdateComputerForm.txtAlias.Text = Nothing Then UpdateComputerForm.txtAlias.Text = UpdateComputerForm.txtNet.Text

                        If UpdateComputerForm.txtNet.Text = Nothing Then
                            MsgBox("Sie müssen einen Hostnamen/eine IP-Adresse für den Computer angeben.", MsgBoxStyle.OKOnly Or MsgBoxStyle.Information, "Einstellungen")
                            Exit Sub
                        End If

                        UpdateComputer(Comp, UpdateComputerForm.txtAlias.Text, _
                            New ConnectionInfo(UpdateComputerForm.txtNet.Text, Decimal.ToInt32(UpdateComputerForm.numPort.Value), Nothing))

                    Catch ex As RVException
                        Select Case ex.Code
                            Case RVException.ExCodes.PCNameAlreadyExists
                                MsgBox("Ein Computer mit dem angegebenen Namen existiert bereits, bitte wählen Sie einen anderen Namen.", MsgBoxStyle.OKOnly Or MsgBoxStyle.Exclamation, "Einstellungen")
                            Case RVException.ExCodes.HostnameAlreadyExists
                                MsgBox("Ein Computer mit dem angegebenen Hostnamen/der angegebenen IP-Adresse existiert bereits.", MsgBoxStyle.OKOnly Or MsgBoxStyle.Information, "Einstellungen")
                        End Select

                    End Try
                End If

            End If
        Else
            'Warnung ausgeben.
            MsgBox("Sie können nur die Einstellungen von einem Objekt zur Zeit verändern.", MsgBoxStyle.OKOnly Or MsgBoxStyle.Information, "Zu viele Objekte markiert")
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Sets a new certificate. Connected computers are secured at once through their socket in the
    ''' base plugin, and the others are gathered into a list and reported. With A and C offline the
    ''' text is "A, C, ", and cutting the last two characters gives "A, C".
    ''' </summary>
    Private Sub ctx_Security_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctx_Security.Click
        Dim SecurityForm As SecurityForm = New SecurityForm(Certificate)
        SecurityForm.chkSaveForAll.Checked = StoreCertificateGlobal
        If SecurityForm.ShowDialog() = DialogResult.OK Then
            Dim PCs As ComputerCollection = GetAllComputers()
            StoreCertificateGlobal = SecurityForm.chkSaveForAll.Checked

            Certificate = SecurityForm.Certificate

            Dim PCsText As String

            For Each PC As Computer In PCs 'Die Nachricht für alle erreichbaren Clients versenden.
                If PC.ComputerIsOn Then
                    Dim S As CommSocket = BasePlug.Connections.Item(PC.Name)
                    BasePlug.SecureClient(S, Certificate)
                Else
                    PCsText &= PC.Name & ", "
                End If
            Next

            ' The configuration is saved right after the change.
            SoftPlug.SaveCurrentConfig() 'Wenn jemand auf OK klickt, dann möchte er auch, dass gespeichert wird.

            If PCsText IsNot Nothing Then
                PCsText = PCsText.Substring(0, PCsText.Length - 2)
                MsgBox("Folgende Computer konnten nicht abgesichert werden, da sie nicht verbunden sind: " & PCsText & ".", MsgBoxStyle.OKOnly Or MsgBoxStyle.Exclamation, "Computer, welche nicht abgesichert werden konnten.")
            End If

        End If
    End Sub

#Region " Arrange "

    'Läuft durch die eigenen Kinder und gleicht deren Koordinaten auf ein 16-Faches des eigenen aus.
    Private Sub ctx_Arrange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctx_Arrange.Click
        Arrange(RootContainer)
    End Sub

    ''' <summary>
    ''' Lays out a container, but first every container inside it, so inner rooms have their final
    ''' size before the outer one places them. Children are placed in list order on a 16 pixel grid,
    ''' and then the container grows until each child has a 16 pixel margin to the right and below.
    ''' </summary>
    Public Sub Arrange(ByVal Content As Container)
        'Anpassen an die Rasterung.
        Content.Width += (16 - (Content.Width Mod 16)) Mod 16
        Content.Height += (16 - (Content.Height Mod 16)) Mod 16

        If Content.Children Is Nothing Then Exit Sub

        For Each Child As Child In Content.Children
            If TypeOf Child Is Container Then
                'Schön rekursiv.
                Arrange(DirectCast(Child, Container))
            End If
        Next

        Dim Bulk As New ArrayList
        Dim CurrentPos As Point = Point.Empty

        For Each Child As Child In Content.Children
            Bulk.Add(Child)
        Next

        Dim PosColl As New Size(16, 16)
        Dim PosColl32 As New Size(32, 32)
        Dim CurBulk As Control
        Dim CurControl As Control
        Dim Exaxt As Boolean
        Dim ControlSize As Size
        Dim TmpRect As Rectangle

        For Index = 0 To Bulk.Count - 1
            CurBulk = DirectCast(Bulk(Index), Control)

            ' The test area is the child's size plus 32, placed 16 pixels up and left of the
            ' candidate point, so neighbours keep 16 pixels between them on every side.
            ControlSize = CurBulk.Size + PosColl32 'Die Objekte haben immer einem 32er Rand rundherum bis zum benachbarten Objekt.

            ' Each child starts at (16, 16) and is only compared with the children placed before
            ' it.
            CurrentPos = New Point(16, 16)

            Do
                Exaxt = False

                For I = 0 To Index - 1
                    CurControl = DirectCast(Bulk(I), Control)
                    If CurControl.Bounds.IntersectsWith(New Rectangle(CurrentPos - PosColl, ControlSize)) Then

                        ' On overlap X moves past the overlapping child. If the test area would
                        ' then cross the parent's width, it wraps to X 16, one 16 pixel step down;
                        ' otherwise it moves on by 16. Past a child ending at X 160, a 160 wide
                        ' area in a 600 wide parent lands at 176.
                        CurrentPos.X = CurControl.Bounds.Right

                        If CurrentPos.X + ControlSize.Width > CurBulk.Parent.Width Then
                            CurrentPos.X = 16
                            CurrentPos.Y += 16
                        Else
                            CurrentPos.X += 16
                        End If

                        Exaxt = True
                        ' After any move the scan restarts from the first placed child.
                        Exit For
                    End If
                Next

            Loop While Exaxt

            CurBulk.Location = CurrentPos

        Next

        ' A child ending at 300 in a 290 high parent makes the container 16 + 300 - 290 = 26
        ' pixels higher.
        For Each CurControl In Bulk
            TmpRect = CurControl.Bounds
            If TmpRect.Bottom + 16 > CurControl.Parent.Height Then
                Content.Height += 16 + CurControl.Bounds.Bottom - CurControl.Parent.Height
            End If
            TmpRect = CurControl.Bounds
            If TmpRect.Right + 16 > CurControl.Parent.Width Then
                Content.Width += 16 + CurControl.Bounds.Right - CurControl.Parent.Width
            End If
        Next
    End Sub

#End Region

#Region " Connections "

    'Stellt die Verbindung zu allen noch nicht verbundenen Computern in der Liste SelectedItems her.
    Private Sub ctx_Connect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctx_Connect.Click
        ' An already connected computer produces a message; a selected room connects every
        ' unconnected computer inside it, at any depth, without messages.
        For Each Child As Child In SelectedItems
            If TypeOf Child Is Computer Then
                'Das Child ist ein Computer
                Dim C As Computer = DirectCast(Child, Computer)

                If Not C.ComputerIsOn Then
                    ConnectComputerManually(C)
                Else
                    MsgBox("Der Computer """ & C.Name & """ ist bereits verbunden.", MsgBoxStyle.OKOnly Or MsgBoxStyle.Information, "Computer bereits verbunden")
                End If

            ElseIf TypeOf Child Is Container Then
                'Das Child ist ein Container
                ConnectComputersFromContainer(DirectCast(Child, Container))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Recursive; computers that are already connected are skipped without a message.
    ''' </summary>
    Public Sub ConnectComputersFromContainer(ByVal Container As Container)
        For Each Item As Child In Container.Children

            If TypeOf Item Is Container Then
                ConnectComputersFromContainer(DirectCast(Item, Container))
            ElseIf TypeOf Item Is Computer Then
                Dim C As Computer = DirectCast(Item, Computer)

                If Not C.ComputerIsOn Then
                    ConnectComputerManually(C)
                End If
            End If
        Next
    End Sub

#End Region

#Region " BasePlugin-Handlers "

    ''' <summary>
    ''' The socket's OwnKey is the computer's display name, the same key the base plugin uses;
    ''' unknown keys are ignored.
    ''' </summary>
    Private Sub BasePlug_ComputerStateChanged(ByVal PC As SolbeLio.CommTeaching.Engine.Networking.CommNetworking.CommSocket, ByVal ChangeType As CommBase.BasePlugin.ComputerStateChangedEnumeration) Handles BasePlug.ComputerStateChanged
        Dim Comp As Computer = Children.GetByComputerName(PC.OwnKey)
        If Comp Is Nothing Then Exit Sub

        If ChangeType = BasePlugin.ComputerStateChangedEnumeration.LoggedOn Then
            Comp.UserLoggedOn = True
        ElseIf ChangeType = BasePlugin.ComputerStateChangedEnumeration.LoggedOff Then
            Comp.UserLoggedOn = False
        End If
    End Sub

    ''' <summary>
    ''' Brings each matching computer's state in line with its socket and fires selection events
    ''' when that computer is selected.
    ''' </summary>
    Public Sub BasePlug_ConnectionStateChanged(ByVal Sender As CommNetworking.CommSocket, ByVal Connection As System.Net.IPEndPoint, ByVal IsConnected As Boolean) Handles BasePlug.ConnectionStateChanged

        Dim IsRealComputer As Boolean

        For Each Cp As Child In Children
            If TypeOf Cp Is Computer Then
                Dim C As Computer = DirectCast(Cp, Computer)

                ' AndAlso binds tighter than OrElse. A computer matches on a known, equal IP
                ' address, or on a host string equal to the address text. The port must match as
                ' well, and the socket must be the one held under the computer's name: the socket
                ' of a computer that was renamed closes after the new one is added.
                If C.Connection.IPAddress IsNot Nothing AndAlso C.Connection.IPAddress.Equals(Connection.Address) OrElse C.Connection.Host = Connection.Address.ToString() Then
                    If C.Connection.Port = Connection.Port AndAlso Sender.OwnKey = C.Name Then
                        ' On disconnect the socket is dropped from the base plugin and the
                        ' computer is marked off; the selection events fire only for a selected
                        ' computer, so views depending on the selection refresh.
                        If Not IsConnected Then
                            BasePlug.RemoveComputer(C.Name)
                            C.ComputerIsOn = False
                            If C.IsSelected Then
                                RaiseEvent SelectedComputersChanged()
                                RaiseEvent SelectionChanged()
                            End If
                        Else
                            If Sender.OwnKey = C.Name Then
                                'Ürsprünglich noch unverbundener Client hat sich gemeldet. Alles frei machen.
                                IsRealComputer = True
                                C.ComputerIsOn = True
                                If C.IsSelected Then
                                    RaiseEvent SelectedComputersChanged()
                                    RaiseEvent SelectionChanged()
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' A closed socket is removed from the base plugin by its key even when no computer in the
        ' view matched it.
        If Not IsConnected AndAlso Not IsRealComputer Then
            BasePlug.RemoveComputer(Sender.OwnKey)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Save runs only on admin installs, where the view exists.
    ''' </summary>
    Private Sub SoftPlug_BeforeConfigSave() Handles SoftPlug.BeforeConfigSave
        If SoftPlug.IsAdminSoftware Then Save()
    End Sub

    ''' <summary>
    ''' The key under which other plugins fetch this one through GetPlugin; Name returns it as well.
    ''' </summary>
    Public Overloads Shared ReadOnly Property DefaultName() As String
        Get
            Return "SolbeLio.CommTeaching.Plugins.Roomview.RoomviewPlugin"
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            Return DefaultName
        End Get
    End Property

    Public Overrides ReadOnly Property RequiredOnStudentPCs() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Forwards the certified state to the computer's current screen; sockets without a matching
    ''' computer are ignored.
    ''' </summary>
    Private Sub BasePlug_CertificationChanged(ByVal Socket As CommNetworking.CommSocket) Handles BasePlug.CertificationChanged
        Dim C As Computer = Children.GetByComputerName(Socket.OwnKey)
        If C Is Nothing Then Exit Sub
        C.CurrentScreen.OnCertificateChanged(Socket.CertifiedConnection)
    End Sub

    ''' <summary>
    ''' The check mark flips first and the flag copies it; Save persists the flag.
    ''' </summary>
    Private Sub ctx_AutoInsert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctx_AutoInsert.Click
        ctx_AutoInsert.Checked = Not ctx_AutoInsert.Checked
        AutoAddComputersEnabled = ctx_AutoInsert.Checked
    End Sub

    ''' <summary>
    ''' Only a failed client connection to the socket's standard remote endpoint is reported; other
    ''' engine errors are ignored here.
    ''' </summary>
    Private Sub BasePlug_EngineError(ByVal Sender As CommNetworking.CommSocket, ByVal Connection As System.Net.IPEndPoint, ByVal ErrorCode As WinsockErrorCodeConstants) Handles BasePlug.EngineError
        If ErrorCode = WinsockErrorCodeConstants.ClientConnectionFailed AndAlso Connection.Equals(Sender.StandardRemoteEndPoint) Then
            MsgBox("Zum Client """ & Sender.OwnKey & """ mit der IP " & Connection.Address.ToString() & " konnte an Port " & Connection.Port.ToString() & " keine Verbindung hergestellt werden. Überprüfen Sie, ob der Computer angeschaltet, " & CommBase.Localization.CurrentSoftwareName & " auf dem Computer ordnungsgemäß installiert und eine Netzwerkverbindung zum Computer möglich ist.", MsgBoxStyle.OKOnly Or MsgBoxStyle.Exclamation, "Keine Verbindung möglich")
        End If
    End Sub

#Region " Classes "

    ''' <summary>
    ''' Resolves host names on a background thread and raises Resolved on the thread that created
    ''' it. Requests are handled in the order given, and a failed lookup reports SuccessFull False
    ''' with IP Nothing.
    ''' </summary>
    Friend NotInheritable Class AsyncDNSResolver

        Public Event Resolved(ByVal SuccessFull As Boolean, ByVal Name As String, ByVal IP As System.Net.IPAddress)

        ''' <summary>
        ''' A control created on the constructing thread; BeginInvoke on it carries each answer back
        ''' to that thread.
        ''' </summary>
        Private FirstThreadCaller As Control
        Private WasCreated As Boolean
        Private SecondThreadObject As Threading.Thread
        ' The names to resolve, in order. The worker runs no message loop of its own: under Mono a
        ' second loop takes X events that a scroll on the UI thread waits for.
        Private Names As New System.Collections.Concurrent.BlockingCollection(Of String)

        Public Sub Resolve(ByVal Name As String)
            ' Resolve blocks the caller in 5 ms steps until the worker thread has started.
            Do Until WasCreated
                Thread.Sleep(5)
            Loop
            ' The worker takes the name from the queue, so the DNS lookup does not block the UI.
            Names.Add(Name)
        End Sub

        ''' <summary>
        ''' Takes the first address the lookup returns; any exception counts as a failure.
        ''' </summary>
        Private Sub ResolveOne(ByVal Name As String)
            Dim IP As System.Net.IPAddress
            Dim SuccessFull As Boolean

            Try
                IP = Dns.GetHostByName(Name).AddressList(0)
            Catch
                IP = Nothing
            End Try

            SuccessFull = IP IsNot Nothing

            ' BeginInvoke does not wait, so the worker goes on to the next name while the UI
            ' thread handles this answer.
            FirstThreadCaller.BeginInvoke(New OnResolvedDel(AddressOf OnResolved), SuccessFull, Name, IP)
        End Sub

        Private Delegate Sub OnResolvedDel(ByVal SuccessFull As Boolean, ByVal Name As String, ByVal IP As System.Net.IPAddress)

        Private Sub OnResolved(ByVal SuccessFull As Boolean, ByVal Name As String, ByVal IP As System.Net.IPAddress)
            RaiseEvent Resolved(SuccessFull, Name, IP)
        End Sub

        ''' <summary>
        ''' The flag that Resolve polls; set once, by the worker.
        ''' </summary>
        Public Sub OnWasCreated()
            WasCreated = True
        End Sub

        Public Sub SecondThread()
            ' WasCreated is set here, not through the first thread: Resolve waits for it on that thread.
            OnWasCreated()

            ' The loop ends when ShutDown has closed the queue and the names before it are resolved.
            For Each Name As String In Names.GetConsumingEnumerable()
                ResolveOne(Name)
            Next
        End Sub

        ''' <summary>
        ''' FirstThreadCaller must exist before the thread starts, because the worker posts its
        ''' answers through it.
        ''' </summary>
        Public Sub New()
            'Der zweite Thread löst die Hostnamen auf, damit die Oberfläche nicht blockiert wird.

            FirstThreadCaller = Extensions.ControlCreator.CreateCallerControl

            ' Resolving runs on a separate thread. Requests are passed to it through the queue.
            SecondThreadObject = New Threading.Thread(AddressOf SecondThread)
            ' IsBackground lets the process end even if ShutDown is never called.
            SecondThreadObject.Name = "RVReceiver"
            SecondThreadObject.IsBackground = True
            SecondThreadObject.Start()
        End Sub

        ''' <summary>
        ''' Resolve must not be called after this, because adding to a completed BlockingCollection
        ''' throws.
        ''' </summary>
        Public Sub ShutDown()
            Names.CompleteAdding()
        End Sub

    End Class

    ''' <summary>
    ''' Carries an ExCodes value, so callers such as the settings dialog can choose a message.
    ''' </summary>
    Public NotInheritable Class RVException
        Inherits Exception

        Public Enum ExCodes
            PCNameAlreadyExists
            ContainerAlreadyExists
            NewContainerIsNothing
            NewChildIsNothing
            ContainerIsNothing
            ContainerDoesNotHaveControlContainer
            PCNameIsEmpty
            PCHostnameIsEmpty
            HostnameAlreadyExists
            Unknown
            ContainerNameIsNotPermitted
            TooManyComputers
        End Enum

        Private _Code As ExCodes
        Public ReadOnly Property Code() As ExCodes
            Get
                Return _Code
            End Get
        End Property

        Public Sub New(ByVal ExCode As ExCodes)
            _Code = ExCode
        End Sub

    End Class

#End Region

End Class
End Namespace
