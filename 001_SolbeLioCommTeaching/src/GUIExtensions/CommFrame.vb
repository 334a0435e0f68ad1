' Draws a one-pixel border in a darker shade of BackColor around a scrollable container, and
' docking padding of 1 keeps docked children inside the border. When the frame gets focus, it
' passes focus to the next selectable control in its form, wrapping around.
Namespace GUIExtensions
    Public Class CommFrame
        Inherits System.Windows.Forms.ScrollableControl

        Public Sub New()
            MyBase.New()
            Me.SetStyle(ControlStyles.UserPaint, True)
            Me.SetStyle(ControlStyles.DoubleBuffer, True)
            Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
            ResizeRedraw = True
            DockPadding.All = 1
        End Sub
        Private Sub CommFrame_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
            Me.FindForm.SelectNextControl(Me, True, False, True, True)
        End Sub
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim Line As Pen
            Dim R As Rectangle

            ' Subtracting 1 from width and height keeps the right and bottom lines inside the
            ' client area.
            R = New Rectangle(0, 0, ClientSize.Width - 1, ClientSize.Height - 1)
            Line = New Pen(System.Windows.Forms.ControlPaint.Dark(BackColor))
            e.Graphics.DrawRectangle(Line, R)
            Line.Dispose()

            MyBase.OnPaint(e)
        End Sub
    End Class
End Namespace
