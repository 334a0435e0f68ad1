Imports System.Net.Sockets

Namespace Global.SolbeLio.CommTeaching.Proxy
    ''' <summary>Meldet, dass ein Client beendet ist, damit sein Besitzer ihn vergisst.</summary>
    Public Delegate Sub DestroyDelegate(ByVal Client As Client)

    ''' <summary>Meldet das Ende einer Authentifizierung beim Proxyserver.</summary>
    Friend Delegate Sub AuthenticationCompleteDelegate(ByVal Success As Boolean)

    ''' <summary>
    ''' Eine Verbindung eines Browsers zum Proxy: der Socket vom Browser, der Socket zum Ziel (oder
    ''' zum vorgeschalteten Proxy), je ein Empfangspuffer und die Weiterleitung in beide Richtungen.
    ''' </summary>
    Public MustInherit Class Client
        Implements IDisposable

        Private m_ClientSocket As Socket
        Private m_DestinationSocket As Socket
        Private ReadOnly m_Buffer(4095) As Byte
        Private ReadOnly m_RemoteBuffer(4095) As Byte
        Private Destroyer As DestroyDelegate

        Public Sub New(ByVal ClientSocket As Socket, ByVal Destroyer As DestroyDelegate)
            m_ClientSocket = ClientSocket
            Me.Destroyer = Destroyer
        End Sub

        ''' <summary>Beginnt den Austausch mit dem Browser.</summary>
        Public MustOverride Sub StartHandshake()

        ''' <summary>Die Verbindung vom Browser; Nothing, sobald der Client beendet ist.</summary>
        Public Property ClientSocket() As Socket
            Get
                Return m_ClientSocket
            End Get
            Set(ByVal value As Socket)
                m_ClientSocket = value
            End Set
        End Property

        ''' <summary>Die Verbindung zum Ziel; Nothing, sobald der Client beendet ist.</summary>
        Public Property DestinationSocket() As Socket
            Get
                Return m_DestinationSocket
            End Get
            Set(ByVal value As Socket)
                m_DestinationSocket = value
            End Set
        End Property

        Protected ReadOnly Property Buffer() As Byte()
            Get
                Return m_Buffer
            End Get
        End Property

        Protected ReadOnly Property RemoteBuffer() As Byte()
            Get
                Return m_RemoteBuffer
            End Get
        End Property

        ''' <summary>
        ''' Leitet alle Bytes in beide Richtungen weiter, bis eine Seite schließt; kehrt erst danach
        ''' zurück, dann ist der Client beendet.
        ''' </summary>
        Public Sub StartRelay()
            Try
                Dim Remote As Socket = DestinationSocket
                Remote.BeginReceive(RemoteBuffer, 0, RemoteBuffer.Length, SocketFlags.None, AddressOf OnRemoteReceive, Remote)
                Dim Ret As Integer = ClientSocket.Receive(Buffer, 0, Buffer.Length, SocketFlags.None)
                While Ret > 0
                    Remote.Send(Buffer, 0, Ret, SocketFlags.None)
                    Ret = ClientSocket.Receive(Buffer, 0, Buffer.Length, SocketFlags.None)
                End While
            Catch
            End Try
            Dispose()
        End Sub

        Private Sub OnRemoteReceive(ByVal ar As IAsyncResult)
            Try
                Dim Remote As Socket = CType(ar.AsyncState, Socket)
                Dim Ret As Integer = Remote.EndReceive(ar)
                If Ret > 0 Then
                    ClientSocket.Send(RemoteBuffer, 0, Ret, SocketFlags.None)
                    Remote.BeginReceive(RemoteBuffer, 0, RemoteBuffer.Length, SocketFlags.None, AddressOf OnRemoteReceive, Remote)
                    Exit Sub
                End If
            Catch
            End Try
            Dispose()
        End Sub

        ''' <summary>Schließt beide Verbindungen und meldet das Ende einmal dem Besitzer.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Dim Sockets() As Socket
            Dim Notify As DestroyDelegate
            SyncLock m_Buffer
                Sockets = New Socket() {m_ClientSocket, m_DestinationSocket}
                m_ClientSocket = Nothing
                m_DestinationSocket = Nothing
                Notify = Destroyer
                Destroyer = Nothing
            End SyncLock
            For Each S As Socket In Sockets
                If S IsNot Nothing Then
                    Try
                        S.Shutdown(SocketShutdown.Both)
                    Catch
                    End Try
                    S.Close()
                End If
            Next
            If Notify IsNot Nothing Then Notify(Me)
        End Sub
    End Class
End Namespace
