' Draws a Fraction as a control in one of four styles: numerator over denominator, a pie, a
' segment of a number line, or a grid of filled cells. All drawing happens in the Paint handler,
' which reads the Fraction property directly, so a fraction must be assigned before the control
' first paints. ShowSteps and DisplayType repaint immediately when set, but assigning Fraction
' does not, so the caller has to trigger a repaint. While painting, the handler itself can switch
' the stored style to Beam.
Imports System.Windows.Forms

Namespace CommLearning.Editor.Elements.GUI


    Public Class PartDisplay
        Inherits Control

        Private _Fraction As Fraction

        ''' <summary>
        ''' The setter does not invalidate; a new fraction shows only on the next repaint.
        ''' </summary>
        Public Property Fraction() As Fraction
            Get
                Return _Fraction
            End Get
            Set(ByVal Value As Fraction)
                _Fraction = Value
            End Set
        End Property

        Private _ShowSteps As Boolean

        Public Property ShowSteps() As Boolean
            Get
                Return _ShowSteps
            End Get

            Set(ByVal Value As Boolean)
                _ShowSteps = Value
                Invalidate()
                Update()
            End Set
        End Property

        ''' <summary>
        ''' ForeColor red becomes the marker and cell colour in the Beam and Grid styles. The four
        ''' paint styles together give flicker-free custom drawing, repaint the control on resize,
        ''' and keep it from taking focus.
        ''' </summary>
        Sub New(ByVal ShowSteps As Boolean)

            ForeColor = Drawing.Color.Red
            _ShowSteps = ShowSteps
            _DisplayType = DisplayTypeConstants.Beam

            SetStyle(ControlStyles.DoubleBuffer, True)
            SetStyle(ControlStyles.AllPaintingInWmPaint, True)

            SetStyle(ControlStyles.UserPaint, True)
            SetStyle(ControlStyles.ResizeRedraw, True)

            SetStyle(ControlStyles.Selectable, False)

        End Sub

        Enum DisplayTypeConstants
            NormalFraction
            Cake
            Beam
            Grid
        End Enum

        Private _DisplayType As DisplayTypeConstants
        Public Property DisplayType() As DisplayTypeConstants

            Get

                Return _DisplayType

            End Get

            Set(ByVal Value As DisplayTypeConstants)

                ' Assigning the current style again skips the forced repaint.
                If (Value = _DisplayType) Then

                    Exit Property

                End If

                _DisplayType = Value

                Invalidate()
                Update()

            End Set

        End Property

        Private Sub PartDisplay_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

            Dim I As Integer
            Dim Colors() As Drawing.Color = {Drawing.Color.Blue, Drawing.Color.Yellow, Drawing.Color.Green, Drawing.Color.Red, Drawing.Color.DarkBlue, Drawing.Color.DarkGray, Drawing.Color.White}
            Dim Frac As Fraction

            Frac = Me.Fraction

            If (_DisplayType = DisplayTypeConstants.Cake) OrElse (_DisplayType = DisplayTypeConstants.Grid) Then

                ' A pie or grid cannot show a value above 1 or below 0. The stored field is
                ' changed, not just this paint, so the control stays on Beam until DisplayType is
                ' set again.
                If (CType(Frac.Decimal, Decimal) > 1) OrElse (CType(Frac.Decimal, Decimal) < 0) Then
                    _DisplayType = DisplayTypeConstants.Beam
                End If

            End If

            ' One pixel is subtracted so right and bottom edges stay inside the client area, and
            ' the clamp keeps sizes positive when the control is collapsed.
            Dim Width As Integer = ClientSize.Width - 1
            Dim Height As Integer = ClientSize.Height - 1

            If (Width < 1) Then
                Width = 1
            End If

            If Height < 1 Then
                Height = 1
            End If

            Select Case _DisplayType
                Case DisplayTypeConstants.NormalFraction

                    ' The bar is Height/25 thick and sits just above the vertical middle, between
                    ' the two numbers.
                    e.Graphics.FillRectangle(Drawing.Brushes.Black, New Drawing.RectangleF(5, CSng(Height \ 2 - Height / 25), Width - 10, CSng(Height / 25)))

                    Dim FraLineFont As Drawing.Font = New Drawing.Font(Font.FontFamily, CSng(Height / 2), Font.Style, Drawing.GraphicsUnit.Pixel)

                    ' Each loop shrinks the font one step at a time until the number fits the
                    ' width, disposing the replaced font; the numerator is fitted first, then the
                    ' denominator.
                    While (FraLineFont.Size > 1) AndAlso (e.Graphics.MeasureString(Frac.Numerator.ToString(), FraLineFont).Width > Width)
                        Dim SmallerNumFont As Drawing.Font = New Drawing.Font(FraLineFont.FontFamily, FraLineFont.Size - 1)
                        FraLineFont.Dispose()
                        FraLineFont = SmallerNumFont
                    End While

                    While (FraLineFont.Size > 1) AndAlso (e.Graphics.MeasureString(Frac.Denominator.ToString(), FraLineFont).Width > Width)
                        Dim SmallerDenFont As Drawing.Font = New Drawing.Font(FraLineFont.FontFamily, FraLineFont.Size - 1)
                        FraLineFont.Dispose()
                        FraLineFont = SmallerDenFont
                    End While

                    ' The numerator is centred on the quarter-height line and the denominator on
                    ' the three-quarter line.
                    e.Graphics.DrawString(Frac.Numerator.ToString(), FraLineFont, Drawing.Brushes.Black, CSng(Width / 2 - e.Graphics.MeasureString(Frac.Numerator.ToString(), FraLineFont).Width / 2), CSng(Height / 4 - e.Graphics.MeasureString(Frac.Numerator.ToString(), FraLineFont).Height / 2))

                    e.Graphics.DrawString(Frac.Denominator.ToString(), FraLineFont, Drawing.Brushes.Black, CSng(Width / 2 - e.Graphics.MeasureString(Frac.Denominator.ToString(), FraLineFont).Width / 2), CSng(Height * 0.75 - e.Graphics.MeasureString(Frac.Denominator.ToString(), FraLineFont).Height / 2))

                    FraLineFont.Dispose()

                Case DisplayTypeConstants.Cake

                    Dim NewBangle As Single

                    Dim Frac2 As Integer
                    Dim LastStartingPos As Single

                    e.Graphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias

                    Frac2 = Me.Fraction.Denominator

                    LastStartingPos = -90

                    ' A white full circle forms the background that the coloured sector and
                    ' outlines are drawn over.
                    e.Graphics.FillPie(Drawing.Brushes.White, 0, 0, Width, Height, 0, 360)

                    Frac = Me.Fraction

                    Using PieBrush As New Drawing.SolidBrush(Colors(I Mod 5))
                        ' The sector starts at -90 degrees (twelve o'clock) and sweeps clockwise
                        ' by the share of the whole: 3/8 sweeps 0.375 × 360 = 135 degrees.
                        e.Graphics.FillPie(PieBrush, 0, 0, Width, Height, LastStartingPos, Frac.GetPercentage() * 360)
                    End Using

                    LastStartingPos += Frac.GetPercentage() * 360
                    ' The start angle goes back to twelve o'clock so the division outlines begin
                    ' at the same point as the sector.
                    LastStartingPos = -90

                    ' Draws the rim as Frac2 equal arcs; a denominator of 8 gives 45-degree arcs.
                    ' Without ShowSteps, a 1-degree black wedge marks each division boundary.
                    For I = 0 To Frac2 - 1

                        NewBangle = CSng(360 / Frac2)

                        e.Graphics.DrawArc(Drawing.Pens.Black, 0, 0, Width, Height, LastStartingPos, NewBangle)

                        If (_ShowSteps = False) Then
                            e.Graphics.FillPie(Drawing.Brushes.Black, 0, 0, Width, Height, LastStartingPos, 1)
                        End If

                        LastStartingPos += NewBangle

                    Next

                Case DisplayTypeConstants.Beam

                    Dim I2 As Integer
                    Dim Pos As Single

                    Dim Sample As Drawing.Font
                    Sample = New Drawing.Font(Font.FontFamily, CSng(Height / 4), Font.Style, Drawing.GraphicsUnit.Pixel)

                    Dim Multiplier As Integer

                    ' The floor of the value is the whole number at the left end of the line. For
                    ' 7/4 it is 1, so the line is labelled 1 to 2. A value of exactly 1 is lowered
                    ' to 0 so that the marker lands at the right end of 0 to 1.
                    Multiplier = CInt(Math.Floor(CDbl(Frac.Numerator) / CDbl(Frac.Denominator)))

                    If (CDbl(Frac.Numerator) / CDbl(Frac.Denominator) = 1) Then
                        Multiplier -= 1
                    End If

                    Using EndPen As New Drawing.Pen(Drawing.Color.Black, CSng(Width / 50))
                        e.Graphics.DrawLine(EndPen, 0, CSng(Height / 4), 0, CSng(Height * 0.75))
                        e.Graphics.DrawLine(EndPen, Width - 1, CSng(Height / 4), Width - 1, CSng(Height * 0.75))
                    End Using

                    Using AxisPen As New Drawing.Pen(Drawing.Color.Black, CSng(Height / 50))
                        e.Graphics.DrawLine(AxisPen, 0, CSng(Height / 2), CSng(Width - 1), CSng(Height / 2))
                    End Using

                    e.Graphics.DrawString(Multiplier.ToString(), Sample, Drawing.Brushes.Black, 0, CSng(Height / 2))

                    Multiplier += 1
                    e.Graphics.DrawString(Multiplier.ToString(), Sample, Drawing.Brushes.Black, CSng(Width - e.Graphics.MeasureString(Multiplier.ToString(), Sample).Width), CSng(Height / 2))
                    Sample.Dispose()

                    ' The marker's position in denominator steps is the remainder, shifted into 0
                    ' up to the denominator for negative values. For 7/4 it is 3, placing the
                    ' marker at three quarters of the width. For -1/4 the remainder -1 becomes 3,
                    ' on the line from -1 to 0.
                    I2 = Frac.Numerator Mod Frac.Denominator

                    If (I2 < 0) Then
                        I2 += Frac.Denominator
                    End If

                    ' A value of exactly 1 would give remainder 0, the left end. Using the full
                    ' denominator moves the marker to the right end instead, matching the 0 to 1
                    ' labels.
                    If (CDbl(Frac.Numerator) / CDbl(Frac.Denominator) = 1) Then
                        I2 = Math.Abs(Frac.Denominator)
                    End If

                    ' Tick marks appear only when ShowSteps is off, one at each 1/denominator step
                    ' except where the marker is drawn.
                    If (ShowSteps = False) Then
                        For I = 1 To Math.Abs(Frac.Denominator) - 1
                            Pos = CSng(Width * (I / Frac.Denominator))

                            If (I <> I2) Then
                                Using TickPen As New Drawing.Pen(Drawing.Color.Black, CSng(Height / 50))
                                    e.Graphics.DrawLine(TickPen, Pos, CSng(Height * 0.4), Pos, CSng(Height * 0.6))
                                End Using
                            End If

                        Next
                    End If

                    Pos = CSng(Width * (I2 / Math.Abs(Frac.Denominator)))

                    Using MarkerPen As New Drawing.Pen(ForeColor, CSng(Width / 50))
                        e.Graphics.DrawLine(MarkerPen, Pos, CSng(Height / 3), Pos, CSng(Height * (2 / 3)))
                    End Using

                Case DisplayTypeConstants.Grid

                    Dim Denom As Integer
                    Dim J As Integer
                    Dim Numer As Integer

                    Dim K As Integer
                    Dim H As Integer
                    Dim I2 As Integer

                    e.Graphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias

                    ' The denominator is scaled by 4 and then divided by the 4 rows, so K starts
                    ' equal to the denominator while J counts numerator × 4 cells to fill.
                    Denom = Frac.Denominator

                    Denom *= 4

                    H = 4

                    If (H = 0) Then
                        H = 1
                    End If

                    K = Denom \ H
                    J = Frac.Numerator * 4

LoopPoint:

                    ' Reduces columns and filled cells by common factors, restarting after each
                    ' division. For 3/5, K = 5 and J = 12 share no factor, giving 5 columns × 4
                    ' rows with 12 of 20 cells filled. For 1/2, K = 2 and J = 4 reduce to 1 column
                    ' with 2 cells filled.
                    For I = 2 To K
                        If ((K Mod I) = 0) AndAlso ((J Mod I) = 0) Then
                            K \= I
                            J \= I

                            GoTo LoopPoint
                        End If
                    Next

                    ' Cells are filled column by column, top to bottom, with J counting down until
                    ' the filled share is used up.
                    For I = 0 To K - 1
                        For I2 = 0 To H - 1

                            If (J > 0) Then
                                Using CellBrush As New Drawing.SolidBrush(ForeColor)
                                    e.Graphics.FillRectangle(CellBrush, I * CSng(Width / K), I2 * CSng(Height / H), CSng(Width / K), CSng(Height / H))
                                End Using
                                J -= 1
                            End If

                            ' A horizontal line is drawn at the top of each row and a vertical
                            ' line at the left of each column, so the far right and bottom edges
                            ' get no line.
                            e.Graphics.DrawLine(Drawing.Pens.Black, 0, I2 * CSng(Height / H), Width, I2 * CSng(Height / H))

                        Next

                        e.Graphics.DrawLine(Drawing.Pens.Black, I * CSng(Width / K), 0, I * CSng(Width / K), Height)

                    Next

            End Select

        End Sub


    End Class

End Namespace
