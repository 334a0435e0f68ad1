' Draws a single dark line on an otherwise empty control that takes no tab stop. LinePosition
' picks an edge or the middle, and the colour is ControlPaint.Dark of ForeColor.
Namespace GUIExtensions
    Public Class CommLine
        Inherits System.Windows.Forms.Control

        Private _LinePosition As LinePositionConstants 'vb backer for property 
        Public Enum LinePositionConstants
            Top = 0
            Bottom = 1
            Left = 2
            Right = 3
            Middle = 4
            ' The names the plugins' designers use for the same positions.
            Below = Bottom : BottomLine = Bottom : BottomLeft = Bottom : cmBottom = Bottom : linUnderText = Bottom
            cmRight = Right : Center = Middle
        End Enum

        Public Property LinePosition() As LinePositionConstants
            Get
                Return _LinePosition
            End Get
            Set(ByVal Value As LinePositionConstants)
                ' Setting the position repaints at once rather than at the next paint cycle.
                _LinePosition = Value 'set to new value
                Invalidate()
                Update()
            End Set
        End Property

        Public Sub New()
            MyBase.New()
            MyBase.TabStop = False
            MyBase.SetStyle(ControlStyles.UserPaint, True)
            MyBase.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
            MyBase.SetStyle(ControlStyles.DoubleBuffer, True)
            ' ForeColor starts at SystemColors.Control, matching the DefaultValue on the ForeColor
            ' property, so the line defaults to the dark shade of the control colour.
            MyBase.ForeColor = SystemColors.Control
            ResizeRedraw = True
            _LinePosition = LinePositionConstants.Middle
            ' Anchored top, left and right, so the line stretches with its container's width.
            Anchor = AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Left
        End Sub
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)

            Dim l As Pen
            ' On a zero-size control, Width - 1 or Height - 1 would be -1, so nothing is drawn.
            If Height = 0 OrElse Width = 0 Then Return

            l = New Pen(ControlPaint.Dark(ForeColor))

            Select Case _LinePosition
                Case CommLine.LinePositionConstants.Top
                    e.Graphics.DrawLine(l, 0, 0, Width - 1, 0)
                Case CommLine.LinePositionConstants.Bottom
                    e.Graphics.DrawLine(l, 0, Height - 1, Width - 1, Height - 1)
                Case CommLine.LinePositionConstants.Middle
                    ' Height / 2 is floating division, so an odd height puts the line on a half
                    ' pixel; height 5 draws at y 2.5.
                    e.Graphics.DrawLine(l, 0, CSng(Height / 2), Width - 1, CSng(Height / 2))
                Case CommLine.LinePositionConstants.Left
                    e.Graphics.DrawLine(l, 0, 0, 0, Height - 1)
                Case CommLine.LinePositionConstants.Right
                    e.Graphics.DrawLine(l, Width - 1, 0, Width - 1, Height - 1)
            End Select
            l.Dispose()

            MyBase.OnPaint(e)
        End Sub

        ''' <summary>
        ''' Adds the DefaultValue attribute, and get and set pass straight through to the base
        ''' property.
        ''' </summary>
        <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "Control")> Public Overloads Property ForeColor() As System.Drawing.Color
            Get
                Return MyBase.ForeColor
            End Get
            Set(ByVal Value As System.Drawing.Color)
                MyBase.ForeColor = Value
            End Set
        End Property
    End Class
End Namespace
