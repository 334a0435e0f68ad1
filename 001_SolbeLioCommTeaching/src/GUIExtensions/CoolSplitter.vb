' A splitter that shows a lightened shade of the system control color. The constructor applies
' that shade, and assigning BackColor applies the same shade again instead of the given value.
Namespace GUIExtensions
    Public Class CoolSplitter
        Inherits Splitter

        Public Overrides Property BackColor() As System.Drawing.Color
            Get
                Return MyBase.BackColor
            End Get
            Set(ByVal Value As System.Drawing.Color)
                MyBase.BackColor = _BackColor
            End Set
        End Property

        Dim _BackColor As Color = ControlPaint.Light(SystemColors.Control)

        Public Sub New()
            MyBase.New()
            MyBase.BackColor = _BackColor
        End Sub
    End Class
End Namespace
