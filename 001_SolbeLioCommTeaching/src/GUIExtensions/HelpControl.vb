' A fixed 24-by-24 help button, painted as a question mark in a grey circle on a tooltip-colored
' square. Mouse enter, leave, down and up only set two flags and force an immediate repaint. The
' paint handler then picks the square's shade from those flags. Focus is handed on when the
' control receives it, and every resize snaps back to 24 by 24.
Namespace GUIExtensions
    Public Class HelpControl
        Inherits Control

        Private MouseOver As Boolean
        Private MouseIsDown As Boolean
        Private MyImage As Bitmap

        'überführt den Focus in das Control, anstatt ihn an das nächste Child-Control abzugeben
        Private Sub CommFrame_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
            FindForm.SelectNextControl(Me, True, False, True, False)
        End Sub

        Private Sub HelpControl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
            ' The shade depends on both flags. Pressed darkens only while the pointer is over the
            ' button, hover alone lightens, and plain Info is the default.
            If MouseOver Then
                If MouseIsDown Then
                    Using FillBrush As New SolidBrush(ControlPaint.Dark(SystemColors.Info)), BorderPen As New Pen(ControlPaint.Dark(SystemColors.Control))
                        ' The fill covers the 22 by 22 pixels inside the border. The border
                        ' rectangle from 0 to 23 uses the outermost pixel row and column of the
                        ' 24-pixel control.
                        e.Graphics.FillRectangle(FillBrush, Rectangle.FromLTRB(1, 1, 23, 23))
                        e.Graphics.DrawRectangle(BorderPen, 0, 0, 23, 23)
                    End Using
                Else
                    Using FillBrush As New SolidBrush(ControlPaint.Light(SystemColors.Info)), BorderPen As New Pen(ControlPaint.Dark(SystemColors.Control))
                        e.Graphics.FillRectangle(FillBrush, Rectangle.FromLTRB(1, 1, 23, 23))
                        e.Graphics.DrawRectangle(BorderPen, 0, 0, 23, 23)
                    End Using
                End If
            Else
                Using FillBrush As New SolidBrush(SystemColors.Info), BorderPen As New Pen(ControlPaint.Dark(SystemColors.Control))
                    e.Graphics.FillRectangle(FillBrush, Rectangle.FromLTRB(1, 1, 23, 23))
                    e.Graphics.DrawRectangle(BorderPen, 0, 0, 23, 23)
                End Using
            End If

            ' Antialiasing applies only to the circle and mark drawn below. The square above is
            ' drawn without it.
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Using CircleBrush As New SolidBrush(ControlPaint.Dark(SystemColors.Control)), CirclePen As New Pen(ControlPaint.DarkDark(SystemColors.Control)), MarkFont As New Font(FontFamily.GenericSansSerif, 12, FontStyle.Bold, GraphicsUnit.Pixel), MarkBrush As New SolidBrush(ControlPaint.LightLight(SystemColors.Control))
                e.Graphics.FillEllipse(CircleBrush, 3, 3, 17, 17)
                e.Graphics.DrawEllipse(CirclePen, 3, 3, 17, 17)
                e.Graphics.DrawString("?", MarkFont, MarkBrush, 5.5!, 4!)
            End Using
        End Sub

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint, True)
            SetStyle(ControlStyles.UserPaint, True)
            SetStyle(ControlStyles.DoubleBuffer, True)
            Me.Visible = True
            Me.Text = ""
        End Sub

        Private Sub HelpControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
            ' Pins the size. Because the assignment happens inside Resize, any other size set by
            ' the designer or by layout is replaced at once.
            Size = New Size(24, 24)
            Invalidate()
            Update()
        End Sub

        Private Sub HelpControl_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
            MouseOver = True
            ' Invalidate followed by Update repaints synchronously instead of waiting for the next
            ' paint message.
            Invalidate()
            Update()
        End Sub

        Private Sub HelpControl_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
            MouseOver = False
            Invalidate()
            Update()
        End Sub

        Private Sub HelpControl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
            ' MouseIsDown survives MouseLeave, so re-entering while the button is still held shows
            ' the pressed shade again.
            MouseIsDown = True
            Invalidate()
            Update()
        End Sub

        Private Sub HelpControl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
            MouseIsDown = False
            Invalidate()
            Update()
        End Sub
    End Class
End Namespace
