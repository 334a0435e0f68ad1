' Provides the pieces of a room view surface: a double-buffered panel, a resizable container with
' a right-click menu, and an abstract Child control that handles selection, dragging, edge
' resizing and drag-and-drop. For Child, MouseDown chooses between a resize (press inside the edge
' band) and a select-then-move; MouseMove applies the drag or resize while the left button is
' down, and sets a resize cursor when no button is held; MouseUp hands a moved child to whatever
' container is under the pointer. Selection is always routed through Roomview.SelectedItems, and
' the IsSelected setter raises OnSelect or OnUnSelect. BaseContainer adjusts the protected fields
' ResizeArea, NoMaxSize and LeaveBounds, which steer Child's resize clamping.
Imports SolbeLio.CommEngine
Imports Crownwood.Magic.Menus
Imports SolbeLio.CommTeaching.GUIExtensions


Namespace Plugins.Roomview
Public NotInheritable Class ControlContainerPanel
    Inherits ContainerControl

    ''' <summary>
    ''' ResizeRedraw repaints the whole panel on every size change, and AllPaintingInWmPaint with
    ''' DoubleBuffer and UserPaint paints through an off-screen buffer to avoid flicker.
    ''' </summary>
    Public Sub New()
        ResizeRedraw = True
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        SetStyle(ControlStyles.DoubleBuffer, True)
        SetStyle(ControlStyles.UserPaint, True)
    End Sub


End Class

Public NotInheritable Class BaseContainer
    Inherits Container


    Private DragRight As Boolean, DragDown As Boolean
    Private StartSize As Size, CtrlStartSize As Size
    Private MStartPos As Point


    Public Sub New(Roomview As RoomviewPlugin)
        MyBase.New(Roomview, False, False)
        InitializeComponent()
        ControlContainer.BackColor = ControlPaint.LightLight(SystemColors.Control)
        ' An 8-pixel band covers the 7-pixel grips that OnPaint draws starting 8 pixels in from
        ' the right and bottom edges.
        ResizeArea = 8
        ' With NoMaxSize and LeaveBounds both True, the resize code skips its clamps to the
        ' parent's right/bottom and to zero on the left/top, so the container may grow past or
        ' start outside its parent.
        NoMaxSize = True
        LeaveBounds = True

    End Sub


    ''' <summary>
    ''' Right-clicking selects only this container, then copies every command of Roomview.ctxMain
    ''' into a fresh popup. Because the handler also serves ControlContainer, the click point is
    ''' converted to screen coordinates through the sender, whose coordinates the event uses.
    ''' </summary>
    Private Sub BaseContainer_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseUp, ControlContainer.MouseUp
		If (e.Button And MouseButtons.Right) <> 0 Then
            Roomview.SelectedItems.SetSingleSelection(Me)
            Dim ctx As New PopupMenu
			For Each item As MenuCommand In Roomview.ctxMain.MenuCommands
                ctx.MenuCommands.Add(item)
            Next
            ctx.TrackPopup(CType(sender, Control).PointToScreen(New Point(e.X, e.Y)))
        End If
	End Sub

    ''' <summary>
    ''' Draws 7x7 grip squares. The bottom-right grip is always drawn; the middle grips appear only
    ''' when both sides exceed 32. Example: Width 200, Height 100 gives grips at (192,92), (96,92)
    ''' and (192,46).
    ''' </summary>
    Protected Overloads Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim pen As New Pen(ControlPaint.Dark(SystemColors.Control))
        e.Graphics.DrawRectangle(pen, New Rectangle(Width - 8, Height - 8, 7, 7))
        If Height > 32 AndAlso Width > 32 Then
            e.Graphics.DrawRectangle(pen, New Rectangle((Width \ 2) - 4, Height - 8, 7, 7))
            e.Graphics.DrawRectangle(pen, New Rectangle(Width - 8, (Height \ 2) - 4, 7, 7))
        End If
        ' The pen is disposed here because a new one is created on every paint.
        pen.Dispose()
    End Sub





End Class

Public MustInherit Class Child
    Inherits Control

    Public Event OnUnSelect()
    Public Event OnSelect()

    Private _ParentContainer As Container
    Public Property ParentContainer() As Container
        Get
            Return _ParentContainer
        End Get
        Set(ByVal Value As Container)
            _ParentContainer = Value
        End Set
    End Property

    Private _IsSelected As Boolean = False
    Public Property IsSelected() As Boolean
        Get
            Return _IsSelected
        End Get
        Set(Value As Boolean)
            ' Each assignment raises an event, even when the value is unchanged.
            If Value Then
                _IsSelected = True
                RaiseEvent OnSelect()
            Else
                _IsSelected = False
                RaiseEvent OnUnSelect()
            End If
        End Set
    End Property


    Private _Removable As Boolean
    Private _Resizable As Boolean
    Private _Moveable As Boolean

    Public Sub New(ByVal Roomview As RoomviewPlugin, ByVal Resizable As Boolean, ByVal Moveable As Boolean, ByVal Removable As Boolean)
        _Roomview = Roomview
        _Children = New ChildCollection
        _Moveable = Moveable
        _Resizable = Resizable
        _Removable = Removable

        ' These defaults are a 4-pixel resize band and a 112x112 minimum; derived classes may
        ' reassign them after this constructor runs.
        ResizeArea = 4
        MinSize = New Size(112, 112)

        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        SetStyle(ControlStyles.DoubleBuffer, True)
        SetStyle(ControlStyles.UserPaint, True)
        ResizeRedraw = True
    End Sub

    Public ReadOnly Property Removable() As Boolean
        Get
            Return _Removable
        End Get
    End Property

    Private WithEvents _Roomview As RoomviewPlugin
    Public ReadOnly Property Roomview() As RoomviewPlugin
        Get
            Return _Roomview
        End Get
    End Property

    Private _Children As ChildCollection
    Public ReadOnly Property Children() As ChildCollection
        Get
            Return _Children
        End Get
    End Property


#Region "Selection/Movement/Resize"

    Private TempPosition As Point
    Private TempBounds As Rectangle

    Private HasMoved As Boolean
    Private DoResize As Boolean
    Private DoMove As Boolean
    ''' <summary>
    ''' Width in pixels of the edge band where a left press starts a resize instead of a move.
    ''' </summary>
    Protected ResizeArea As Integer
    Protected MinSize As Size
    ''' <summary>
    ''' When False, resizing clips the left and top edges at 0.
    ''' </summary>
    Protected LeaveBounds As Boolean
    ''' <summary>
    ''' When False, resizing clips the right and bottom edges at the parent's size.
    ''' </summary>
    Protected NoMaxSize As Boolean

    Private Sub Child_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseDown
        If (e.Button And MouseButtons.Left) <> 0 Then
            Me.BringToFront()
            If _Resizable Then
                ' The empty Then branch means an inner press falls through to selection. Example:
                ' Width 100, ResizeArea 4: X = 2 or 97 starts a resize, while X from 4 to 96 does
                ' not.
                If e.X >= ResizeArea AndAlso e.Y >= ResizeArea AndAlso e.X <= Width - ResizeArea AndAlso e.Y <= Height - ResizeArea Then
                Else
                    TempPosition = New Point(e.X, e.Y)
                    TempBounds = Me.Bounds
                    DoResize = True
                    ' Leaving here means a resize press does not change the selection or set
                    ' DoMove.
                    Exit Sub
                End If
            End If

            HasMoved = False
            TempPosition = New Point(e.X, e.Y)
            ' Ctrl or Shift toggles this child's membership in the selection; a plain click makes
            ' it the only selected item.
            If (Control.ModifierKeys And Keys.Control) <> 0 OrElse (Control.ModifierKeys And Keys.Shift) <> 0 Then
                If Not IsSelected Then
                    Roomview.SelectedItems.Add(Me)
                Else
                    Roomview.SelectedItems.Remove(Me)
                End If
            Else
                Roomview.SelectedItems.SetSingleSelection(Me)
            End If
            DoMove = _Moveable
        End If
    End Sub

    Private Sub Child_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseMove
        If (e.Button And MouseButtons.Left) <> 0 Then
            ' While moving, the control follows the mouse, so the pointer stays near TempPosition
            ' in control coordinates and dX/dY are the increment since the last event.
            Dim dX As Integer = e.X - TempPosition.X
            Dim dY As Integer = e.Y - TempPosition.Y
            Dim newBounds As Rectangle
            If DoMove Then
                ' A 4-pixel threshold stops a simple click from moving the control; after the
                ' first move, every delta is applied.
                If HasMoved OrElse Math.Abs(dX) > 4 OrElse Math.Abs(dY) > 4 Then
                    newBounds = New Rectangle(Left + dX, Top + dY, Width, Height)
                    With newBounds
                        HasMoved = True
                        ' When the new rectangle leaves the parent, Roomview.DragToParentContainer
                        ' is offered the move first; only if it returns False is the rectangle
                        ' clamped. Example: parent width 300, Width 100, Left 250 gives Right 350,
                        ' so X becomes 250 - 50 = 200.
                        If .Left < 0 OrElse .Top < 0 OrElse .Bottom > Parent.Height OrElse .Right > Parent.Width Then
                            If Not Roomview.DragToParentContainer(Me, .Location) Then
                                If .X < 0 Then
                                    .X = 0
                                End If
                                If .Y < 0 Then
                                    .Y = 0
                                End If
                                If .Bottom > Parent.Height Then
                                    .Y = .Y - (.Bottom - Parent.Height)
                                End If
                                If .Right > Parent.Width Then
                                    .X = .X - (.Right - Parent.Width)
                                End If
                                Bounds = newBounds
                            End If
                        Else
                            Bounds = newBounds
                        End If
                    End With
                End If
            ElseIf DoResize Then
                ' Left/top resizing moves the control's origin, so it adds increments to the
                ' current Bounds. Right/bottom resizing keeps the origin, so e.X keeps growing
                ' away from TempPosition and is added to TempBounds. Example: width 200, press at
                ' X 198, move to X 230 gives Width 232.
                newBounds = Me.Bounds
                If TempPosition.X < ResizeArea Then
                    newBounds.X += dX
                    newBounds.Width -= dX
                End If
                If TempPosition.Y < ResizeArea Then
                    newBounds.Y += dY
                    newBounds.Height -= dY
                End If
                If TempPosition.X > TempBounds.Width - ResizeArea Then
                    newBounds.Width = TempBounds.Width + dX
                End If
                If TempPosition.Y > TempBounds.Height - ResizeArea Then
                    newBounds.Height = TempBounds.Height + dY
                End If

                ' When the left edge goes below 0, the width shrinks by the overshoot so the right
                ' edge stays where it was.
                If Not LeaveBounds AndAlso newBounds.X < 0 Then
                    newBounds.Width += newBounds.X
                    newBounds.X = 0
                End If
                If Not LeaveBounds AndAlso newBounds.Y < 0 Then
                    newBounds.Height += newBounds.Y
                    newBounds.Y = 0
                End If

                If Not NoMaxSize AndAlso newBounds.Right > Parent.Width Then
                    newBounds.Width = Parent.Width - newBounds.Left
                End If
                If Not NoMaxSize AndAlso newBounds.Bottom > Parent.Height Then
                    newBounds.Height = Parent.Height - newBounds.Top
                End If

                ' The minimum size is applied last, so it wins over the parent clamps and may push
                ' the control past its parent.
                If newBounds.Width < MinSize.Width Then
                    newBounds.Width = MinSize.Width
                End If
                If newBounds.Height < MinSize.Height Then
                    newBounds.Height = MinSize.Height
                End If

                ' Bounds is assigned only on a real change, which avoids needless relayout and
                ' repaint.
                If Not Bounds.Equals(newBounds) Then
                    Bounds = newBounds
                End If

            End If
        Else
            ' With no button held, only cursor feedback is given for the edge band.
            If _Resizable Then
                If e.X >= ResizeArea AndAlso e.Y >= ResizeArea AndAlso e.X <= Width - ResizeArea AndAlso e.Y <= Height - ResizeArea Then
                Else
                    Dim Left As Boolean = e.X < ResizeArea
                    Dim Right As Boolean = e.X > Width - ResizeArea
                    Dim Top As Boolean = e.Y < ResizeArea
                    Dim Bottom As Boolean = e.Y > Height - ResizeArea
                    ' Top-left and bottom-right corners get the NW-SE diagonal cursor; the other
                    ' two corners get NE-SW.
                    If (Left AndAlso Top) OrElse (Right AndAlso Bottom) Then
                        Cursor = Cursors.SizeNWSE
                    ElseIf (Top AndAlso Right) OrElse (Left AndAlso Bottom) Then
                        Cursor = Cursors.SizeNESW
                    ElseIf (Top OrElse Bottom) Then
                        Cursor = Cursors.SizeNS
                    ElseIf (Right OrElse Left) Then
                        Cursor = Cursors.SizeWE
                    End If
                    Exit Sub
                End If
            End If
            ' Over the inner area the cursor goes back to default.
            If _Resizable Then
                Cursor = Cursors.Default
            End If
        End If
    End Sub

    Private Sub Child_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseUp
        If (e.Button And MouseButtons.Left) <> 0 Then
            ' After a real drag, the container under the pointer, found from screen coordinates,
            ' receives this child through Roomview.DragToContainer.
            If HasMoved AndAlso Not DoResize Then
                Dim cont As Container = Roomview.GetContainerFromPoint(Me.PointToScreen(New Point(e.X, e.Y)), Me)
                Roomview.DragToContainer(Me, cont)
            End If
            ' Both flags are cleared so the next MouseMove does nothing until another press.
            DoMove = False
            If DoResize Then
                Cursor = Cursors.Default
            End If
            DoResize = False
        End If
    End Sub
#End Region

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' Setting a WithEvents field to Nothing also detaches any handlers bound through it.
            _Roomview = Nothing
        End If
        MyBase.Dispose(disposing)
    End Sub

    Protected Overridable Sub ChildDragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragEnter
        ' Any effect the drag source allows is accepted.
        e.Effect = e.AllowedEffect
    End Sub

    Protected Overridable Sub ChildDragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragDrop
        ' The dropped DragDropEngine gets this child and the currently selected comm sockets; any
        ' exception from the cast or from OnDrop is caught and the drop ends without effect.
        Try

            Dim DD = CType(e.Data.GetData(GetType(DragDropEngine)), SolbeLio.CommTeaching.GUIExtensions.DragDropEngine)
            DD.OnDrop(Me, Roomview.GetSelectedCommSockets)
        Catch ex As Exception

        End Try

    End Sub

    Protected Overridable Sub ChildDragOver(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragOver
        ' Runs on every DragOver event. With Ctrl or Shift held it only adds this child, never
        ' removes it, unlike the toggle in MouseDown.
        If (Control.ModifierKeys And Keys.Control) <> 0 OrElse (Control.ModifierKeys And Keys.Shift) <> 0 Then
            Roomview.SelectedItems.Add(Me)
        Else
            Roomview.SelectedItems.SetSingleSelection(Me)
        End If
    End Sub

End Class
End Namespace
