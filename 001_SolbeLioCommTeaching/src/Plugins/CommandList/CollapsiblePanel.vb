Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace Plugins.CommandList
    Public Enum PanelState
        Expanded
        Minimised
    End Enum

    ''' <summary>
    ''' A task group in the style of an explorer bar: a title band with an image and a colour
    ''' gradient from StartColour to EndColour above the group's controls. Clicking the title band
    ''' folds the group to the band (Minimised) and unfolds it to StoredPanelHeight (Expanded).
    ''' </summary>
    Public Class CollapsiblePanel
        Inherits Panel

        ''' <summary>Height of the title band; the group's controls start below it.</summary>
        Private Const TitleHeight As Integer = 40
        ''' <summary>Height of the gradient band at the bottom of the title area.</summary>
        Private Const BandHeight As Integer = 24

        Private _State As PanelState = PanelState.Expanded
        Private _StoredPanelHeight As Integer = 100
        Private _TitleText As String = ""
        Private _TitleFont As Font = New Font("Tahoma", 8.0!, FontStyle.Bold)
        Private _TitleFontColour As Color = SystemColors.ControlText
        Private _TitlePadding As Integer = 8
        Private _StartColour As Color = Color.White
        Private _EndColour As Color = SystemColors.Control
        Private _Image As Image

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        End Sub

        Public Property PanelState() As PanelState
            Get
                Return _State
            End Get
            Set(ByVal Value As PanelState)
                If Value = _State Then Exit Property
                _State = Value
                ' A designer sets the state before the size; it is applied once the panel exists.
                If Not Created Then Exit Property
                If Value = PanelState.Minimised Then
                    _StoredPanelHeight = Height
                    Height = TitleHeight
                Else
                    Height = _StoredPanelHeight
                End If
            End Set
        End Property

        ''' <summary>The height the panel gets when it is expanded again.</summary>
        <DefaultValue(100)> _
        Public Property StoredPanelHeight() As Integer
            Get
                Return _StoredPanelHeight
            End Get
            Set(ByVal Value As Integer)
                _StoredPanelHeight = Value
            End Set
        End Property

        <DefaultValue("")> _
        Public Property TitleText() As String
            Get
                Return _TitleText
            End Get
            Set(ByVal Value As String)
                _TitleText = Value
                Invalidate()
            End Set
        End Property

        Public Property TitleFont() As Font
            Get
                Return _TitleFont
            End Get
            Set(ByVal Value As Font)
                _TitleFont = Value
                Invalidate()
            End Set
        End Property

        Public Property TitleFontColour() As Color
            Get
                Return _TitleFontColour
            End Get
            Set(ByVal Value As Color)
                _TitleFontColour = Value
                Invalidate()
            End Set
        End Property

        ''' <summary>Space left of the title text, after the image.</summary>
        <DefaultValue(8)> _
        Public Property TitlePadding() As Integer
            Get
                Return _TitlePadding
            End Get
            Set(ByVal Value As Integer)
                _TitlePadding = Value
                Invalidate()
            End Set
        End Property

        Public Property StartColour() As Color
            Get
                Return _StartColour
            End Get
            Set(ByVal Value As Color)
                _StartColour = Value
                Invalidate()
            End Set
        End Property

        Public Property EndColour() As Color
            Get
                Return _EndColour
            End Get
            Set(ByVal Value As Color)
                _EndColour = Value
                Invalidate()
            End Set
        End Property

        ''' <summary>The picture at the left of the title, drawn from the top of the panel.</summary>
        Public Property Image() As Image
            Get
                Return _Image
            End Get
            Set(ByVal Value As Image)
                _Image = Value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            If _State = PanelState.Minimised AndAlso Height <> TitleHeight Then
                _StoredPanelHeight = Height
                Height = TitleHeight
            End If
        End Sub

        ''' <summary>Folded, the controls are laid out as if unfolded, so an anchor lower than the band is kept.</summary>
        Public Overrides ReadOnly Property DisplayRectangle() As Rectangle
            Get
                DisplayRectangle = MyBase.DisplayRectangle
                If _State = PanelState.Minimised AndAlso Height < _StoredPanelHeight Then DisplayRectangle.Height += _StoredPanelHeight - Height
            End Get
        End Property

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim G As Graphics = e.Graphics
            G.Clear(If(Parent Is Nothing, SystemColors.Control, Parent.BackColor))
            Dim Band As New Rectangle(0, TitleHeight - BandHeight, Width, BandHeight)
            Using Gradient As New LinearGradientBrush(Band, _StartColour, _EndColour, LinearGradientMode.Horizontal)
                G.FillRectangle(Gradient, Band)
            End Using
            If Height > TitleHeight Then
                Using Body As New SolidBrush(BackColor)
                    G.FillRectangle(Body, 0, TitleHeight, Width, Height - TitleHeight)
                End Using
            End If
            Dim TextLeft As Integer = _TitlePadding
            If _Image IsNot Nothing Then
                G.DrawImage(_Image, 4, Math.Max(0, TitleHeight - _Image.Height - 2), _Image.Width, _Image.Height)
                TextLeft += 4 + _Image.Width
            End If
            Dim TextArea As New Rectangle(TextLeft, Band.Top, Width - TextLeft - 20, BandHeight)
            TextRenderer.DrawText(G, _TitleText, _TitleFont, TextArea, _TitleFontColour, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
            ' A chevron at the right shows the direction the next click folds.
            Dim X As Integer = Width - 14, Y As Integer = Band.Top + BandHeight \ 2
            Dim Dir As Integer = If(_State = PanelState.Expanded, -1, 1)
            Using P As New Pen(_TitleFontColour, 2)
                G.DrawLines(P, New Point() {New Point(X - 4, Y - 2 * Dir), New Point(X, Y + 2 * Dir), New Point(X + 4, Y - 2 * Dir)})
            End Using
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If e.Button = MouseButtons.Left AndAlso e.Y < TitleHeight AndAlso e.Y >= TitleHeight - BandHeight Then
                PanelState = If(_State = PanelState.Expanded, PanelState.Minimised, PanelState.Expanded)
                Invalidate()
            End If
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Cursor = If(e.Y < TitleHeight AndAlso e.Y >= TitleHeight - BandHeight, Cursors.Hand, Cursors.Default)
        End Sub
    End Class
End Namespace
