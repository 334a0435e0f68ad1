Imports System.Collections.Concurrent
Imports System.Net
Imports SolbeLio.CommTeaching.Data
Imports SolbeLio.CommTeaching.Engine.Networking
Imports SolbeLio.CommTeaching.Engine.Networking.Authorization
Imports Xunit

Public Class EngineTests

    ' What the listener hands over: {Data, Flags} per frame, {Nothing, ErrorCode} per error.
    Private ReadOnly Arrived As New BlockingCollection(Of Object())

    Private Function Connected(ByVal Port As Integer, ByVal ListenerCertificate As String) As TCPWinsock
        Dim Listener As New TCPWinsock(Port, True)
        Listener.Certificate(True) = ListenerCertificate
        AddHandler Listener.DataArrival, Sub(S, D, E) Arrived.Add(New Object() {D, E})
        AddHandler Listener.ErrorOccurred, Sub(S, C) Arrived.Add(New Object() {Nothing, C})
        Assert.True(Listener.Listen())
        Dim Connector As New TCPWinsock(Port, True)
        Connector.Connect(New IPEndPoint(IPAddress.Loopback, Port))
        Assert.True(Connector.HasConnection(New IPEndPoint(IPAddress.Loopback, Port)))
        Return Connector
    End Function

    Private Function NextArrival() As Object()
        Dim Item As Object() = Nothing
        Assert.True(Arrived.TryTake(Item, 5000))
        Return Item
    End Function

    <Fact>
    Public Sub TcpFramesArriveWholeWithTheirFlags()
        Dim EP As New IPEndPoint(IPAddress.Loopback, 24301)
        Dim Connector As TCPWinsock = Connected(EP.Port, "cert")
        Dim Data As Byte() = Text.Encoding.Unicode.GetBytes(New String("x"c, 40000))
        Connector.SendData(New Byte()() {Data, Data}, EP, WinsockDataType.MBString)
        Connector.SendData(Data, EP, WinsockDataType.Binary, True, False)
        Connector.Certificate(False) = "cert"
        Connector.SendData(Data, EP, WinsockDataType.MBString, True, True)
        Assert.Equal(New Object() {Data.Concat(Data).ToArray(), WinsockDataType.MBString}, NextArrival())
        Assert.Equal(New Object() {Data, WinsockDataType.Binary Or WinsockDataType.IsCompressed}, NextArrival())
        Assert.Equal(New Object() {Data, WinsockDataType.MBString Or WinsockDataType.IsCompressed Or WinsockDataType.IsEncrypted Or WinsockDataType.CertificateSent}, NextArrival())
        Connector.CloseAll(True)
    End Sub

    <Fact>
    Public Sub FrameUnderAnotherCertificateIsNotReadAsCertified()
        Dim EP As New IPEndPoint(IPAddress.Loopback, 24302)
        Dim Connector As TCPWinsock = Connected(EP.Port, "A")
        Connector.Certificate(False) = "B"
        Connector.SendData(New Byte() {1, 2, 3}, EP, WinsockDataType.Binary)
        Assert.Equal(New Object() {Nothing, WinsockErrorCodeConstants.erSecurity}, NextArrival())
        Connector.CloseAll(True)
    End Sub

    <Fact>
    Public Sub FailedConnectIsReportedForTheEndPoint()
        Dim Connector As New TCPWinsock(24303, True), Failed As IPEndPoint = Nothing
        AddHandler Connector.ErrorOccurred, Sub(S, C) If C = WinsockErrorCodeConstants.ClientConnectionFailed Then Failed = S
        Connector.Connect(New IPEndPoint(IPAddress.Loopback, 24303))
        Assert.Equal(New IPEndPoint(IPAddress.Loopback, 24303), Failed)
    End Sub

    <Fact>
    Public Sub GetRequestIsAnsweredWithHostAndPort()
        PortServant.DiscoveryGroup = "127.0.0.1"
        PortServant.AuthPort = 24304
        Dim Student As New MulticastAuthorizer, Teacher As New MulticastAuthorizer, Heard As New BlockingCollection(Of String)
        AddHandler Teacher.PCAuthorized, Sub(IP, Port, Host) Heard.Add("+" & Host & ":" & Port & "@" & IP.ToString())
        AddHandler Teacher.PCDeAuthorized, Sub(IP, Port, Host) Heard.Add("-" & Host & ":" & Port)
        Student.Start("pupil1", 24305)
        Teacher.ReceiveData(False)
        Teacher.SendGetRequest("teacher", IPAddress.Loopback, PortServant.AuthPort)
        Dim Answer As String = Nothing
        Assert.True(Heard.TryTake(Answer, 5000))
        Assert.Equal("+pupil1:24305@127.0.0.1", Answer)
        Student.Stop()
        Assert.True(Heard.TryTake(Answer, 5000))
        Assert.Equal("-pupil1:24305", Answer)
        Teacher.StopListening()
    End Sub

    <Fact>
    Public Sub CompressionRoundTripsThroughZlib()
        Dim Original As Byte() = Text.Encoding.ASCII.GetBytes(String.Join(",", Enumerable.Range(0, 5000)))
        Dim Data As Byte() = CType(Original.Clone(), Byte())
        Compression.CompressByteArray(Data, 9)
        Assert.True(Data.Length < Original.Length \ 2)
        Assert.Equal(0, Compression.DecompressByteArray(Data, Original.Length))
        Assert.Equal(Original, Data)
    End Sub

End Class
