Namespace Engine.Networking.CommNetworking

    ''' <summary>
    ''' Receives the events of a CommSocket and runs its queued sends and connects.
    ''' </summary>
    Public Interface ICommSocketEvent
        Sub OnItemArrival(ByVal Socket As CommSocket, ByVal Sender As System.Net.IPEndPoint, ByVal Item As CommTeachingSendableType)
        Sub OnConnected(ByVal Socket As CommSocket, ByVal Sender As System.Net.IPEndPoint)
        Sub OnDisConnected(ByVal Socket As CommSocket, ByVal Sender As System.Net.IPEndPoint)
        Sub OnErrorOccurred(ByVal Socket As CommSocket, ByVal Sender As System.Net.IPEndPoint, ByVal ErrorCode As WinsockErrorCodeConstants)
        Sub OnCertificationChanged(ByVal Socket As CommSocket)
        Sub WorkerInvoke(ByVal Holder As Plugins.CommBase.DelegateArgsHolder)
    End Interface

End Namespace
