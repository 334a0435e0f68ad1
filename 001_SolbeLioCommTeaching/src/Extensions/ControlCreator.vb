Namespace Extensions
    ''' <summary>
    ''' Makes invisible controls whose only use is Invoke/BeginInvoke onto the thread that created them.
    ''' </summary>
    Public Class ControlCreator
        ''' <summary>
        ''' A control whose window handle exists on the calling thread, so calls marshalled through it
        ''' run on that thread's message loop.
        ''' </summary>
        Public Shared Function CreateCallerControl() As Control
            Dim Caller As New Control
            Caller.CreateControl()
            ' CreateControl skips invisible controls, so the handle is forced here.
            Dim Handle As IntPtr = Caller.Handle
            Return Caller
        End Function
    End Class
End Namespace
