Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Namespace Engine.Networking.Authorization
    ''' <summary>
    ''' Finds student services over UDP on PortServant.DiscoveryGroup (a multicast group, or a plain
    ''' address such as 127.0.0.1).
    ''' Teacher side: New, ReceiveData(False), SendGetRequest(own name, own address,
    ''' PortServant.AuthPort); each student service that hears it answers the requesting socket with
    ''' its host name and TCP port (PCAuthorized), and says goodbye when it stops (PCDeAuthorized);
    ''' StopListening ends it.
    ''' Student side: Start(Hostname, TcpPort) answers requests on PortServant.AuthPort; [Stop] says
    ''' goodbye to every teacher that asked and closes.
    ''' Datagrams are UTF-16 text: "CommTeaching|GET|name|address", "CommTeaching|HELLO|host|port",
    ''' "CommTeaching|BYE|host|port". The events are raised through the synchronization context of the
    ''' thread that created the authorizer (the UI thread), else on the receiving thread.
    ''' </summary>
    Public Class MulticastAuthorizer

        Public Event PCAuthorized(ByVal IP As IPAddress, ByVal RemotePort As Integer, ByVal Hostname As String)
        Public Event PCDeAuthorized(ByVal IP As IPAddress, ByVal RemotePort As Integer, ByVal Hostname As String)

        Private Sock As Socket
        Private Context As SynchronizationContext = SynchronizationContext.Current
        Private Hostname As String
        Private TcpPort As Integer
        Private Teachers As New ArrayList

        ''' <summary>Student side: answers get-requests with Hostname and TcpPort.</summary>
        Public Sub Start(ByVal Hostname As String, ByVal TcpPort As Integer)
            Me.Hostname = Hostname
            Me.TcpPort = TcpPort
            ReceiveData(True)
        End Sub

        ''' <summary>Student side: says goodbye to every teacher that asked, then closes.</summary>
        Public Sub [Stop]()
            SyncLock Teachers
                For Each Teacher As IPEndPoint In Teachers
                    Send(Teacher, "BYE", Hostname, TcpPort)
                Next
                Teachers.Clear()
            End SyncLock
            StopListening()
        End Sub

        ''' <summary>
        ''' Opens the socket and receives on it. AnswerRequests True (the student side) binds
        ''' PortServant.AuthPort and joins the group; False (the teacher side) binds any free port,
        ''' where the answers come back.
        ''' </summary>
        Public Sub ReceiveData(ByVal AnswerRequests As Boolean)
            Sock = New Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp)
            If AnswerRequests Then
                Dim Group As IPAddress = IPAddress.Parse(PortServant.DiscoveryGroup)
                Sock.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
                Sock.Bind(New IPEndPoint(IPAddress.Any, PortServant.AuthPort))
                If WinsockFrame.IsMulticast(Group) Then
                    Sock.SetSocketOption(SocketOptionLevel.IP, SocketOptionName.AddMembership, New MulticastOption(Group))
                End If
            Else
                Sock.Bind(New IPEndPoint(IPAddress.Any, 0))
            End If
            Dim T As New Thread(AddressOf ReceiveLoop)
            T.IsBackground = True
            T.Start(Sock)
        End Sub

        ''' <summary>Sends the teacher's name and address to the group on Port.</summary>
        Public Sub SendGetRequest(ByVal ComputerName As String, ByVal IP As IPAddress, ByVal Port As Integer)
            Send(New IPEndPoint(IPAddress.Parse(PortServant.DiscoveryGroup), Port), "GET", ComputerName, IP)
        End Sub

        Public Sub StopListening()
            If Sock IsNot Nothing Then Sock.Close()
        End Sub

        Private Sub Send(ByVal EP As IPEndPoint, ByVal Kind As String, ByVal Name As String, ByVal Value As Object)
            Sock.SendTo(Encoding.Unicode.GetBytes(String.Join("|", "CommTeaching", Kind, Name, Value.ToString())), EP)
        End Sub

        Private Sub ReceiveLoop(ByVal State As Object)
            Dim S As Socket = CType(State, Socket), Buffer(4095) As Byte
            Try
                Do
                    Dim From As EndPoint = New IPEndPoint(IPAddress.Any, 0)
                    Dim Parts As String() = Encoding.Unicode.GetString(Buffer, 0, S.ReceiveFrom(Buffer, From)).Split("|"c)
                    Dim Remote As IPEndPoint = CType(From, IPEndPoint), Port As Integer
                    If Parts.Length <> 4 OrElse Parts(0) <> "CommTeaching" Then Continue Do
                    If Parts(1) = "GET" AndAlso Hostname IsNot Nothing Then
                        SyncLock Teachers
                            If Not Teachers.Contains(Remote) Then Teachers.Add(Remote)
                        End SyncLock
                        Send(Remote, "HELLO", Hostname, TcpPort)
                    ElseIf (Parts(1) = "HELLO" OrElse Parts(1) = "BYE") AndAlso Integer.TryParse(Parts(3), Port) Then
                        Raise(Parts(1) = "HELLO", Remote.Address, Port, Parts(2))
                    End If
                Loop
            Catch
                ' The socket was closed.
            End Try
        End Sub

        Private Sub Raise(ByVal Authorized As Boolean, ByVal IP As IPAddress, ByVal Port As Integer, ByVal Host As String)
            Dim Handler As SendOrPostCallback = Sub(Unused As Object)
                                                    If Authorized Then
                                                        RaiseEvent PCAuthorized(IP, Port, Host)
                                                    Else
                                                        RaiseEvent PCDeAuthorized(IP, Port, Host)
                                                    End If
                                                End Sub
            If Context Is Nothing Then Handler(Nothing) Else Context.Post(Handler, Nothing)
        End Sub

    End Class
End Namespace
