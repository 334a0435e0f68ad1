' Fills its area with a lighter shade of BackColor. While DrawLine is on, it also draws one dark
' line along the edge on the side it is docked to, and Fill or None docking draws no line.
Namespace GUIExtensions
    Public Class Filler
        Inherits System.Windows.Forms.Control

        Private _DrawLine As Boolean
        ''' <summary>
        ''' DefaultValue True matches the value the constructor sets.
        ''' </summary>
        <System.ComponentModel.DefaultValue(True)>
        Public Property DrawLine() As Boolean
            Get
                Return _DrawLine
            End Get
            Set(ByVal Value As Boolean)
                ' Changing DrawLine does not repaint, so the new value shows at the next paint.
                _DrawLine = Value
            End Set
        End Property
        Protected Overrides Sub OnPaintBackground(ByVal pevent As PaintEventArgs)
            pevent.Graphics.Clear(System.Windows.Forms.ControlPaint.Light(BackColor))
            If Not _DrawLine Then Return
            ' The line colour comes from SystemColors.Control, not BackColor, so it stays the same
            ' whatever the fill.
            Using linePen As New System.Drawing.Pen(System.Windows.Forms.ControlPaint.Dark(SystemColors.Control))
                If Dock = DockStyle.Left Then
                    pevent.Graphics.DrawLine(linePen, 0, 0, 0, Height - 1)
                End If
                If Dock = DockStyle.Top Then
                    pevent.Graphics.DrawLine(linePen, 0, 0, Width - 1, 0)
                End If
                If Dock = DockStyle.Right Then
                    pevent.Graphics.DrawLine(linePen, Width - 1, 0, Width - 1, Height - 1)
                End If
                If Dock = DockStyle.Bottom Then
                    pevent.Graphics.DrawLine(linePen, 0, Height - 1, Width - 1, Height - 1)
                End If
            End Using
        End Sub
        Public Sub New()
            MyBase.New()
            MyBase.SetStyle(ControlStyles.UserPaint, True)
            MyBase.SetStyle(ControlStyles.DoubleBuffer, True)
            MyBase.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
            _DrawLine = True
        End Sub
    End Class
End Namespace
