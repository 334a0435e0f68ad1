' Stand-in for the Crownwood.Magic library (Controls namespace): a flat button that takes no focus and
' shows an image from an image list.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Crownwood.Magic.Controls
    ''' <summary>A flat button without focus. It draws its image (or its text) and a border while the mouse is over it.</summary>
    Public Class InertButton
        Inherits Control

        Private _ImageList As ImageList
        Private _ImageIndexEnabled As Integer = -1
        Private _ImageIndexDisabled As Integer = -1
        Private _BorderWidth As Integer = 1
        Private Hot, Pressed As Boolean

        Public Sub New()
            SetStyle(ControlStyles.Selectable, False)
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
        End Sub

        Public Property ImageList() As ImageList
            Get
                Return _ImageList
            End Get
            Set(ByVal value As ImageList)
                _ImageList = value
                Invalidate()
            End Set
        End Property

        Public Property ImageIndexEnabled() As Integer
            Get
                Return _ImageIndexEnabled
            End Get
            Set(ByVal value As Integer)
                _ImageIndexEnabled = value
                Invalidate()
            End Set
        End Property

        Public Property ImageIndexDisabled() As Integer
            Get
                Return _ImageIndexDisabled
            End Get
            Set(ByVal value As Integer)
                _ImageIndexDisabled = value
                Invalidate()
            End Set
        End Property

        Public Property BorderWidth() As Integer
            Get
                Return _BorderWidth
            End Get
            Set(ByVal value As Integer)
                _BorderWidth = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.Clear(If(Pressed, SystemColors.ControlDark, If(Hot, SystemColors.ControlLight, BackColor)))
            Dim idx As Integer = If(Enabled, _ImageIndexEnabled, _ImageIndexDisabled)
            If _ImageList IsNot Nothing AndAlso idx >= 0 AndAlso idx < _ImageList.Images.Count Then
                Dim img As Image = _ImageList.Images(idx)
                If Enabled Then
                    g.DrawImage(img, (Width - img.Width) \ 2, (Height - img.Height) \ 2, img.Width, img.Height)
                Else
                    ControlPaint.DrawImageDisabled(g, img, (Width - img.Width) \ 2, (Height - img.Height) \ 2, BackColor)
                End If
            ElseIf Text <> "" Then
                TextRenderer.DrawText(g, Text, Font, ClientRectangle, If(Enabled, ForeColor, SystemColors.GrayText), TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            End If
            If (Hot OrElse Pressed) AndAlso _BorderWidth > 0 Then
                Using pen As New Pen(SystemColors.ControlDarkDark, _BorderWidth)
                    g.DrawRectangle(pen, 0, 0, Width - _BorderWidth, Height - _BorderWidth)
                End Using
            End If
        End Sub

        Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
            MyBase.OnMouseEnter(e)
            Hot = True
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
            MyBase.OnMouseLeave(e)
            Hot = False
            Pressed = False
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Pressed = e.Button = MouseButtons.Left
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            Pressed = False
            Invalidate()
        End Sub
    End Class
End Namespace
