' Draws its Text wrapped to the control width and makes room for it. Each paint measures the text,
' and if it is taller than the current height, this control or a suitable ancestor is enlarged.
' Text changes repaint at once, so the size follows the text immediately.
Namespace GUIExtensions
    Public Class AutoHeightControl
        Inherits Control

        Public Sub New()
            SetStyle(ControlStyles.CacheText, True)
            SetStyle(ControlStyles.UserPaint, True)
            SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        End Sub

        Dim _UT As Boolean = True
        Property UseTop() As Boolean
            Get
                Return _UT
            End Get
            Set(ByVal Value As Boolean)
                _UT = Value
            End Set
        End Property

        Private Sub AutoHeightControl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
            If Width <= 10 Then Exit Sub
            Dim requiredSize As Integer = CInt(e.Graphics.MeasureString(Text, Font, CInt(Width)).Height)
            If requiredSize > Height Then
                Dim c As Control
                ' A docked or bottom-anchored control gets its height from layout, so the first
                ' ancestor not stretched that way is grown instead. The climb stops at the
                ' top-level control.
                If Dock = DockStyle.Left OrElse Dock = DockStyle.Right OrElse Dock = DockStyle.Fill OrElse (Anchor And AnchorStyles.Bottom) > 0 Then
                    c = Parent
                    Do While c.Dock = DockStyle.Fill OrElse c.Dock = DockStyle.Left OrElse c.Dock = DockStyle.Right OrElse (c.Anchor And AnchorStyles.Bottom) > 0
                        If c.Parent Is Nothing Then Exit Do
                        c = c.Parent
                    Loop
                    ' Example: Height 20 and a measured height of 35 give 15. With UseTop the top
                    ' moves up 15, so the bottom edge stays put.
                    If _UT Then c.Top -= (requiredSize - Height)
                    c.Height += (requiredSize - Height)
                Else
                    If _UT Then Top -= (requiredSize - Height)
                    Height += (requiredSize - Height)
                End If
            End If
            Using textBrush As New SolidBrush(ForeColor)
                e.Graphics.DrawString(Text, Font, textBrush, New RectangleF(0, 0, Width, requiredSize))
            End Using
        End Sub

        Private Sub AutoHeightControl_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextChanged
            Invalidate()
            Update()
        End Sub
    End Class
End Namespace
