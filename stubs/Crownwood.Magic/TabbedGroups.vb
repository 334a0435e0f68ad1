' Stand-in for the Crownwood.Magic library (Controls namespace): groups of document tabs side by side.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace Crownwood.Magic.Controls
    ''' <summary>A part of a TabbedGroups: a leaf (one tab group) or a sequence of parts.</summary>
    Public MustInherit Class TabGroupBase
        Protected Friend ReadOnly Owner As TabbedGroups

        Protected Sub New(ByVal owner As TabbedGroups)
            Me.Owner = owner
        End Sub
    End Class

    ''' <summary>One group of tabs, shown by its own TabControl (GroupControl).</summary>
    Public Class TabGroupLeaf
        Inherits TabGroupBase

        Private ReadOnly Tabs As New TabControl

        Friend Sub New(ByVal owner As TabbedGroups)
            MyBase.New(owner)
            Tabs.Appearance = TabControl.VisualAppearance.MultiDocument
            Tabs.ShowClose = True
            AddHandler Tabs.ClosePressed, Sub(s As Object, e As EventArgs) owner.RequestClose(Me)
            AddHandler Tabs.MouseUp, AddressOf Tabs_MouseUp
            AddHandler Tabs.Enter, Sub(s As Object, e As EventArgs) owner.ActiveLeaf = Me
            AddHandler Tabs.SelectionChanged, Sub(s As Object, e As EventArgs) owner.ActiveLeaf = Me
        End Sub

        Public ReadOnly Property GroupControl() As Control
            Get
                Return Tabs
            End Get
        End Property

        Public ReadOnly Property TabPages() As TabPageCollection
            Get
                Return Tabs.TabPages
            End Get
        End Property

        ''' <summary>A right click on the tab row offers to close the shown page.</summary>
        Private Sub Tabs_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
            If e.Button <> MouseButtons.Right OrElse Tabs.SelectedTab Is Nothing Then Exit Sub
            Dim pm As New Crownwood.Magic.Menus.PopupMenu
            pm.MenuCommands.Add(New Crownwood.Magic.Menus.MenuCommand(Owner.CloseMenuText, Sub(s As Object, a As EventArgs) Owner.RequestClose(Me)))
            pm.TrackPopup(Tabs.PointToScreen(e.Location))
        End Sub
    End Class

    ''' <summary>A row of tab groups, laid out side by side.</summary>
    Public Class TabGroupSequence
        Inherits TabGroupBase

        Private ReadOnly Items As New ArrayList

        Friend Sub New(ByVal owner As TabbedGroups)
            MyBase.New(owner)
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As TabGroupBase
            Get
                Return CType(Items(index), TabGroupBase)
            End Get
        End Property

        Public Function AddNewLeaf() As TabGroupLeaf
            Dim leaf As New TabGroupLeaf(Owner)
            Items.Add(leaf)
            Owner.LeafAdded(leaf)
            Return leaf
        End Function

        ''' <summary>Removes every group; with AtLeastOneLeaf a new empty group takes their place.</summary>
        Public Sub Clear()
            For Each leaf As TabGroupLeaf In Items
                Owner.Controls.Remove(leaf.GroupControl)
            Next
            Items.Clear()
            Owner.ActiveLeaf = Nothing
            If Owner.AtLeastOneLeaf Then AddNewLeaf()
        End Sub

        Friend ReadOnly Property Leaves() As ArrayList
            Get
                Return Items
            End Get
        End Property
    End Class

    ''' <summary>Arguments of TabbedGroups.PageCloseRequest: setting Cancel keeps the page open.</summary>
    Public Class TGCloseRequestEventArgs
        Inherits CancelEventArgs

        Private ReadOnly _TabPage As TabPage
        Private ReadOnly _Leaf As TabGroupLeaf

        Public Sub New(ByVal leaf As TabGroupLeaf, ByVal tabPage As TabPage)
            _Leaf = leaf
            _TabPage = tabPage
        End Sub

        Public ReadOnly Property TabPage() As TabPage
            Get
                Return _TabPage
            End Get
        End Property

        Public ReadOnly Property Leaf() As TabGroupLeaf
            Get
                Return _Leaf
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Document tabs in one or more groups side by side. A page is closed by the close box, the tab row's
    ''' menu or CloseShortcut, after PageCloseRequest has let it go. The menu texts are kept for the menus.
    ''' </summary>
    Public Class TabbedGroups
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _RootSequence As TabGroupSequence
        Private _ActiveLeaf As TabGroupLeaf
        Private _ProminentLeaf As TabGroupLeaf
        Public AtLeastOneLeaf As Boolean = True
        Public SaveControls As Boolean = True
        Public CloseShortcut As Shortcut = Shortcut.CtrlShiftC
        Public CloseMenuText As String = "&Close"
        Public ProminentMenuText As String = "Prominent"
        Public RebalanceMenuText As String = "Rebalance"
        Public NewVerticalMenuText As String = "New Vertical Tab Group"
        Public NewHorizontalMenuText As String = "New Horizontal Tab Group"
        Public MoveNextMenuText As String = "Move to Next Tab Group"
        Public MovePreviousMenuText As String = "Move to Previous Tab Group"
        Public ResizeBarColor As Color = SystemColors.Control
        Public ResizeBarVector As Integer = 4

        Public Event PageCloseRequest(ByVal tg As TabbedGroups, ByVal e As TGCloseRequestEventArgs)
        Public Event TabControlCreated(ByVal tg As TabbedGroups, ByVal tc As TabControl)

        Public Sub New()
            Me.New(Crownwood.Magic.Common.VisualStyle.IDE)
        End Sub

        Public Sub New(ByVal style As Crownwood.Magic.Common.VisualStyle)
            _RootSequence = New TabGroupSequence(Me)
            _RootSequence.AddNewLeaf()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public ReadOnly Property RootSequence() As TabGroupSequence
            Get
                Return _RootSequence
            End Get
        End Property

        Public Property ActiveLeaf() As TabGroupLeaf
            Get
                If _ActiveLeaf Is Nothing Then Return FirstLeaf()
                Return _ActiveLeaf
            End Get
            Set(ByVal value As TabGroupLeaf)
                _ActiveLeaf = value
            End Set
        End Property

        ''' <summary>A leaf that takes the whole area while set; Nothing shares the area between all leaves.</summary>
        Public Property ProminentLeaf() As TabGroupLeaf
            Get
                Return _ProminentLeaf
            End Get
            Set(ByVal value As TabGroupLeaf)
                _ProminentLeaf = value
                PerformLayout()
            End Set
        End Property

        Public Function FirstLeaf() As TabGroupLeaf
            If _RootSequence.Count = 0 Then Return Nothing
            Return CType(_RootSequence(0), TabGroupLeaf)
        End Function

        Public Function LastLeaf() As TabGroupLeaf
            If _RootSequence.Count = 0 Then Return Nothing
            Return CType(_RootSequence(_RootSequence.Count - 1), TabGroupLeaf)
        End Function

        Public Function NextLeaf(ByVal leaf As TabGroupLeaf) As TabGroupLeaf
            Dim i As Integer = _RootSequence.Leaves.IndexOf(leaf)
            If i < 0 OrElse i + 1 >= _RootSequence.Count Then Return Nothing
            Return CType(_RootSequence(i + 1), TabGroupLeaf)
        End Function

        ''' <summary>Gives every group the same share of the width.</summary>
        Public Sub Rebalance(ByVal recurse As Boolean)
            PerformLayout()
        End Sub

        Friend Sub LeafAdded(ByVal leaf As TabGroupLeaf)
            Controls.Add(leaf.GroupControl)
            PerformLayout()
            RaiseEvent TabControlCreated(Me, CType(leaf.GroupControl, TabControl))
        End Sub

        ''' <summary>Asks PageCloseRequest about the shown page of the leaf and removes the page unless refused.</summary>
        Friend Sub RequestClose(ByVal leaf As TabGroupLeaf)
            Dim page As TabPage = CType(leaf.GroupControl, TabControl).SelectedTab
            If page Is Nothing Then Exit Sub
            Dim e As New TGCloseRequestEventArgs(leaf, page)
            RaiseEvent PageCloseRequest(Me, e)
            If Not e.Cancel AndAlso leaf.TabPages.Contains(page) Then leaf.TabPages.Remove(page)
        End Sub

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            If CloseShortcut <> Shortcut.None AndAlso CInt(keyData) = CInt(CloseShortcut) AndAlso ActiveLeaf IsNot Nothing Then
                RequestClose(ActiveLeaf)
                Return True
            End If
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

        Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
            MyBase.OnLayout(e)
            Dim leaves As ArrayList = _RootSequence.Leaves
            If leaves.Count = 0 Then Exit Sub
            Dim w As Integer = (Width - ResizeBarVector * (leaves.Count - 1)) \ leaves.Count
            Dim x As Integer
            For Each leaf As TabGroupLeaf In leaves
                Dim c As Control = leaf.GroupControl
                If _ProminentLeaf IsNot Nothing Then
                    c.Visible = leaf Is _ProminentLeaf
                    c.Bounds = ClientRectangle
                Else
                    c.Visible = True
                    c.Bounds = New Rectangle(x, 0, If(leaf Is leaves(leaves.Count - 1), Width - x, w), Height)
                    x += w + ResizeBarVector
                End If
            Next
        End Sub

        Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
            e.Graphics.Clear(ResizeBarColor)
        End Sub

        ''' <summary>The groups and the titles of their pages, as XML.</summary>
        Public Function SaveConfigToArray() As Byte()
            Dim ms As New IO.MemoryStream
            Dim w As New Xml.XmlTextWriter(ms, System.Text.Encoding.UTF8)
            w.WriteStartElement("TabbedGroups")
            For Each leaf As TabGroupLeaf In _RootSequence.Leaves
                w.WriteStartElement("Leaf")
                For Each p As TabPage In leaf.TabPages
                    w.WriteElementString("Page", p.Title)
                Next
                w.WriteEndElement()
            Next
            w.WriteEndElement()
            w.Flush()
            Return ms.ToArray()
        End Function

        ''' <summary>Applies a layout from SaveConfigToArray: as many groups as saved, each open page moved into
        ''' its saved group in the saved order (matched by title); pages not named keep their place.</summary>
        Public Sub LoadConfigFromArray(ByVal data As Byte())
            Dim doc As New Xml.XmlDocument
            doc.Load(New IO.MemoryStream(data))
            Dim saved As Xml.XmlNodeList = doc.DocumentElement.SelectNodes("Leaf")
            While _RootSequence.Count < saved.Count
                _RootSequence.AddNewLeaf()
            End While
            Dim placed As New ArrayList
            For i As Integer = 0 To saved.Count - 1
                Dim target As TabGroupLeaf = CType(_RootSequence(i), TabGroupLeaf)
                For Each title As Xml.XmlNode In saved(i).SelectNodes("Page")
                    For Each leaf As TabGroupLeaf In _RootSequence.Leaves
                        Dim page As TabPage = Nothing
                        For Each p As TabPage In leaf.TabPages
                            If page Is Nothing AndAlso p.Title = title.InnerText AndAlso Not placed.Contains(p) Then page = p
                        Next
                        If page Is Nothing Then Continue For
                        leaf.TabPages.Remove(page)
                        target.TabPages.Add(page)
                        placed.Add(page)
                        Exit For
                    Next
                Next
            Next
        End Sub
    End Class
End Namespace
