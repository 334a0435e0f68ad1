' ConnectionInfo holds a host, IP address and port and compares them with optional parts left out.
' ChildCollectionWithConnection keeps a selection of Child items in step with each item's
' IsSelected flag. Adding or removing an item also adds or removes all of its descendants. Each
' public change raises Changed, and raises ComputersChanged as well when a Computer entered or
' left the collection. The ComputerAddedOrRemoved field carries that Computer check from the
' public methods into the recursive helper.
Imports SolbeLio.CommTeaching.Plugins

Namespace Plugins.Roomview
    Public NotInheritable Class ConnectionInfo
        Public Property Host As String
        Public Property IPAddress As Net.IPAddress
        Public Property Port As Integer

        Public Sub New(ByVal Host As String, ByVal Port As Integer, ByVal IPAddress As Net.IPAddress)
            Me.Port = Port
            Me.Host = Host
            Me.IPAddress = IPAddress
        End Sub

        ''' <summary>
        ''' The port is always compared. When the IP is not ignored, a Nothing IP on this instance
        ''' makes the result False even if the other IP is also Nothing.
        ''' </summary>
        Public Overloads Function Equals(ByVal obj As Object, ByVal IgnoreIP As Boolean, ByVal IgnoreHost As Boolean) As Boolean
            If Not (TypeOf obj Is ConnectionInfo) Then Return False

            Dim lCI As ConnectionInfo = Me
            Dim lCI2 As ConnectionInfo = CType(obj, ConnectionInfo)

            If (Not IgnoreHost AndAlso lCI.Host <> lCI2.Host) OrElse
                (Not IgnoreIP AndAlso (lCI.IPAddress Is Nothing OrElse Not lCI.IPAddress.Equals(lCI2.IPAddress))) OrElse
                lCI.Port <> lCI2.Port Then Return False

            Return True
        End Function

        Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
            ' The parameterless override compares host, IP and port.
            Return Equals(obj, False, False)
        End Function
    End Class

    ''' <summary>
    ''' Als Ergänzung zu ChildCollection. Sie hält fest, welche Computer selektiert sind und erzeug Events in denen
    ''' auch die Connection-Info vorhanden ist
    ''' </summary>
    Public NotInheritable Class ChildCollectionWithConnection
        Inherits ChildCollection

        Public Event Changed()
        Public Event ComputersChanged()

        ''' <summary>
        ''' Each public method sets or resets this field before it starts. SelectAllChildren can
        ''' only switch it on.
        ''' </summary>
        Private ComputerAddedOrRemoved As Boolean

        ''' <summary>
        ''' Fügt ein Item hinzu und selektiert es
        ''' </summary>
        Public Overrides Function Add(ByVal Item As Child) As Integer
            ' A duplicate returns -1 and raises no event.
            If Contains(Item) Then Return -1
            ComputerAddedOrRemoved = TypeOf Item Is Computer
            Dim lIndex As Integer = MyBase.Add(Item)
            Item.IsSelected = True
            ' Descendants go in through MyBase.Add, so they raise no events of their own and are
            ' covered by the single Changed below.
            SelectAllChildren(Item, True)
            RaiseEvent Changed()
            If ComputerAddedOrRemoved Then RaiseEvent ComputersChanged()
            Return lIndex
        End Function

        ''' <summary>
        ''' Makiert ein Item als selektiert (und alle möglichen Unterelement) und deselektiert den Rest
        ''' </summary>
        Public Sub SetSingleSelection(ByVal Item As Child)
            ' An early exit when the item is already the only selected entry. An item with
            ' selected children never meets this test.
            If Count = 1 AndAlso Me(0) Is Item Then Exit Sub
            Dim RaiseEvent_Changed As Boolean

            ComputerAddedOrRemoved = False
            Dim lSelectionListNew As ChildCollection = New ChildCollection 'Elemente, die neu selektiert werden müssen (oder bleiben)
            lSelectionListNew.Add(Item)
            ' Descendants are added depth-first, so grandchildren come before children and the
            ' item itself is first.
            AddChildrenToCollection(Item, lSelectionListNew)

            'Liste über die zu deselektierenden Item machen
            Dim lSelectionListOld As ChildCollection = New ChildCollection
            ' Items to drop are gathered first and removed in a later loop, so the collection is
            ' not changed while it is enumerated.
            For Each lChild As Child In MyBase.List
                If lSelectionListNew.Contains(lChild) = False Then lSelectionListOld.Add(lChild)
            Next

            'Elemente selektieren und entselektieren
            For Each lChild As Child In lSelectionListNew
                ' Items already selected are left alone. For example, with {A, B} selected and a
                ' call for A without children, A stays, only B is removed, and Changed fires once.
                If Contains(lChild) = False Then
                    If TypeOf lChild Is Computer Then ComputerAddedOrRemoved = True
                    RaiseEvent_Changed = True
                    MyBase.Add(lChild)
                    lChild.IsSelected = True
                End If
            Next
            For Each lChild As Child In lSelectionListOld
                If TypeOf lChild Is Computer Then ComputerAddedOrRemoved = True
                RaiseEvent_Changed = True
                MyBase.Remove(lChild)
                lChild.IsSelected = False
            Next

            ' Events are raised once, after all adds and removes are done.
            If RaiseEvent_Changed Then RaiseEvent Changed()
            If ComputerAddedOrRemoved Then RaiseEvent ComputersChanged()
        End Sub

        Private Sub AddChildrenToCollection(ByVal Child As Child, ByVal Collection As ChildCollection)
            For Each lChild As Child In Child.Children
                AddChildrenToCollection(lChild, Collection)
                Collection.Add(lChild)
            Next
        End Sub

        ''' <summary>
        ''' Entfernt ein Item aus der Collection und deselektiert ihn/es
        ''' </summary>
        Public Overloads Sub Remove(ByVal Item As Child)
            ' An item not in the collection is ignored and raises no event.
            If Contains(Item) = False Then Exit Sub
            ComputerAddedOrRemoved = TypeOf Item Is Computer
            MyBase.Remove(Item)
            Item.IsSelected = False
            ' This clears IsSelected on every descendant, even those that were never in the
            ' collection.
            SelectAllChildren(Item, False)
            RaiseEvent Changed()
            If ComputerAddedOrRemoved Then RaiseEvent ComputersChanged()
        End Sub

        ''' <summary>
        ''' Because this method shadows, a call through a ChildCollection reference runs the base
        ''' Clear. That call skips the deselection and the events.
        ''' </summary>
        Public Shadows Sub Clear()
            ComputerAddedOrRemoved = False
            For Each lChild As Child In Me
                ComputerAddedOrRemoved = ComputerAddedOrRemoved OrElse TypeOf lChild Is Computer
                lChild.IsSelected = False
            Next
            ' IsSelected flags are cleared before this line, while the items can still be
            ' enumerated. Changed is raised even if the collection was already empty.
            MyBase.Clear()
            RaiseEvent Changed()
            If ComputerAddedOrRemoved Then RaiseEvent ComputersChanged()
        End Sub

        Private Sub SelectAllChildren(ByVal Cont As Child, ByVal Selected As Boolean)
            For Each lChild As Child In Cont.Children
                If Selected AndAlso Contains(lChild) = False Then
                    ComputerAddedOrRemoved = ComputerAddedOrRemoved OrElse TypeOf lChild Is Computer
                    MyBase.Add(lChild)
                ElseIf (Not Selected) AndAlso Contains(lChild) Then
                    ComputerAddedOrRemoved = ComputerAddedOrRemoved OrElse TypeOf lChild Is Computer
                    MyBase.Remove(lChild)
                End If
                ' The flag is written only when it differs. Recursion then covers the whole
                ' subtree.
                If lChild.IsSelected <> Selected Then lChild.IsSelected = Selected
                SelectAllChildren(lChild, Selected)
            Next
        End Sub

    End Class
End Namespace
