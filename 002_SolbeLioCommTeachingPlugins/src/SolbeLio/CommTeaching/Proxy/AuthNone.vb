' Authentication with no message exchange: it reports success to the callback at once, without
' touching the socket or storing the callback.
Imports SolbeLio.CommTeaching.Plugins
Imports System.Net.Sockets

Namespace Global.SolbeLio.CommTeaching.Proxy
    ''' <summary>Eine leere Authentifizierung</summary>
    Friend NotInheritable Class AuthNone : Inherits AuthBase

        Public Overrides Sub StartAuthentication(ByVal Connection As System.Net.Sockets.Socket, ByVal Callback As AuthenticationCompleteDelegate)
            Callback(True)
        End Sub

    End Class
End Namespace
