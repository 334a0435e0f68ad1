' Draws its Text as one centred line whose font size follows the control's size, as a display-only
' control that never takes focus. Each repaint picks the pixel size: from the height by default,
' or, when UseWidth is set, by shrinking until the text fits the width.
Namespace CommLearning.Editor.Elements.GUI

    Public Class AutoSizeTextBox
        Inherits System.Windows.Forms.Control

        Public Sub New()
            Me.SetStyle(ControlStyles.DoubleBuffer, True)
            Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
            Me.SetStyle(ControlStyles.UserPaint, True)
            Me.SetStyle(ControlStyles.ResizeRedraw, True)
            Me.SetStyle(ControlStyles.Selectable, False)
        End Sub

        Private Sub AutoSizeTextBox_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
            If Me.Height = 0 OrElse Me.Width = 0 Then Return
            Dim CF As Font
            If _UseWidth Then
                CF = New Font(Me.Font.FontFamily, Me.Width, Me.Font.Style, GraphicsUnit.Pixel)
                ' The size starts equal to the width in pixels and drops one pixel at a time. For
                ' a width of 100 it tries 100, 99 and so on until the measured string is at most
                ' 100 wide, and it stops at size 1 even if the text still overflows.
                While e.Graphics.MeasureString(Me.Text, CF).Width > Me.Width AndAlso CF.Size > 1
                    Dim OldCF As Font = CF
                    CF = New Font(Me.Font.FontFamily, OldCF.Size - 1, Me.Font.Style, GraphicsUnit.Pixel)
                    OldCF.Dispose()
                End While
            Else
                ' The font is 95% of the height, so 40 px gives a 38 px font, and the width is not
                ' checked here.
                CF = New Font(Me.Font.FontFamily, Me.Height * 0.95D, Me.Font.Style, GraphicsUnit.Pixel)
            End If
            Using B As New SolidBrush(ForeColor)
                e.Graphics.DrawString(Me.Text, CF, B, Me.Width / 2 - e.Graphics.MeasureString(Me.Text, CF).Width / 2, Me.Height / 2 - e.Graphics.MeasureString(Me.Text, CF).Height / 2)
            End Using
            CF.Dispose()
        End Sub

        Private Sub AutoSizeTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.TextChanged
            Me.Invalidate()
            ' Update after Invalidate repaints at once, without waiting for the message queue.
            Me.Update()
        End Sub

        Public Property UseWidth() As Boolean
            Get
                Return _UseWidth
            End Get
            Set(ByVal Value As Boolean)
                _UseWidth = Value
                Me.Invalidate()
                Me.Update()
            End Set
        End Property
        Private _UseWidth As Boolean
    End Class

End Namespace
