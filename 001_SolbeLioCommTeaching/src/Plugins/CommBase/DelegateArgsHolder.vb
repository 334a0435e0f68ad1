Namespace Plugins.CommBase

    ''' <summary>
    ''' A delegate together with its arguments, queued by CommSocket through
    ''' ICommSocketEvent.WorkerInvoke and run later on the worker in queue order.
    ''' </summary>
    Public Class DelegateArgsHolder
        Private ReadOnly _Method As [Delegate]
        Private ReadOnly _Args As Object()

        Public Sub New(ByVal Method As [Delegate], ByVal Args As Object())
            _Method = Method
            _Args = Args
        End Sub

        ''' <summary>
        ''' Calls the delegate with the arguments in the order they were given.
        ''' </summary>
        Public Function Invoke() As Object
            Return _Method.DynamicInvoke(_Args)
        End Function
    End Class

End Namespace
