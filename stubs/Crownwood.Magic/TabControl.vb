' Stand-in for the Crownwood.Magic library (Controls namespace): the tab control and its pages, drawn on a
' plain Windows Forms control.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Crownwood.Magic.Controls
    ''' <summary>
    ''' A page of a TabControl. It holds its own child controls, or one control set through Control, which
    ''' then fills the page.
    ''' </summary>
    Public Class TabPage
        Inherits Panel

        Private _Title As String = ""
        Private _Control As Control
        Private _ImageIndex As Integer = -1
        Private _ImageList As ImageList
        Private _Icon As Icon

        Public Sub New()
        End Sub
        Public Sub New(ByVal title As String)
            _Title = title
        End Sub
        Public Sub New(ByVal title As String, ByVal control As Control)
            _Title = title
            Me.Control = control
        End Sub
        Public Sub New(ByVal title As String, ByVal control As Control, ByVal icon As Icon)
            Me.New(title, control)
            _Icon = icon
        End Sub

        Public Property Title() As String
            Get
                Return _Title
            End Get
            Set(ByVal value As String)
                _Title = value
                If Owner IsNot Nothing Then Owner.Invalidate()
            End Set
        End Property

        ''' <summary>The control shown on the page, filling it. Setting Nothing takes the old one off the page.</summary>
        Public Property Control() As Control
            Get
                Return _Control
            End Get
            Set(ByVal value As Control)
                If _Control IsNot Nothing AndAlso _Control.Parent Is Me Then Controls.Remove(_Control)
                _Control = value
                If value IsNot Nothing Then
                    value.Dock = DockStyle.Fill
                    value.Visible = True
                    Controls.Add(value)
                End If
            End Set
        End Property

        Public Property ImageIndex() As Integer
            Get
                Return _ImageIndex
            End Get
            Set(ByVal value As Integer)
                _ImageIndex = value
                If Owner IsNot Nothing Then Owner.Invalidate()
            End Set
        End Property

        Public Property ImageList() As ImageList
            Get
                Return _ImageList
            End Get
            Set(ByVal value As ImageList)
                _ImageList = value
            End Set
        End Property

        Public Property Icon() As Icon
            Get
                Return _Icon
            End Get
            Set(ByVal value As Icon)
                _Icon = value
                If Owner IsNot Nothing Then Owner.Invalidate()
            End Set
        End Property

        ''' <summary>True when this is the shown page of its TabControl. Setting True shows it.</summary>
        Public Property Selected() As Boolean
            Get
                Return Owner IsNot Nothing AndAlso Owner.SelectedTab Is Me
            End Get
            Set(ByVal value As Boolean)
                If value AndAlso Owner IsNot Nothing Then Owner.SelectedTab = Me
            End Set
        End Property

        Friend ReadOnly Property Owner() As TabControl
            Get
                Return TryCast(Parent, TabControl)
            End Get
        End Property

        ''' <summary>The image shown on the tab: the icon, else the page's or the control's image list entry.</summary>
        Friend Function TabImage(ByVal controlList As ImageList) As Image
            If _Icon IsNot Nothing Then Return New Icon(_Icon, 16, 16).ToBitmap()
            Dim il As ImageList = If(_ImageList, controlList)
            If il IsNot Nothing AndAlso _ImageIndex >= 0 AndAlso _ImageIndex < il.Images.Count Then Return il.Images(_ImageIndex)
            Return Nothing
        End Function
    End Class

    ''' <summary>The pages of a TabControl, in tab order.</summary>
    Public Class TabPageCollection
        Inherits CollectionBase

        Private ReadOnly Owner As TabControl

        Friend Sub New(ByVal owner As TabControl)
            Me.Owner = owner
        End Sub

        Public Function Add(ByVal value As TabPage) As TabPage
            List.Add(value)
            Return value
        End Function

        Public Sub AddRange(ByVal values As TabPage())
            For Each p As TabPage In values
                List.Add(p)
            Next
        End Sub

        Public Sub Insert(ByVal index As Integer, ByVal value As TabPage)
            List.Insert(index, value)
        End Sub

        Public Sub Remove(ByVal value As TabPage)
            If List.Contains(value) Then List.Remove(value)
        End Sub

        Public Function Contains(ByVal value As TabPage) As Boolean
            Return List.Contains(value)
        End Function

        Public Function IndexOf(ByVal value As TabPage) As Integer
            Return List.IndexOf(value)
        End Function

        Default Public ReadOnly Property Item(ByVal index As Integer) As TabPage
            Get
                Return CType(List(index), TabPage)
            End Get
        End Property

        Protected Overrides Sub OnInsertComplete(ByVal index As Integer, ByVal value As Object)
            Owner.PageAdded(CType(value, TabPage))
        End Sub
        Protected Overrides Sub OnRemoveComplete(ByVal index As Integer, ByVal value As Object)
            Owner.PageRemoved(CType(value, TabPage))
        End Sub
        Protected Overrides Sub OnClear()
            For Each p As TabPage In List
                Owner.Controls.Remove(p)
            Next
        End Sub
        Protected Overrides Sub OnClearComplete()
            Owner.PageRemoved(Nothing)
        End Sub
    End Class

    ''' <summary>
    ''' A row of tabs above or below a page area. A click on a tab shows its page and raises
    ''' SelectionChanged. The colour and style properties only change the drawing.
    ''' </summary>
    Public Class TabControl
        Inherits Control

        Public Enum VisualAppearance
            MultiDocument
            MultiForm
            MultiBox
        End Enum

        Public Enum HideTabsModes
            ShowAlways
            HideAlways
            HideUsingLogic
            HideWithoutMouse
        End Enum

        Private ReadOnly _TabPages As TabPageCollection
        Private _Selected As TabPage
        Private _Appearance As VisualAppearance = VisualAppearance.MultiForm
        Private _HideTabsMode As HideTabsModes = HideTabsModes.ShowAlways
        Private _PositionTop As Boolean
        Private _ShowClose As Boolean
        Private _ImageList As ImageList
        Private _Offsets As New Padding(0)
        Public IDEPixelArea As Boolean = True
        Public IDEPixelBorder As Boolean
        Public ShowArrows As Boolean = True
        Public TextColor As Color = SystemColors.ControlText
        Public TextInactiveColor As Color = SystemColors.GrayText
        Public ButtonActiveColor As Color = SystemColors.ControlText
        Public ButtonInactiveColor As Color = SystemColors.GrayText

        Public Event SelectionChanged As EventHandler
        ''' <summary>The close box on the tab row was pressed.</summary>
        Public Event ClosePressed As EventHandler

        Public Sub New()
            _TabPages = New TabPageCollection(Me)
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
        End Sub

        Public ReadOnly Property TabPages() As TabPageCollection
            Get
                Return _TabPages
            End Get
        End Property

        Public Property Appearance() As VisualAppearance
            Get
                Return _Appearance
            End Get
            Set(ByVal value As VisualAppearance)
                _Appearance = value
                Relayout()
            End Set
        End Property

        Public Property HideTabsMode() As HideTabsModes
            Get
                Return _HideTabsMode
            End Get
            Set(ByVal value As HideTabsModes)
                _HideTabsMode = value
                Relayout()
            End Set
        End Property

        ''' <summary>Tabs above the pages. Document tabs are always on top.</summary>
        Public Property PositionTop() As Boolean
            Get
                Return _PositionTop
            End Get
            Set(ByVal value As Boolean)
                _PositionTop = value
                Relayout()
            End Set
        End Property

        Public Property ShowClose() As Boolean
            Get
                Return _ShowClose
            End Get
            Set(ByVal value As Boolean)
                _ShowClose = value
                Invalidate()
            End Set
        End Property

        Public Property ImageList() As ImageList
            Get
                Return _ImageList
            End Get
            Set(ByVal value As ImageList)
                _ImageList = value
                Relayout()
            End Set
        End Property

        Public Property ControlLeftOffset() As Integer
            Get
                Return _Offsets.Left
            End Get
            Set(ByVal value As Integer)
                _Offsets.Left = value
                Relayout()
            End Set
        End Property
        Public Property ControlRightOffset() As Integer
            Get
                Return _Offsets.Right
            End Get
            Set(ByVal value As Integer)
                _Offsets.Right = value
                Relayout()
            End Set
        End Property
        Public Property ControlTopOffset() As Integer
            Get
                Return _Offsets.Top
            End Get
            Set(ByVal value As Integer)
                _Offsets.Top = value
                Relayout()
            End Set
        End Property
        Public Property ControlBottomOffset() As Integer
            Get
                Return _Offsets.Bottom
            End Get
            Set(ByVal value As Integer)
                _Offsets.Bottom = value
                Relayout()
            End Set
        End Property

        ''' <summary>The shown page. A page that is not (yet) one of TabPages is ignored; the first page added is shown.</summary>
        Public Property SelectedTab() As TabPage
            Get
                Return _Selected
            End Get
            Set(ByVal value As TabPage)
                If value Is _Selected OrElse value Is Nothing OrElse Not _TabPages.Contains(value) Then Exit Property
                _Selected = value
                ShowSelected()
                RaiseEvent SelectionChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>Index of the shown page, -1 when there is none.</summary>
        Public Property SelectedIndex() As Integer
            Get
                Return _TabPages.IndexOf(SelectedTab)
            End Get
            Set(ByVal value As Integer)
                If value >= 0 AndAlso value < _TabPages.Count Then SelectedTab = _TabPages(value)
            End Set
        End Property

        Friend Sub PageAdded(ByVal page As TabPage)
            page.Visible = False
            Controls.Add(page)
            If _Selected Is Nothing Then
                SelectedTab = page
            Else
                Relayout()
            End If
        End Sub

        Friend Sub PageRemoved(ByVal page As TabPage)
            If page IsNot Nothing Then Controls.Remove(page)
            If _Selected IsNot Nothing AndAlso Not _TabPages.Contains(_Selected) Then
                _Selected = Nothing
                If _TabPages.Count > 0 Then SelectedTab = _TabPages(0) Else RaiseEvent SelectionChanged(Me, EventArgs.Empty)
            End If
            Relayout()
        End Sub

        Private Sub ShowSelected()
            For Each p As TabPage In _TabPages
                p.Visible = p Is _Selected
            Next
            Relayout()
        End Sub

        Private ReadOnly Property TabsOnTop() As Boolean
            Get
                Return _PositionTop OrElse _Appearance = VisualAppearance.MultiDocument
            End Get
        End Property

        Private ReadOnly Property TabRowHeight() As Integer
            Get
                If _HideTabsMode = HideTabsModes.HideAlways Then Return 0
                If _HideTabsMode = HideTabsModes.HideUsingLogic AndAlso _TabPages.Count < 2 Then Return 0
                Return Math.Max(Font.Height + 8, If(_ImageList IsNot Nothing, _ImageList.ImageSize.Height + 6, 22))
            End Get
        End Property

        ''' <summary>The area of the shown page.</summary>
        Private Function PageBounds() As Rectangle
            Dim h As Integer = TabRowHeight
            Dim r As New Rectangle(0, If(TabsOnTop, h, 0), Width, Height - h)
            r = New Rectangle(r.X + _Offsets.Left, r.Y + _Offsets.Top, r.Width - _Offsets.Horizontal, r.Height - _Offsets.Vertical)
            Return New Rectangle(r.X, r.Y, Math.Max(0, r.Width), Math.Max(0, r.Height))
        End Function

        Private Sub Relayout()
            Dim r As Rectangle = PageBounds()
            For Each p As TabPage In _TabPages
                p.Bounds = r
            Next
            Invalidate()
        End Sub

        Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
            Dim r As Rectangle = PageBounds()
            For Each p As TabPage In _TabPages
                p.Bounds = r
            Next
            MyBase.OnLayout(e)
        End Sub

        Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
            MyBase.OnFontChanged(e)
            Relayout()
        End Sub

        Private Function RowBounds() As Rectangle
            Dim h As Integer = TabRowHeight
            Return New Rectangle(0, If(TabsOnTop, 0, Height - h), Width, h)
        End Function

        Private Function CloseBox() As Rectangle
            Dim row As Rectangle = RowBounds()
            Return New Rectangle(row.Right - 18, row.Top + (row.Height - 14) \ 2, 14, 14)
        End Function

        ''' <summary>The bounds of each tab, in page order.</summary>
        Private Function TabBounds(ByVal g As Graphics) As Rectangle()
            Dim row As Rectangle = RowBounds()
            Dim ret(_TabPages.Count - 1) As Rectangle
            Dim x As Integer = 2
            For i As Integer = 0 To _TabPages.Count - 1
                Dim p As TabPage = _TabPages(i)
                Dim w As Integer = TextRenderer.MeasureText(g, p.Title, Font).Width + 12
                If p.TabImage(_ImageList) IsNot Nothing Then w += 20
                ret(i) = New Rectangle(x, row.Top + 2, w, row.Height - 4)
                x += w + If(_Appearance = VisualAppearance.MultiBox, 4, 1)
            Next
            Return ret
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.Clear(BackColor)
            Dim row As Rectangle = RowBounds()
            If row.Height = 0 Then Exit Sub
            Dim tabs As Rectangle() = TabBounds(g)
            For i As Integer = 0 To tabs.Length - 1
                Dim p As TabPage = _TabPages(i)
                Dim r As Rectangle = tabs(i)
                Dim sel As Boolean = p Is SelectedTab
                If sel Then
                    g.FillRectangle(If(_Appearance = VisualAppearance.MultiBox, SystemBrushes.ControlLightLight, SystemBrushes.Window), r)
                    g.DrawRectangle(SystemPens.ControlDark, r)
                ElseIf _Appearance <> VisualAppearance.MultiBox Then
                    g.DrawLine(SystemPens.ControlDark, r.Right, r.Top + 3, r.Right, r.Bottom - 3)
                End If
                Dim textRect As Rectangle = r
                Dim img As Image = p.TabImage(_ImageList)
                If img IsNot Nothing Then
                    g.DrawImage(img, r.Left + 4, r.Top + (r.Height - 16) \ 2, 16, 16)
                    textRect = New Rectangle(r.Left + 20, r.Top, r.Width - 20, r.Height)
                End If
                TextRenderer.DrawText(g, p.Title, Font, textRect, If(sel, TextColor, TextInactiveColor), TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            Next
            If _ShowClose Then
                Dim cb As Rectangle = CloseBox()
                Using pen As New Pen(ButtonActiveColor, 2)
                    g.DrawLine(pen, cb.Left + 3, cb.Top + 3, cb.Right - 3, cb.Bottom - 3)
                    g.DrawLine(pen, cb.Right - 3, cb.Top + 3, cb.Left + 3, cb.Bottom - 3)
                End Using
            End If
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If _ShowClose AndAlso e.Button = MouseButtons.Left AndAlso CloseBox().Contains(e.Location) Then
                RaiseEvent ClosePressed(Me, EventArgs.Empty)
                Exit Sub
            End If
            Dim tabs As Rectangle()
            Using g As Graphics = CreateGraphics()
                tabs = TabBounds(g)
            End Using
            For i As Integer = 0 To tabs.Length - 1
                If tabs(i).Contains(e.Location) Then
                    SelectedTab = _TabPages(i)
                    Exit For
                End If
            Next
        End Sub
    End Class
End Namespace
