Namespace GUIExtensions
    ''' <summary>
    ''' A tree view bound to a ListItem hierarchy: SetRoot shows the root's sub-entries as the top
    ''' nodes (the root itself is not shown), GetRoot gives the tree back as ListItems, with each
    ''' node's Tag as the entry's ConnectedValue. Levels count from 1 for the top nodes. With
    ''' check boxes and NoAdvancedChecking off, checking a node checks or clears its whole branch.
    ''' </summary>
    Public Class ShiftTreeView
        Inherits TreeView

        Private Root As ListItem
        Private _NoAdvancedChecking As Boolean = True
        Private _AllowLabelEdit As Boolean = True
        Private Checking As Boolean

        Public Event ItemDoubleClicked(ByVal sender As Object, ByVal e As TreeViewEventArgs)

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

        ''' <summary>When False, a check mark set or cleared on a node applies to all nodes below it.</summary>
        <System.ComponentModel.DefaultValue(True)> _
        Public Property NoAdvancedChecking() As Boolean
            Get
                Return _NoAdvancedChecking
            End Get
            Set(ByVal Value As Boolean)
                _NoAdvancedChecking = Value
            End Set
        End Property

        Public Sub SetRoot(ByVal NewRoot As ListItem)
            Root = NewRoot
            BeginUpdate()
            Nodes.Clear()
            If NewRoot.SubEntries IsNot Nothing Then
                For Each Entry As ListItem In NewRoot.SubEntries
                    Nodes.Add(ToNode(Entry))
                Next
            End If
            EndUpdate()
        End Sub

        ''' <summary>
        ''' The shown tree as a new ListItem hierarchy under a copy of the root last set (an empty
        ''' root when none was set).
        ''' </summary>
        Public Function GetRoot() As ListItem
            Dim Result As ListItem
            If Root Is Nothing Then
                Result = New ListItem("", Nothing, 0)
            Else
                Result = New ListItem(Root.Text, Root.ConnectedValue, Root.Index)
                Result.Checked = Root.Checked
                Result.SelectedImage = Root.SelectedImage
                Result.UnSelectedImage = Root.UnSelectedImage
            End If
            AddEntries(Result, Nodes)
            Return Result
        End Function

        ''' <summary>
        ''' Depth of the selected node: 1 for a top node, -1 when nothing is selected.
        ''' </summary>
        Public Function GetCurrentLevel() As Integer
            If SelectedNode Is Nothing Then Return -1
            Return SelectedNode.Level + 1
        End Function

        ''' <summary>Adds a node below the selected node, or at the top when nothing is selected.</summary>
        Public Sub AddToCurrentNode(ByVal Text As String, ByVal Value As Extensions.IRestorable, ByVal SelectedImage As Integer, ByVal UnSelectedImage As Integer)
            AddBelow(SelectedNode, Text, Value, SelectedImage, UnSelectedImage)
        End Sub

        ''' <summary>Adds a node beside the selected node.</summary>
        Public Sub AddToCurrentParentNode(ByVal Text As String, ByVal Value As Extensions.IRestorable, ByVal SelectedImage As Integer, ByVal UnSelectedImage As Integer)
            AddBelow(Ancestor(1), Text, Value, SelectedImage, UnSelectedImage)
        End Sub

        ''' <summary>Adds a node beside the selected node's parent.</summary>
        Public Sub AddToCurrentParentParentNode(ByVal Text As String, ByVal Value As Extensions.IRestorable, ByVal SelectedImage As Integer, ByVal UnSelectedImage As Integer)
            AddBelow(Ancestor(2), Text, Value, SelectedImage, UnSelectedImage)
        End Sub

        ''' <summary>Adds a node beside the selected node's grandparent.</summary>
        Public Sub AddToCurrentParentParentParentNode(ByVal Text As String, ByVal Value As Extensions.IRestorable, ByVal SelectedImage As Integer, ByVal UnSelectedImage As Integer)
            AddBelow(Ancestor(3), Text, Value, SelectedImage, UnSelectedImage)
        End Sub

        Private Function Ancestor(ByVal Steps As Integer) As TreeNode
            Dim Node As TreeNode = SelectedNode
            For i As Integer = 1 To Steps
                If Node Is Nothing Then Exit For
                Node = Node.Parent
            Next
            Return Node
        End Function

        ''' <summary>Adds the node under Parent (at the top for Nothing) and selects it.</summary>
        Private Sub AddBelow(ByVal Parent As TreeNode, ByVal Text As String, ByVal Value As Extensions.IRestorable, ByVal SelectedImage As Integer, ByVal UnSelectedImage As Integer)
            Dim Node As New TreeNode(Text, UnSelectedImage, SelectedImage)
            Node.Tag = Value
            If Parent Is Nothing Then
                Nodes.Add(Node)
            Else
                Parent.Nodes.Add(Node)
                Parent.Expand()
            End If
            SelectedNode = Node
        End Sub

        Private Shared Function ToNode(ByVal Entry As ListItem) As TreeNode
            Dim Node As New TreeNode(Entry.Text)
            If Entry.UnSelectedImage >= 0 Then Node.ImageIndex = Entry.UnSelectedImage
            If Entry.SelectedImage >= 0 Then Node.SelectedImageIndex = Entry.SelectedImage
            Node.Tag = Entry.ConnectedValue
            Node.Checked = Entry.Checked
            If Entry.SubEntries IsNot Nothing Then
                For Each SubEntry As ListItem In Entry.SubEntries
                    Node.Nodes.Add(ToNode(SubEntry))
                Next
            End If
            Return Node
        End Function

        Private Shared Sub AddEntries(ByVal Parent As ListItem, ByVal Children As TreeNodeCollection)
            For Each Node As TreeNode In Children
                Dim Entry As New ListItem(Node.Text, DirectCast(Node.Tag, Extensions.IRestorable), Node.Index)
                Entry.Checked = Node.Checked
                Entry.SelectedImage = Node.SelectedImageIndex
                Entry.UnSelectedImage = Node.ImageIndex
                AddEntries(Entry, Node.Nodes)
                Parent.SubEntries.Add(Node.Index, Entry)
            Next
        End Sub

        Protected Overrides Sub OnBeforeLabelEdit(ByVal e As NodeLabelEditEventArgs)
            If Not _AllowLabelEdit Then e.CancelEdit = True
            MyBase.OnBeforeLabelEdit(e)
        End Sub

        Protected Overrides Sub OnAfterCheck(ByVal e As TreeViewEventArgs)
            MyBase.OnAfterCheck(e)
            If _NoAdvancedChecking OrElse Checking Then Exit Sub
            Checking = True
            Try
                CheckBranch(e.Node.Nodes, e.Node.Checked)
            Finally
                Checking = False
            End Try
        End Sub

        Private Shared Sub CheckBranch(ByVal Children As TreeNodeCollection, ByVal Value As Boolean)
            For Each Node As TreeNode In Children
                Node.Checked = Value
                CheckBranch(Node.Nodes, Value)
            Next
        End Sub

        Protected Overrides Sub OnNodeMouseDoubleClick(ByVal e As TreeNodeMouseClickEventArgs)
            MyBase.OnNodeMouseDoubleClick(e)
            RaiseEvent ItemDoubleClicked(Me, New TreeViewEventArgs(e.Node, TreeViewAction.ByMouse))
        End Sub
    End Class
End Namespace
