' A Windows Forms control that draws a grid of characters. DisplayMatrix stores its own copy of a
' jagged Char array and a cell size, sizes the control to fit, and repaints. The Paint handler
' reads only that stored copy, with the outer index as column (x) and the inner index as row (y).
' Until DisplayMatrix is called, painting draws nothing.
Namespace CommLearning.Editor.Elements.GUI


    Public Class MatrixDisplay
        Inherits System.Windows.Forms.Control


#Region " private members "

        Private _Matrix()() As Char
        Private _TabWidth As Integer
        Private _TabHeight As Integer

#End Region

#Region " constructor "

        Public Sub New()
        End Sub

#End Region

#Region " public methods "

        ''' <summary>
        ''' Cells are copied into newly allocated arrays, so later changes to the caller's matrix
        ''' stay hidden until this is called again.
        ''' </summary>
        Public Sub DisplayMatrix(ByVal Matrix()() As Char, ByVal TabWidth As Integer, ByVal TabHeight As Integer)

            ' copy the matrix
            ReDim Me._Matrix(Matrix.Length - 1)
            For i As Integer = 0 To Matrix.Length - 1
                ReDim Me._Matrix(i)(Matrix(i).Length - 1)
                For j As Integer = 0 To Matrix(i).Length - 1
                    Me._Matrix(i)(j) = Matrix(i)(j)
                Next
            Next

            Me._TabWidth = TabWidth
            Me._TabHeight = TabHeight

            ' set the width and height of the control
            Me.Width = Me._Matrix.Length * Me._TabWidth + 1
            If Me._Matrix.Length <= 0 OrElse Me._Matrix(0) Is Nothing Then
                Me.Height = 1
            Else
                Me.Height = Me._Matrix(0).Length * Me._TabHeight + 1
            End If

            ' repaint
            Me.Refresh()

        End Sub

#End Region

#Region " event handler "

        Private Sub MatrixDisplay_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

            ' if we haven't got a Matrix to display -> quit
            If Me._Matrix Is Nothing Then
                Return
            End If

            ' get count of fields in x- and y- direction
            Dim xCount As Integer = Me._Matrix.Length
            Dim yCount As Integer = 0
            If Me._Matrix.Length > 0 AndAlso Not Me._Matrix(0) Is Nothing Then
                yCount = Me._Matrix(0).Length
            End If

            ' if the matrix is empty -> quit
            If xCount = 0 OrElse yCount = 0 Then
                Return
            End If

            ' get a dark gray pen
            Dim p As Pen = System.Drawing.Pens.DarkGray

            ' draw the borders
            For i As Integer = 0 To xCount - 1

                ' A cell whose Char equals Nothing (Chr(0)) stays blank. The horizontal line is
                ' redrawn on every column pass so that fills from later columns cannot cover it.
                For j As Integer = 0 To yCount - 1

                    ' if the field has a value
                    If Me._Matrix(i)(j) <> Nothing Then

                        ' draw the field
                        Dim s As String = CStr(Me._Matrix(i)(j))
                        Dim sz As SizeF = e.Graphics.MeasureString(s, Me.Font)
                        e.Graphics.FillRectangle(System.Drawing.Brushes.LightGreen, New RectangleF(Me._TabWidth * i, Me._TabHeight * j, Me._TabWidth, Me._TabHeight))
                        ' Text is centred in its cell: with a cell width of 20, column 2 and a
                        ' string 8 wide, the left edge is 40 + 10 - 4 = 46.
                        e.Graphics.DrawString(s, Me.Font, System.Drawing.SystemBrushes.ControlText, New RectangleF(Me._TabWidth * i + CSng(Me._TabWidth / 2) - sz.Width / 2, Me._TabHeight * j + CSng(Me._TabHeight / 2) - sz.Height / 2, sz.Width, sz.Height))

                    End If

                    ' draw the horizontal line
                    e.Graphics.DrawLine(p, 0, Me._TabHeight * j, Me._TabWidth * xCount, Me._TabHeight * j)
                Next

                ' draw the vertical line
                e.Graphics.DrawLine(p, Me._TabWidth * i, 0, Me._TabWidth * i, Me._TabHeight * yCount)
            Next

            ' draw the last line
            e.Graphics.DrawLine(p, Me._TabWidth * xCount, 0, Me._TabWidth * xCount, Me._TabHeight * yCount)
            ' With the line above, this closes the grid, since the loops draw only each cell's top
            ' and left edges.
            e.Graphics.DrawLine(p, 0, Me._TabHeight * yCount, Me._TabWidth * xCount, Me._TabHeight * yCount)

        End Sub

#End Region

    End Class

End Namespace
