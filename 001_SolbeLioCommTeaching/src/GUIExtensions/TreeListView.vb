Namespace GUIExtensions
    ''' <summary>How the rows below an item are opened.</summary>
    Public Enum TreeListViewExpandMethod
        ''' <summary>A double-click opens or closes the clicked item.</summary>
        ExpandItemOnDoubleClick
        ''' <summary>Like ExpandItemOnDoubleClick.</summary>
        DoubleClick
        ''' <summary>Selecting an item opens it.</summary>
        OpenWhenSelected
    End Enum

    ''' <summary>Whether items open by themselves after a pause; only No is offered.</summary>
    Public Enum TreeListViewTimeOut
        No
    End Enum

    ''' <summary>
    ''' A details list whose rows form a tree: each TreeListViewItem holds its own Items, and the
    ''' rows of an item's children are shown, indented, while it is expanded. Items is the top level.
    ''' SetRoot/GetRoot exchange the tree as a ListItem hierarchy (the root is not shown; each row's
    ''' Tag is the entry's ConnectedValue). Levels count from 1 for the top rows, 0 is no selection.
    ''' </summary>
    Public Class TreeListView
        Inherits ListView

        Private ReadOnly TopItems As TreeListViewItemCollection
        Private Root As ListItem
        Private Rebuilding As Boolean
        Private _ExpandMethod As TreeListViewExpandMethod
        Private _TimeOutChoice As TreeListViewTimeOut
        Private _AllowLabelEdit As Boolean = True

        Public Sub New()
            TopItems = New TreeListViewItemCollection(Me, Nothing)
            View = View.Details
        End Sub

        ''' <summary>The top-level items. The shown rows are in the base ListView's Items.</summary>
        Public Shadows ReadOnly Property Items() As TreeListViewItemCollection
            Get
                Return TopItems
            End Get
        End Property

        Public Property ExpandMethod() As TreeListViewExpandMethod
            Get
                Return _ExpandMethod
            End Get
            Set(ByVal Value As TreeListViewExpandMethod)
                _ExpandMethod = Value
            End Set
        End Property

        Public Property TimeOutChoice() As TreeListViewTimeOut
            Get
                Return _TimeOutChoice
            End Get
            Set(ByVal Value As TreeListViewTimeOut)
                _TimeOutChoice = Value
            End Set
        End Property

        ''' <summary>When False, labels cannot be edited even with LabelEdit on.</summary>
        <System.ComponentModel.DefaultValue(True)> _
        Public Property AllowLabelEdit() As Boolean
            Get
                Return _AllowLabelEdit
            End Get
            Set(ByVal Value As Boolean)
                _AllowLabelEdit = Value
            End Set
        End Property

        ''' <summary>The first selected row, or Nothing; setting it opens its parents and selects it.</summary>
        <System.ComponentModel.Browsable(False)> _
        Public Property SelectedItem() As TreeListViewItem
            Get
                If SelectedItems.Count = 0 Then Return Nothing
                Return DirectCast(SelectedItems(0), TreeListViewItem)
            End Get
            Set(ByVal Value As TreeListViewItem)
                If Value Is Nothing Then
                    SelectedItems.Clear()
                    Exit Property
                End If
                Dim Parent As TreeListViewItem = Value.Parent
                While Parent IsNot Nothing
                    Parent.Expanded = True
                    Parent = Parent.Parent
                End While
                Rebuild()
                SelectedItems.Clear()
                Value.Selected = True
                Value.EnsureVisible()
            End Set
        End Property

        ''' <summary>Shows the sub-entries of NewRoot as the top-level items.</summary>
        Public Sub SetRoot(ByVal NewRoot As ListItem)
            LoadRoot(NewRoot, Color.Empty)
        End Sub

        ''' <summary>
        ''' Like SetRoot; rows whose entry is not Checked (not released) get the back colour
        ''' LockedColor, unless it is Color.Empty.
        ''' </summary>
        Public Sub LoadRoot(ByVal NewRoot As ListItem, ByVal LockedColor As Color)
            Root = NewRoot
            TopItems.ClearSilently()
            If NewRoot.SubEntries IsNot Nothing Then
                For Each Entry As ListItem In NewRoot.SubEntries
                    TopItems.AddSilently(ToItem(Entry, LockedColor))
                Next
            End If
            Rebuild()
        End Sub

        ''' <summary>
        ''' The items as a new ListItem hierarchy under a copy of the root last set (an empty root
        ''' when none was set). Each entry's images are the row's ImageIndex.
        ''' </summary>
        Public Function GetRoot() As ListItem
            Dim Result As ListItem
            If Root Is Nothing Then
                Result = New ListItem("", Nothing, 0)
            Else
                Result = New ListItem(Root.Text, Root.ConnectedValue, Root.Index)
                Result.Checked = Root.Checked
            End If
            AddEntries(Result, TopItems)
            Return Result
        End Function

        Public Sub ExpandAll()
            SetExpanded(TopItems, True)
            Rebuild()
        End Sub

        ''' <summary>Adds a top-level row: Texts(0) is its text, the rest its sub-items.</summary>
        Public Sub AddToRoot(ByVal Texts() As String, ByVal Tag As Object, ByVal ImageIndex As Integer)
            AddToItemCollection(Texts, Tag, ImageIndex, TopItems)
        End Sub

        ''' <summary>Adds a row below the selected row, or at the top when nothing is selected.</summary>
        Public Sub AddToCurrentItem(ByVal Texts() As String, ByVal Tag As Object, ByVal ImageIndex As Integer)
            Dim Current As TreeListViewItem = SelectedItem
            If Current Is Nothing Then
                AddToRoot(Texts, Tag, ImageIndex)
            Else
                AddToItemCollection(Texts, Tag, ImageIndex, Current.Items)
            End If
        End Sub

        Public Sub AddToItemCollection(ByVal Texts() As String, ByVal Tag As Object, ByVal ImageIndex As Integer, ByVal Collection As TreeListViewItemCollection)
            Dim Item As New TreeListViewItem(Texts, ImageIndex)
            Item.Tag = Tag
            ' the row it is added below opens, so the new row shows at once
            If Collection.OwnerItem IsNot Nothing Then Collection.OwnerItem.Expanded = True
            Collection.Add(Item)
        End Sub

        ''' <summary>Removes the selected row with everything below it.</summary>
        Public Sub RemoveCurrent()
            If SelectedItem IsNot Nothing Then SelectedItem.Remove()
        End Sub

        Public Function GetCurrentLevel() As Integer
            If SelectedItem Is Nothing Then Return 0
            Return GetLevelForItem(SelectedItem)
        End Function

        ''' <summary>1 for a top-level item, 2 for its children and so on.</summary>
        Public Shared Function GetLevelForItem(ByVal Item As TreeListViewItem) As Integer
            Dim Level As Integer = 1
            Dim Parent As TreeListViewItem = Item.Parent
            While Parent IsNot Nothing
                Level += 1
                Parent = Parent.Parent
            End While
            Return Level
        End Function

        Public Sub ChangeItemIcons(ByVal ImageIndex As Integer, ByVal Item As TreeListViewItem)
            Item.ImageIndex = ImageIndex
        End Sub

        ''' <summary>
        ''' Lays the rows out again: every item whose parents are all expanded, in tree order,
        ''' indented by its level. The selection is kept and no selection events are raised.
        ''' </summary>
        Friend Sub Rebuild()
            Dim Selected As TreeListViewItem = SelectedItem
            Rebuilding = True
            BeginUpdate()
            Try
                MyBase.Items.Clear()
                AddRows(TopItems, 0)
                If Selected IsNot Nothing AndAlso Selected.ListView Is Me Then Selected.Selected = True
            Finally
                EndUpdate()
                Rebuilding = False
            End Try
            If Selected IsNot Nothing AndAlso Selected.ListView IsNot Me Then MyBase.OnSelectedIndexChanged(EventArgs.Empty)
        End Sub

        Private Sub AddRows(ByVal Collection As TreeListViewItemCollection, ByVal Indent As Integer)
            For Each Item As TreeListViewItem In Collection
                Item.IndentCount = Indent
                MyBase.Items.Add(Item)
                If Item.Expanded Then AddRows(Item.Items, Indent + 1)
            Next
        End Sub

        Private Shared Sub SetExpanded(ByVal Collection As TreeListViewItemCollection, ByVal Value As Boolean)
            For Each Item As TreeListViewItem In Collection
                Item.Expanded = Value
                SetExpanded(Item.Items, Value)
            Next
        End Sub

        Private Shared Function ToItem(ByVal Entry As ListItem, ByVal LockedColor As Color) As TreeListViewItem
            Dim Item As New TreeListViewItem(New String() {Entry.Text}, Math.Max(Entry.UnSelectedImage, 0))
            Item.Tag = Entry.ConnectedValue
            If Not Entry.Checked AndAlso Not LockedColor.IsEmpty Then Item.BackColor = LockedColor
            If Entry.SubEntries IsNot Nothing Then
                For Each SubEntry As ListItem In Entry.SubEntries
                    Item.Items.AddSilently(ToItem(SubEntry, LockedColor))
                Next
            End If
            Return Item
        End Function

        Private Shared Sub AddEntries(ByVal Parent As ListItem, ByVal Children As TreeListViewItemCollection)
            For i As Integer = 0 To Children.Count - 1
                Dim Item As TreeListViewItem = Children(i)
                Dim Entry As New ListItem(Item.Text, TryCast(Item.Tag, Extensions.IRestorable), i)
                Entry.Checked = Item.Checked
                Entry.SelectedImage = Item.ImageIndex
                Entry.UnSelectedImage = Item.ImageIndex
                AddEntries(Entry, Item.Items)
                Parent.SubEntries.Add(i, Entry)
            Next
        End Sub

        Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
            If Rebuilding Then Exit Sub
            If _ExpandMethod = TreeListViewExpandMethod.OpenWhenSelected AndAlso SelectedItem IsNot Nothing AndAlso Not SelectedItem.Expanded AndAlso SelectedItem.Items.Count > 0 Then
                SelectedItem.Expand()
            End If
            MyBase.OnSelectedIndexChanged(e)
        End Sub

        Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
            If _ExpandMethod <> TreeListViewExpandMethod.OpenWhenSelected AndAlso SelectedItem IsNot Nothing AndAlso SelectedItem.Items.Count > 0 Then
                SelectedItem.Expanded = Not SelectedItem.Expanded
                Rebuild()
            End If
            MyBase.OnDoubleClick(e)
        End Sub

        Protected Overrides Sub OnBeforeLabelEdit(ByVal e As LabelEditEventArgs)
            If Not _AllowLabelEdit Then e.CancelEdit = True
            MyBase.OnBeforeLabelEdit(e)
        End Sub
    End Class

    ''' <summary>A row of a TreeListView that holds the rows below it.</summary>
    Public Class TreeListViewItem
        Inherits ListViewItem

        Private ReadOnly _Items As TreeListViewItemCollection
        Friend Container As TreeListViewItemCollection
        Friend Expanded As Boolean

        Public Sub New()
            MyBase.New()
            _Items = New TreeListViewItemCollection(Nothing, Me)
        End Sub

        Public Sub New(ByVal Text As String)
            MyBase.New(Text)
            _Items = New TreeListViewItemCollection(Nothing, Me)
        End Sub

        Public Sub New(ByVal Texts() As String, ByVal ImageIndex As Integer)
            MyBase.New(Texts, ImageIndex)
            _Items = New TreeListViewItemCollection(Nothing, Me)
        End Sub

        ''' <summary>The items below this one.</summary>
        Public ReadOnly Property Items() As TreeListViewItemCollection
            Get
                Return _Items
            End Get
        End Property

        ''' <summary>The item this one is below, Nothing at the top level.</summary>
        Public ReadOnly Property Parent() As TreeListViewItem
            Get
                If Container Is Nothing Then Return Nothing
                Return Container.OwnerItem
            End Get
        End Property

        ''' <summary>The texts from the top-level item down to this one, joined by "\".</summary>
        Public ReadOnly Property FullPath() As String
            Get
                If Parent Is Nothing Then Return Text
                Return Parent.FullPath & "\" & Text
            End Get
        End Property

        Public Sub Expand()
            Expanded = True
            Dim View As TreeListView = OwnerView()
            If View IsNot Nothing Then View.Rebuild()
        End Sub

        ''' <summary>Removes this item, with the items below it, from the tree.</summary>
        Public Shadows Sub Remove()
            If Container IsNot Nothing Then Container.Remove(Me)
        End Sub

        Friend Function OwnerView() As TreeListView
            If Container Is Nothing Then Return Nothing
            Return Container.OwnerView()
        End Function
    End Class

    ''' <summary>The items directly below one item, or the top level of a TreeListView.</summary>
    Public Class TreeListViewItemCollection
        Inherits CollectionBase

        Private ReadOnly View As TreeListView
        Friend ReadOnly OwnerItem As TreeListViewItem

        Friend Sub New(ByVal View As TreeListView, ByVal OwnerItem As TreeListViewItem)
            Me.View = View
            Me.OwnerItem = OwnerItem
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Integer) As TreeListViewItem
            Get
                Return DirectCast(List(Index), TreeListViewItem)
            End Get
        End Property

        Public Function Add(ByVal Item As TreeListViewItem) As TreeListViewItem
            AddSilently(Item)
            Changed()
            Return Item
        End Function

        Public Function Add(ByVal Text As String, Optional ByVal ImageIndex As Integer = 0) As TreeListViewItem
            Return Add(New TreeListViewItem(New String() {Text}, ImageIndex))
        End Function

        Public Sub Remove(ByVal Item As TreeListViewItem)
            List.Remove(Item)
            Item.Container = Nothing
            Changed()
        End Sub

        Friend Sub AddSilently(ByVal Item As TreeListViewItem)
            Item.Container = Me
            List.Add(Item)
        End Sub

        Friend Sub ClearSilently()
            For Each Item As TreeListViewItem In List
                Item.Container = Nothing
            Next
            List.Clear()
        End Sub

        Friend Function OwnerView() As TreeListView
            If OwnerItem Is Nothing Then Return View
            Return OwnerItem.OwnerView()
        End Function

        ''' <summary>Shows the change when the rows of this collection are visible.</summary>
        Private Sub Changed()
            Dim TheView As TreeListView = OwnerView()
            If TheView IsNot Nothing Then TheView.Rebuild()
        End Sub
    End Class
End Namespace
