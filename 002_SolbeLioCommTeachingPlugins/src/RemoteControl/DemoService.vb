Imports System.Net
Imports SolbeLio.CommTeaching.Engine.Networking
Imports SolbeLio.CommTeaching.Plugins.RemoteControl.Universal

Namespace RemoteControl
    ''' <summary>
    ''' The presenting side of a session: captures this computer's screen (ScreenController) and
    ''' sends every item to the viewers through a DemoSocket (multicast to PortServant.DemoGroup).
    ''' A packet is the item's rectangle (X, Y, Width, Height as Int32, Width -1 for a pointer shape
    ''' and -2 for a pointer move) followed by its data; a screen area is cut into packets of whole
    ''' rows so that each fits into one datagram. The whole screen (with the pointer's shape) goes out again every
    ''' WholeScreenInterval milliseconds for viewers that joined later.
    ''' </summary>
    Public NotInheritable Class DemoService

        Friend Const HeaderLength As Integer = 16
        Private Const PacketDataLength As Integer = 60000
        Private Const WholeScreenInterval As Integer = 3000

        Private _ClientIPEndPoints As ArrayList
        Private _IsRC As Boolean
        Private _BasePort As Integer
        Private WithEvents Capture As ScreenController
        Private WithEvents WholeScreen As Timers.Timer
        Private Socket As DemoSocket
        Private Stopped As Boolean

        Public Sub New(ByVal ClientIPEndPoints As ArrayList, ByVal IsRC As Boolean, ByVal BasePort As Integer)
            _ClientIPEndPoints = ClientIPEndPoints
            _IsRC = IsRC
            _BasePort = BasePort
            Socket = New DemoSocket(Nothing, Nothing, ClientIPEndPoints.Count, DemoSocket.ProtocolType.MultiCast, BasePort)
            Capture = New ScreenController
            Capture.PollScreen()
            Capture.SetChangeHandler()
            WholeScreen = New Timers.Timer(WholeScreenInterval)
            WholeScreen.Start()
        End Sub

        ''' <summary>The viewers (the local computer as the plugin's LocalEP).</summary>
        Public ReadOnly Property ClientIPEndPoints() As ArrayList
            Get
                Return _ClientIPEndPoints
            End Get
        End Property

        ''' <summary>True when a viewer controls this computer.</summary>
        Public ReadOnly Property IsRC() As Boolean
            Get
                Return _IsRC
            End Get
        End Property

        Public ReadOnly Property BasePort() As Integer
            Get
                Return _BasePort
            End Get
        End Property

        Private Sub WholeScreen_Elapsed(ByVal sender As Object, ByVal e As Timers.ElapsedEventArgs) Handles WholeScreen.Elapsed
            SyncLock Capture
                If Not Stopped Then Capture.PollScreen()
            End SyncLock
        End Sub

        Private Sub Capture_NextItemCaptured(ByVal Buffer As Byte(), ByVal Region As Rectangle, ByVal Len As Integer) Handles Capture.NextItemCaptured
            If Region.Width < 0 Then
                Send(Region, Buffer, 0, Len)
                Return
            End If
            Dim RowLength As Integer = Region.Width * 3
            Dim Rows As Integer = Math.Max(1, PacketDataLength \ RowLength)
            For Row As Integer = 0 To Region.Height - 1 Step Rows
                Dim Part As New Rectangle(Region.X, Region.Y + Row, Region.Width, Math.Min(Rows, Region.Height - Row))
                Send(Part, Buffer, Row * RowLength, Part.Height * RowLength)
            Next
        End Sub

        Private Sub Send(ByVal Area As Rectangle, ByVal Buffer As Byte(), ByVal Offset As Integer, ByVal Length As Integer)
            Dim Packet(HeaderLength + Length - 1) As Byte
            BitConverter.GetBytes(Area.X).CopyTo(Packet, 0)
            BitConverter.GetBytes(Area.Y).CopyTo(Packet, 4)
            BitConverter.GetBytes(Area.Width).CopyTo(Packet, 8)
            BitConverter.GetBytes(Area.Height).CopyTo(Packet, 12)
            Array.Copy(Buffer, Offset, Packet, HeaderLength, Length)
            Socket.SendPacket(Packet)
        End Sub

        ''' <summary>Stops capturing and closes the socket; no packet follows.</summary>
        Public Sub [Stop]()
            WholeScreen.Stop()
            SyncLock Capture
                Stopped = True
                Capture.RemoveChangeHandler()
                Socket.Stop()
            End SyncLock
        End Sub
    End Class
End Namespace
