' Sends plugin packets for a demo over one of three transports, chosen once when the object is
' built. The constructor creates only the sender that matches the protocol and leaves the other
' two sender fields Nothing. Remote, Handle, SendPacket and Stop each branch on CurrentProtocol to
' reach that one sender. ChangeIPs swaps the destinations used by later sends without touching the
' socket. Stop closes and clears the active sender, so it belongs after the last send.
Imports SolbeLio.CommTeaching.Engine.Networking
Imports System.Net

Namespace RemoteControl
	Public NotInheritable Class DemoSocket

		Public Enum ProtocolType
			MultiCast
			UDP
			TCP
		End Enum

		''' <summary>
		''' Ports are derived from BasePort. For BasePort 5000 the sender targets port 5007, and the
		''' multicast and UDP senders also use local port 5006.
		''' </summary>
		Public Sub New(ByVal TCPDestination As IPEndPoint, ByVal XCastAddresses As IPAddress(), ByVal ClientCount As Integer, ByVal Protocol As ProtocolType, ByVal BasePort As Integer)
			Me.ClientCount = ClientCount
			_TCPDestination = TCPDestination
			CurrentProtocol = Protocol

			Select Case Protocol
                Case ProtocolType.MultiCast
                    ' The first address that the host name resolves to is the local interface the
                    ' multicast socket binds on.
                    Dim myAddress As IPAddress = Dns.GetHostByName(Dns.GetHostName).AddressList(0)
                    SendSocketMultiCast = New SingleConnectionMultiCastWinsock(IPAddress.Parse(PortServant.DemoGroup), BasePort + 7)
                    SendSocketMultiCast.BindLocal(myAddress, BasePort + 6)
                    SendSocketMultiCast.InitializeSender()
                Case ProtocolType.TCP
                    SendSocketUniCast = New TCPWinsock(BasePort + 7, False)
                    ' The TCP connection is made once here. ChangeIPs later replaces only the
                    ' endpoint that is passed with each send.
                    SendSocketUniCast.Connect(_TCPDestination)
                Case ProtocolType.UDP
                    SendSocketBroadCast = New SingleConnectionBroadCastUniCastWinsock(BasePort + 7, BasePort + 6)
            End Select

			_XCasts = XCastAddresses
		End Sub


		Private ClientCount As Integer

		''' <summary>
		''' Neither the protocol nor the open socket changes here, only the addresses and the client
		''' count.
		''' </summary>
		Public Sub ChangeIPs(ByVal TCPDestination As IPEndPoint, ByVal XCastAddresses As IPAddress(), ByVal ClientCount As Integer)
			Me.ClientCount = ClientCount

			' Locked on the socket itself: a field that is Nothing (the other protocols) cannot be locked, and
			' one that is then replaced would not exclude a second caller.
			SyncLock Me
				_TCPDestination = TCPDestination
				_XCasts = XCastAddresses
			End SyncLock
		End Sub


		Private _XCasts As IPAddress()
		Private _TCPDestination As IPEndPoint
		Private CurrentProtocol As ProtocolType

		Public ReadOnly Property Remote() As IPAddress
			Get
				Select Case CurrentProtocol
					Case ProtocolType.MultiCast
                        Return IPAddress.Parse(PortServant.DemoGroup)
                    Case ProtocolType.TCP
						Return _TCPDestination.Address
					Case ProtocolType.UDP
						' With UDP, the first address in the list stands for all of them.
						Return _XCasts(0)
				End Select
				Return Nothing
			End Get
		End Property

		Public ReadOnly Property Handle() As IntPtr
			Get
				Select Case CurrentProtocol
					Case ProtocolType.MultiCast
						Return SendSocketMultiCast.Handle
                    Case ProtocolType.TCP
						Return SendSocketUniCast.FirstHandle
                    Case ProtocolType.UDP
						Return SendSocketBroadCast.Handle
				End Select
				Return IntPtr.Zero
			End Get
		End Property

#Region " Send Socket Access "
		Private WithEvents SendSocketMultiCast As SingleConnectionMultiCastWinsock

		Private WithEvents SendSocketBroadCast As SingleConnectionBroadCastUniCastWinsock

		Private WithEvents SendSocketUniCast As TCPWinsock
#End Region

		Friend Sub SendPacket(ByVal Buf As Byte())
			If CurrentProtocol = ProtocolType.MultiCast Then
				SendSocketMultiCast.SendData(Buf, WinsockDataType.Plugin, True)
            ElseIf CurrentProtocol = ProtocolType.UDP Then
                ' UDP sends one copy of the packet to each address in the list, so three addresses
                ' mean three sends.
                For Each XCast As IPAddress In _XCasts
                    SendSocketBroadCast.SendData(XCast, Buf, WinsockDataType.Plugin, True)
                Next
            ElseIf CurrentProtocol = ProtocolType.TCP Then
                SendSocketUniCast.SendData(Buf, _TCPDestination, WinsockDataType.Plugin)
            End If
        End Sub

        ''' <summary>
        ''' Only the sender of the current protocol is closed and cleared. A TCP sender is closed
        ''' with CloseAll(True).
        ''' </summary>
        Public Sub [Stop]()
            Select Case CurrentProtocol
                Case ProtocolType.MultiCast
                    If Not SendSocketMultiCast Is Nothing Then SendSocketMultiCast.Close()
                    SendSocketMultiCast = Nothing
                Case ProtocolType.TCP
                    If Not SendSocketUniCast Is Nothing Then SendSocketUniCast.CloseAll(True)
                    SendSocketUniCast = Nothing
                Case ProtocolType.UDP
                    If Not SendSocketBroadCast Is Nothing Then SendSocketBroadCast.Close()
                    SendSocketBroadCast = Nothing
            End Select
        End Sub
    End Class
End Namespace
