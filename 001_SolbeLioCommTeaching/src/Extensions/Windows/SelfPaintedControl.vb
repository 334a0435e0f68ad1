Namespace Extensions.Windows
    ''' <summary>
    ''' A plain surface drawn entirely by its Paint handlers, optionally double buffered so that
    ''' frequent Invalidate/Update calls (remote screen, video frames) do not flicker.
    ''' </summary>
    Public Class SelfPaintedControl
        Inherits Control

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw, True)
        End Sub

        <System.ComponentModel.DefaultValue(False)> _
        Public Property UseDoubleBuffer() As Boolean
            Get
                Return GetStyle(ControlStyles.OptimizedDoubleBuffer)
            End Get
            Set(ByVal Value As Boolean)
                SetStyle(ControlStyles.OptimizedDoubleBuffer, Value)
            End Set
        End Property
    End Class
End Namespace
