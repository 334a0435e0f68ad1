Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Namespace Engine.Networking
    ''' <summary>
    ''' A UDP socket of the demo: every SendData is one datagram holding a WinsockFrame body.
    ''' InitializeReceiver starts the receiving side, which raises DataArrival for each datagram on its
    ''' own thread.
    ''' </summary>
    Public MustInherit Class UdpWinsock

        Public Event DataArrival(ByVal Sender As IPEndPoint, ByVal Data() As Byte, ByVal DataEncoding As WinsockDataType)

        Protected Sock As New Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp)

        Public ReadOnly Property Handle() As IntPtr
            Get
                Return Sock.Handle
            End Get
        End Property

        Public Sub Close()
            Sock.Close()
        End Sub

        Protected Sub Send(ByVal Data() As Byte, ByVal DataType As WinsockDataType, ByVal Compress As Boolean, ByVal EP As IPEndPoint)
            Sock.SendTo(WinsockFrame.Pack(Data, DataType, Compress, False, ""), EP)
        End Sub

        Protected Sub Bind(ByVal Address As IPAddress, ByVal Port As Integer)
            Sock.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
            Sock.Bind(New IPEndPoint(Address, Port))
        End Sub

        Public Overridable Sub InitializeReceiver()
            Dim T As New Thread(AddressOf ReceiveLoop)
            T.IsBackground = True
            T.Start()
        End Sub

        Private Sub ReceiveLoop()
            Dim Buffer(65535) As Byte
            Try
                Do
                    Dim From As EndPoint = New IPEndPoint(IPAddress.Any, 0)
                    Dim Frame(Sock.ReceiveFrom(Buffer, From) - 1) As Byte
                    Array.Copy(Buffer, Frame, Frame.Length)
                    Dim Flags As WinsockDataType, ErrorCode As WinsockErrorCodeConstants
                    Dim Data As Byte() = WinsockFrame.Unpack(Frame, "", Flags, ErrorCode)
                    If Data IsNot Nothing Then RaiseEvent DataArrival(CType(From, IPEndPoint), Data, Flags)
                Loop
            Catch
                ' The socket was closed.
            End Try
        End Sub

    End Class

    ''' <summary>
    ''' Sends to a multicast group (or to a plain address) and port; the receiving side binds that port
    ''' and joins the group.
    ''' </summary>
    Public Class SingleConnectionMultiCastWinsock
        Inherits UdpWinsock

        Private Group As IPEndPoint

        Public Sub New(ByVal Group As IPAddress, ByVal Port As Integer)
            Me.Group = New IPEndPoint(Group, Port)
        End Sub

        Public Sub BindLocal(ByVal Address As IPAddress, ByVal Port As Integer)
            Bind(Address, Port)
        End Sub

        ''' <summary>Datagrams stay in the local network and reach viewers on this host too.</summary>
        Public Sub InitializeSender()
            If WinsockFrame.IsMulticast(Group.Address) Then
                Sock.SetSocketOption(SocketOptionLevel.IP, SocketOptionName.MulticastTimeToLive, 1)
                Sock.SetSocketOption(SocketOptionLevel.IP, SocketOptionName.MulticastLoopback, True)
            End If
        End Sub

        Public Overrides Sub InitializeReceiver()
            If Not Sock.IsBound Then Bind(IPAddress.Any, Group.Port)
            If WinsockFrame.IsMulticast(Group.Address) Then Sock.SetSocketOption(SocketOptionLevel.IP, SocketOptionName.AddMembership, New MulticastOption(Group.Address))
            MyBase.InitializeReceiver()
        End Sub

        Public Sub SendData(ByVal Data() As Byte, ByVal DataType As WinsockDataType, ByVal Compress As Boolean)
            Send(Data, DataType, Compress, Group)
        End Sub

    End Class

    ''' <summary>
    ''' Bound to LocalPort; sends to any address (a broadcast address too) on RemotePort. A viewer
    ''' swaps the two ports and calls InitializeReceiver.
    ''' </summary>
    Public Class SingleConnectionBroadCastUniCastWinsock
        Inherits UdpWinsock

        Private RemotePort As Integer

        Public Sub New(ByVal RemotePort As Integer, ByVal LocalPort As Integer)
            Me.RemotePort = RemotePort
            Sock.EnableBroadcast = True
            Bind(IPAddress.Any, LocalPort)
        End Sub

        Public Sub SendData(ByVal Address As IPAddress, ByVal Data() As Byte, ByVal DataType As WinsockDataType, ByVal Compress As Boolean)
            Send(Data, DataType, Compress, New IPEndPoint(Address, RemotePort))
        End Sub

    End Class
End Namespace
