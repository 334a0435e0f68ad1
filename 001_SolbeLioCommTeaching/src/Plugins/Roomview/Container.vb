' Provides a room view child that hosts other controls and lets the user drag a selection marquee
' across its ControlContainer. Mouse moves with the left button held start and stretch the
' marquee, which is drawn as four thin panels. A release, or a later move without the left button,
' hides the panels and passes the enclosed rectangle to the owning RoomviewPlugin. Private fields
' carry the drag state between these handlers, and a second MouseMove handler on the same control
' sets the cursor from the plugin's mode.
Option Strict On

Namespace Plugins.Roomview
    Public Class Container : Inherits Child
#Region "Global Variables"
        Public Event OnNameChanged()
#End Region
#Region "Constructors"
        ''' <summary>
        ''' Creates a container that is both movable and removable.
        ''' </summary>
        Sub New(ByVal Roomview As RoomviewPlugin)
            Me.New(Roomview, True, True)
        End Sub
        Sub New(ByVal Roomview As RoomviewPlugin, ByVal Moveable As Boolean, ByVal Removable As Boolean)
            MyBase.New(Roomview, True, Moveable, Removable)
            InitializeComponent()
        End Sub
#End Region
#Region "DoEvents"
        ''' <summary>
        ''' Lets outside code raise OnNameChanged, since a Visual Basic event can only be raised
        ''' from inside its declaring class.
        ''' </summary>
        Sub DoNameChanged()
            RaiseEvent OnNameChanged()
        End Sub
#End Region
#Region "Marquee Select"
        ''' <summary>
        ''' One edge of the marquee, where Size is the height for pnlR and pnlL and the width for
        ''' pnlT and pnlB.
        ''' </summary>
        Private Structure Segment
            Dim Top As Integer
            Dim Left As Integer
            Dim Size As Integer
        End Structure
        ''' <summary>
        ''' Drag state shared by the two MouseMove handlers, the MouseUp handler and MouseReleased.
        ''' </summary>
        Private MouseIsDown As Boolean
        Private StartPos As Point
        Public MarqueeIsVisible As Boolean
        Private DoDrag As Boolean
        Private LastPos As Point
        Private DragAreaS As Size
        Private DragAreaL As Point
        ''' <summary>
        ''' The marquee begins on the first move with the left button held rather than on MouseDown,
        ''' so StartPos is that move's position and all four panels are collapsed to zero length
        ''' there.
        ''' </summary>
        Private Sub Marquee_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ControlContainer.MouseMove
            If MouseIsDown = False Then
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    MouseIsDown = True
                    MarqueeIsVisible = False
                    StartPos.X = e.X
                    StartPos.Y = e.Y
                    MouseIsDown = True
                    pnlR.Left = e.X
                    pnlR.Top = e.Y
                    pnlR.Height = 0
                    pnlL.Left = e.X
                    pnlL.Top = e.Y
                    pnlL.Height = 0
                    pnlT.Top = e.Y
                    pnlT.Left = e.X
                    pnlT.Width = 0
                    pnlB.Top = e.Y
                    pnlB.Left = e.X
                    pnlB.Width = 0
                End If
            End If
            If MouseIsDown = True Then
                If MarqueeIsVisible = False Then
                    ' The panels appear only after the pointer is more than 2 pixels from StartPos
                    ' on either axis, so a plain click never shows a marquee and MouseReleased
                    ' then selects nothing.
                    If StartPos.X - e.X > 2 OrElse StartPos.X - e.X < -2 OrElse _
                    StartPos.Y - e.Y > 2 OrElse StartPos.Y - e.Y < -2 Then
                        pnlR.Show()
                        pnlL.Show()
                        pnlT.Show()
                        pnlB.Show()
                        pnlR.BringToFront()
                        pnlL.BringToFront()
                        pnlT.BringToFront()
                        pnlB.BringToFront()
                        MarqueeIsVisible = True
                    End If
                End If
                ' Each edge is built from the smaller and larger coordinates. For example, start
                ' (50,40) and pointer (20,70) give R.Left 50, L.Left 20, T and B from 20 with
                ' width 30, L from 40 with height 30, T.Top 70 and B.Top 40.
                Dim R, L, T, B As New Segment
                If e.X < StartPos.X Then
                    R.Left = StartPos.X
                    L.Left = e.X
                    T.Left = e.X
                    T.Size = StartPos.X - e.X
                    B.Left = e.X
                    B.Size = StartPos.X - e.X
                Else
                    R.Left = e.X
                    L.Left = StartPos.X
                    T.Left = StartPos.X
                    T.Size = e.X - StartPos.X
                    B.Left = StartPos.X
                    B.Size = e.X - StartPos.X
                End If
                If e.Y < StartPos.Y Then
                    R.Top = e.Y
                    R.Size = StartPos.Y - e.Y + 1
                    L.Top = e.Y
                    L.Size = StartPos.Y - e.Y
                    T.Top = StartPos.Y
                    B.Top = e.Y
                Else
                    R.Top = StartPos.Y
                    R.Size = e.Y - StartPos.Y + 1
                    L.Top = StartPos.Y
                    L.Size = e.Y - StartPos.Y
                    T.Top = e.Y
                    B.Top = StartPos.Y
                End If
                ' Edges left of or above the container are pinned at 0, and a segment lying along
                ' that axis is shortened by the overshoot. For example, T.Left -10 with T.Size 60
                ' becomes T.Left 0 with T.Size 50.
                If R.Left < 0 Then
                    R.Left = 0
                End If
                If L.Left < 0 Then
                    L.Left = 0
                End If
                If B.Left < 0 Then
                    B.Size += B.Left
                    B.Left = 0
                End If
                If T.Left < 0 Then
                    T.Size += T.Left
                    T.Left = 0
                End If

                If R.Top < 0 Then
                    R.Size += R.Top
                    R.Top = 0
                End If
                If L.Top < 0 Then
                    L.Size += L.Top
                    L.Top = 0
                End If
                If B.Top < 0 Then
                    B.Top = 0
                End If
                If T.Top < 0 Then
                    T.Top = 0
                End If

                ' A right edge past the container is pulled back to the last column, and the
                ' horizontal edges shrink to match. With Width 200 and R.Left 210, T.Size and
                ' B.Size drop by 11 and R.Left becomes 199.
                If R.Left >= ControlContainer.Width Then
                    T.Size -= R.Left - ControlContainer.Width + 1
                    B.Size -= R.Left - ControlContainer.Width + 1
                    R.Left = ControlContainer.Width - 1
                End If
                If L.Left >= ControlContainer.Width Then
                    T.Size -= L.Left - ControlContainer.Width - 1
                    B.Size -= L.Left - ControlContainer.Width - 1
                    L.Left = ControlContainer.Width - 1
                End If
                If B.Top >= ControlContainer.Height Then
                    L.Size -= R.Top - ControlContainer.Height - 1
                    R.Size -= R.Top - ControlContainer.Height - 1
                    B.Top = ControlContainer.Height - 1
                End If
                If T.Top >= ControlContainer.Height Then
                    L.Size -= T.Top - ControlContainer.Height + 1
                    R.Size -= T.Top - ControlContainer.Height + 1
                    T.Top = ControlContainer.Height - 1
                End If
                ' pnlB always ends on the smaller Y and pnlT on the larger, which is the order
                ' MouseReleased relies on to get a positive height.
                pnlR.Left = R.Left
                pnlR.Top = R.Top
                pnlR.Height = R.Size
                pnlL.Left = L.Left
                pnlL.Top = L.Top
                pnlL.Height = L.Size
                pnlT.Top = T.Top
                pnlT.Left = T.Left
                pnlT.Width = T.Size
                pnlB.Top = B.Top
                pnlB.Left = B.Left
                pnlB.Width = B.Size
            End If

            ' Ends the drag when a move arrives with the left button no longer held, which covers
            ' a release the MouseUp handler did not receive.
            If MouseIsDown AndAlso e.Button <> Windows.Forms.MouseButtons.Left Then
                MouseReleased()
            End If
        End Sub
        Private Sub ControlContainer_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ControlContainer.MouseUp
            If MouseIsDown AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
                MouseReleased()
            End If
        End Sub
        ''' <summary>
        ''' Clears the drag state and hands on a selection only when the marquee was shown. The
        ''' rectangle is rebuilt from the hidden panels, so pnlL.Left 20, pnlB.Top 40, pnlR.Left 50
        ''' and pnlT.Top 70 give (20, 40, 30, 30).
        ''' </summary>
        Private Sub MouseReleased()
            MouseIsDown = False
            If MarqueeIsVisible Then
                pnlR.Hide()
                pnlL.Hide()
                pnlT.Hide()
                pnlB.Hide()
                MarqueeIsVisible = False
                ' DoNotAutoSelectItems chooses between selecting the items inside the rectangle
                ' directly and passing the rectangle to CompleteSelection.
                If Roomview.DoNotAutoSelectItems = False Then
                    Roomview.SelectItemsFromRect(New Rectangle(pnlL.Left, pnlB.Top, pnlR.Left - pnlL.Left, pnlT.Top - pnlB.Top), Me)
                Else
                    With Me
                        Roomview.CompleteSelection(Me, New Rectangle(pnlL.Left, pnlB.Top, pnlR.Left - pnlL.Left, pnlT.Top - pnlB.Top))
                    End With
                End If
            End If
        End Sub
        ''' <summary>
        ''' Runs on the same MouseMove event as Marquee_MouseMove and only picks the cursor: the
        ''' default one when items are auto-selected, otherwise the plugin's SelectionCursor.
        ''' </summary>
        Protected Sub ControlContainer_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ControlContainer.MouseMove
            If Roomview.DoNotAutoSelectItems = False Then
                Me.Cursor = System.Windows.Forms.Cursors.Default
            Else
                Me.Cursor = Roomview.SelectionCursor
            End If
        End Sub
#End Region
#Region "Control Container Drag Events"
        ''' <summary>
        ''' The container's drag events are passed unchanged to ChildDragDrop, ChildDragOver and
        ''' ChildDragEnter.
        ''' </summary>
        Private Sub ControlContainer_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ControlContainer.DragDrop
            ChildDragDrop(sender, e)
        End Sub
        Private Sub ControlContainer_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ControlContainer.DragOver
            ChildDragOver(sender, e)
        End Sub
        Private Sub ControlContainer_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ControlContainer.DragEnter
            ChildDragEnter(sender, e)
        End Sub
#End Region
    End Class
End Namespace
