Imports System.Collections.Specialized
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Namespace Engine.Networking
    ''' <summary>
    ''' The engine's TCP socket. It connects to peers or, after Listen, accepts them, and keeps each
    ''' connection under the peer's endpoint. On the wire every frame is its length (Int32) and a
    ''' WinsockFrame body; DataArrival hands over one whole frame, decompressed and decrypted, with its
    ''' flags. All events are raised on the socket's own threads.
    ''' </summary>
    Public Class TCPWinsock

        Public Event DataArrival(ByVal Sender As IPEndPoint, ByVal Data() As Byte, ByVal DataEncoding As WinsockDataType)
        Public Event Connected(ByVal Sender As IPEndPoint)
        Public Event Closed(ByVal Sender As IPEndPoint)
        Public Event ErrorOccurred(ByVal Sender As IPEndPoint, ByVal ErrorCode As WinsockErrorCodeConstants)

        Private Const ConnectTimeout As Integer = 5000

        Private Port As Integer
        Private NoDelay As Boolean
        Private Listener As Socket
        ' IPEndPoint -> Socket, in the order the connections were made.
        Private Peers As New OrderedDictionary
        Private OwnCertificate As String = ""
        Private SendCertificate As String = ""

        ''' <summary>
        ''' Port is the one Listen uses. NoDelay True (command sockets) sends small frames at once.
        ''' </summary>
        Public Sub New(ByVal Port As Integer, ByVal NoDelay As Boolean)
            Me.Port = Port
            Me.NoDelay = NoDelay
        End Sub

        ''' <summary>
        ''' Certificate(True) sets the certificate this socket reads certified frames with and sends
        ''' with; Certificate(False) only the one the following sends use.
        ''' </summary>
        Public WriteOnly Property Certificate(ByVal ForReceiving As Boolean) As String
            Set(ByVal Value As String)
                If ForReceiving Then OwnCertificate = Value & ""
                SendCertificate = Value & ""
            End Set
        End Property

        ''' <summary>The local address of the first connection, else the host's first address.</summary>
        Public ReadOnly Property LocalHost() As IPAddress
            Get
                Dim S As Socket = FirstSocket()
                If S Is Nothing Then Return Dns.GetHostByName(Dns.GetHostName).AddressList(0)
                Return CType(S.LocalEndPoint, IPEndPoint).Address
            End Get
        End Property

        Public ReadOnly Property FirstHandle() As IntPtr
            Get
                Dim S As Socket = FirstSocket()
                If S Is Nothing Then Return IntPtr.Zero
                Return S.Handle
            End Get
        End Property

        Private Function FirstSocket() As Socket
            SyncLock Peers
                If Peers.Count = 0 Then Return Nothing
                Return CType(Peers(0), Socket)
            End SyncLock
        End Function

        Public Function HasConnection(ByVal EP As IPEndPoint) As Boolean
            SyncLock Peers
                Return Peers.Contains(EP)
            End SyncLock
        End Function

        ''' <summary>Listens on Port (all addresses) and accepts every peer that connects.</summary>
        Public Function Listen() As Boolean
            If Listener IsNot Nothing Then Return True
            Try
                Listener = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
                Listener.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
                Listener.Bind(New IPEndPoint(IPAddress.Any, Port))
                Listener.Listen(16)
            Catch
                Listener = Nothing
                RaiseEvent ErrorOccurred(New IPEndPoint(IPAddress.Any, Port), WinsockErrorCodeConstants.erFailedListening)
                Return False
            End Try
            StartThread(AddressOf AcceptLoop, Listener)
            Return True
        End Function

        Private Sub AcceptLoop(ByVal State As Object)
            Try
                Do
                    Add(CType(State, Socket).Accept(), Nothing)
                Loop
            Catch
                ' The listener was closed.
            End Try
        End Sub

        ''' <summary>Connects (blocking, at most five seconds) unless a connection to EP exists.</summary>
        Public Sub Connect(ByVal EP As IPEndPoint)
            If HasConnection(EP) Then Return
            Dim S As New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            Try
                Dim Result As IAsyncResult = S.BeginConnect(EP, Nothing, Nothing)
                If Not Result.AsyncWaitHandle.WaitOne(ConnectTimeout) Then Throw New TimeoutException
                S.EndConnect(Result)
            Catch
                S.Close()
                RaiseEvent ErrorOccurred(EP, WinsockErrorCodeConstants.ClientConnectionFailed)
                Return
            End Try
            Add(S, EP)
        End Sub

        Private Sub Add(ByVal S As Socket, ByVal EP As IPEndPoint)
            If EP Is Nothing Then EP = CType(S.RemoteEndPoint, IPEndPoint)
            S.NoDelay = NoDelay
            SyncLock Peers
                Peers(EP) = S
            End SyncLock
            RaiseEvent Connected(EP)
            StartThread(AddressOf ReceiveLoop, New Object() {EP, S})
        End Sub

        Private Sub ReceiveLoop(ByVal State As Object)
            Dim EP As IPEndPoint = CType(CType(State, Object())(0), IPEndPoint), S As Socket = CType(CType(State, Object())(1), Socket)
            Try
                Do
                    Dim Frame As Byte() = Receive(S, BitConverter.ToInt32(Receive(S, 4), 0))
                    Dim Flags As WinsockDataType, ErrorCode As WinsockErrorCodeConstants
                    Dim Data As Byte() = WinsockFrame.Unpack(Frame, OwnCertificate, Flags, ErrorCode)
                    If Data Is Nothing Then
                        RaiseEvent ErrorOccurred(EP, ErrorCode)
                    Else
                        RaiseEvent DataArrival(EP, Data, Flags)
                    End If
                Loop
            Catch
                ' The connection ended, or its length field was broken.
            End Try
            Drop(EP, S, True)
        End Sub

        Private Shared Function Receive(ByVal S As Socket, ByVal Count As Integer) As Byte()
            Dim Buffer(Count - 1) As Byte, Done As Integer
            While Done < Count
                Dim Got As Integer = S.Receive(Buffer, Done, Count - Done, SocketFlags.None)
                If Got = 0 Then Throw New SocketException(SocketError.ConnectionReset)
                Done += Got
            End While
            Return Buffer
        End Function

        Public Sub SendData(ByVal Data() As Byte, ByVal EP As IPEndPoint, ByVal DataType As WinsockDataType, ByVal Compress As Boolean, ByVal Encrypt As Boolean)
            Dim Body As Byte() = WinsockFrame.Pack(Data, DataType, Compress, Encrypt, SendCertificate)
            Send(EP, New ArraySegment(Of Byte)() {New ArraySegment(Of Byte)(BitConverter.GetBytes(Body.Length)), New ArraySegment(Of Byte)(Body)})
        End Sub

        Public Sub SendData(ByVal Data() As Byte, ByVal EP As IPEndPoint, ByVal DataType As WinsockDataType)
            SendData(Data, EP, DataType, False, False)
        End Sub

        ''' <summary>The buffers go out back to back as one frame, without being copied together.</summary>
        Public Sub SendData(ByVal Data()() As Byte, ByVal EP As IPEndPoint, ByVal DataType As WinsockDataType)
            If SendCertificate <> "" Then
                ' A certified frame is encrypted as a whole.
                Dim All As Byte() = New Byte() {}
                For Each Part As Byte() In Data
                    All = WinsockFrame.Join(All, Part)
                Next
                SendData(All, EP, DataType)
                Return
            End If
            Dim Parts As New List(Of ArraySegment(Of Byte)), Length As Integer = 1
            Parts.Add(Nothing)
            Parts.Add(New ArraySegment(Of Byte)(New Byte() {DataType And Not WinsockFrame.Transforms}))
            For Each Part As Byte() In Data
                Parts.Add(New ArraySegment(Of Byte)(Part))
                Length += Part.Length
            Next
            Parts(0) = New ArraySegment(Of Byte)(BitConverter.GetBytes(Length))
            Send(EP, Parts)
        End Sub

        Private Sub Send(ByVal EP As IPEndPoint, ByVal Parts As IList(Of ArraySegment(Of Byte)))
            Dim S As Socket
            SyncLock Peers
                S = CType(Peers(EP), Socket)
            End SyncLock
            If S Is Nothing Then
                RaiseEvent ErrorOccurred(EP, WinsockErrorCodeConstants.NotConnected)
                Return
            End If
            Try
                SyncLock S
                    S.Send(Parts)
                End SyncLock
            Catch
                RaiseEvent ErrorOccurred(EP, WinsockErrorCodeConstants.erSendingData)
                Drop(EP, S, True)
            End Try
        End Sub

        Public Sub Close(ByVal EP As IPEndPoint)
            Dim S As Socket
            SyncLock Peers
                S = CType(Peers(EP), Socket)
            End SyncLock
            If S IsNot Nothing Then Drop(EP, S, True)
        End Sub

        Public Sub CloseAll(ByVal StopListening As Boolean)
            CloseAll(StopListening, True)
        End Sub

        ''' <summary>
        ''' Closes every connection, raising Closed for each when RaiseClosed, and the listener too
        ''' when StopListening.
        ''' </summary>
        Public Sub CloseAll(ByVal StopListening As Boolean, ByVal RaiseClosed As Boolean)
            If StopListening AndAlso Listener IsNot Nothing Then
                Listener.Close()
                Listener = Nothing
            End If
            Dim All As New OrderedDictionary
            SyncLock Peers
                For Each Entry As DictionaryEntry In Peers
                    All.Add(Entry.Key, Entry.Value)
                Next
            End SyncLock
            For Each Entry As DictionaryEntry In All
                Drop(CType(Entry.Key, IPEndPoint), CType(Entry.Value, Socket), RaiseClosed)
            Next
        End Sub

        ' Removes the connection once; only the first call for it raises Closed.
        Private Sub Drop(ByVal EP As IPEndPoint, ByVal S As Socket, ByVal RaiseClosed As Boolean)
            SyncLock Peers
                If Peers(EP) IsNot S Then Return
                Peers.Remove(EP)
            End SyncLock
            Try
                S.Shutdown(SocketShutdown.Both)
            Catch
                ' Already reset by the peer.
            End Try
            S.Close()
            If RaiseClosed Then RaiseEvent Closed(EP)
        End Sub

        Private Shared Sub StartThread(ByVal Work As ParameterizedThreadStart, ByVal State As Object)
            Dim T As New Thread(Work)
            T.IsBackground = True
            T.Start(State)
        End Sub

    End Class
End Namespace
