Imports System.Net
Imports System.Threading
Imports SolbeLio.CommTeaching.PluginIFace
Imports SolbeLio.CommTeaching.Engine.Networking
Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking
Imports SolbeLio.CommTeaching.Plugins.CommBase
Imports SolbeLio.CommTeaching.Plugins.CommBase.PluginPrototypes
Imports SolbeLio.CommTeaching.Plugins.SoftWare
Imports Xunit

''' <summary>
''' Teacher and pupil hosts as the programs join them (SoftPlugin, BasePlugin, a plugin), linked on
''' 127.0.0.1.
''' </summary>
Public Class CoreLinkTests

    Public Class EchoPlugin
        Inherits CommPluginPrototype
        Public Arrived As New ManualResetEvent(False)
        Public Last As Command
        Public Overrides ReadOnly Property Name() As String
            Get
                Return "Echo"
            End Get
        End Property
        Public Overrides Sub ItemArrival(ByVal Item As CommTeachingSendableType, ByVal SenderSocket As CommSocket)
            Last = CType(Item, Command)
            Arrived.Set()
            If Last.CommandCode = "Ping" Then SenderSocket.SendSomething(Command.FromData("Pong", Name), Item.Sender, Name)
        End Sub
    End Class

    Private Class Host
        Public Iface As New PluginInterface
        Public Soft As SoftPlugin
        Public Base As New BasePlugin
        Public Echo As New EchoPlugin
        Public Connected As New ManualResetEvent(False)
        Public Disconnected As New ManualResetEvent(False)
        Public Sub New(ByVal Teacher As Boolean)
            Soft = New SoftPlugin(Teacher, Not Teacher)
            Soft.CurrentUser = "anna"
            Iface.AddPluginByReference(Soft)
            Iface.AddPluginByReference(Base)
            Iface.AddPluginByReference(Echo)
            AddHandler Base.ConnectionStateChanged, Sub(S As CommSocket, EP As IPEndPoint, IsConnected As Boolean)
                                                        If IsConnected Then Connected.Set() Else Disconnected.Set()
                                                    End Sub
        End Sub
        Public Sub Ping()
            Echo.SendSomething(Command.FromData("Ping", "Echo"), New IPEndPoint(IPAddress.Loopback, PortServant.StandardPort))
        End Sub
    End Class

    Private Shared Sub Linked(ByVal Port As Integer, ByVal Test As Action(Of Host, Host))
        PortServant.StandardPort = Port
        PortServant.AuthPort = Port + 10
        PortServant.DiscoveryGroup = "127.0.0.1"
        Dim Pupil As New Host(False), Teacher As New Host(True)
        Try
            Teacher.Base.AddComputer("pc1", New IPEndPoint(IPAddress.Loopback, Port), "")
            Assert.True(Teacher.Connected.WaitOne(5000))
            ' The pupil takes the link a moment later and reports its user; an item of it still on its way
            ' when the teacher sets a certificate would close the link.
            Assert.True(SpinWait.SpinUntil(Function() Pupil.Base.TeacherIsAvailable AndAlso Teacher.Base.ComputerLoggedOn(Teacher.Base.GetComputer("pc1")), 5000))
            Test(Pupil, Teacher)
        Finally
            Teacher.Iface.Destroy()
            Pupil.Iface.Destroy()
        End Try
    End Sub

    <Fact>
    Public Sub TeacherCommandReachesPupilPluginAndReplyComesBack()
        Linked(24411, Sub(Pupil, Teacher)
                          Teacher.Ping()
                          Assert.True(Pupil.Echo.Arrived.WaitOne(5000))
                          Assert.Equal("Echo", Pupil.Echo.Last.SenderPlugin)
                          Assert.True(Teacher.Echo.Arrived.WaitOne(5000))
                          Assert.Equal("Pong", Teacher.Echo.Last.CommandCode)
                          ' The pupil reported its user when the teacher connected.
                          Assert.Equal("anna", Teacher.Base.GetComputer("pc1").UserLoggedOn)
                      End Sub)
    End Sub

    <Fact>
    Public Sub SecondTeacherIsRefusedWithError10()
        Linked(24412, Sub(Pupil, Teacher)
                          Dim Second As New Host(True), Code As Integer = -1, Refused As New ManualResetEvent(False)
                          AddHandler Second.Base.EngineError, Sub(S As CommSocket, EP As IPEndPoint, ErrorCode As WinsockErrorCodeConstants)
                                                                  Code = ErrorCode
                                                                  Refused.Set()
                                                              End Sub
                          Try
                              Second.Base.AddComputer("pc1", New IPEndPoint(IPAddress.Loopback, 24412), "")
                              Assert.True(Refused.WaitOne(5000))
                              Assert.Equal(10, Code)
                              Assert.True(Second.Disconnected.WaitOne(5000))
                              Teacher.Ping()
                              Assert.True(Teacher.Echo.Arrived.WaitOne(5000))
                          Finally
                              Second.Iface.Destroy()
                          End Try
                      End Sub)
    End Sub

    <Fact>
    Public Sub AfterSecureClientAnItemWithoutTheCertificateClosesTheConnection()
        Linked(24413, Sub(Pupil, Teacher)
                          Dim Saved As Byte() = Nothing
                          AddHandler Pupil.Soft.OnDoSaveIntoGlobalConfig, Sub(Name As String, Key As String, Data As Byte()) Saved = Data
                          Dim Sock As CommSocket = Teacher.Base.GetComputer("pc1")
                          Teacher.Base.SecureClient(Sock, "0123456789abcdef0123456789abcdef")
                          Teacher.Ping()
                          Assert.True(Teacher.Echo.Arrived.WaitOne(5000))
                          Assert.True(Sock.CertifiedConnection)
                          Assert.Equal("0123456789abcdef0123456789abcdef", Text.Encoding.Unicode.GetString(Saved))

                          Pupil.Echo.Arrived.Reset()
                          Sock.Certificate = ""
                          Teacher.Ping()
                          Assert.True(Teacher.Disconnected.WaitOne(5000))
                          Assert.False(Pupil.Echo.Arrived.WaitOne(500))
                      End Sub)
    End Sub

End Class
