Imports System.Collections.Concurrent
Imports System.Net
Imports SolbeLio.CommTeaching.PluginIFace
Imports SolbeLio.CommTeaching.Engine.Networking
Imports SolbeLio.CommTeaching.Plugins.CommBase
Imports SolbeLio.CommTeaching.Plugins.SoftWare
Imports SolbeLio.CommTeaching.Workstation
Imports Xunit

Public Class StudentServiceTests

    ' Calls the service's OnStart and OnStop as the service host does.
    Private Class HostedService
        Inherits CommTechService
        Public Sub StartHosted()
            OnStart(New String() {})
        End Sub
        Public Sub StopHosted()
            OnStop()
        End Sub
    End Class

    ' The core of a teacher program connected to the service; Heard gets the computer's state
    ' changes ("LoggedOn <user>") and the engine errors.
    Private Function ConnectTeacher(ByVal Heard As BlockingCollection(Of String)) As PluginInterface
        Dim Iface As New PluginInterface, Base As New BasePlugin
        Iface.AddPluginByReference(New SoftPlugin(True, False))
        Iface.AddPluginByReference(Base)
        AddHandler Base.ComputerStateChanged, Sub(PC, Change) Heard.Add(Change.ToString() & " " & PC.UserLoggedOn)
        AddHandler Base.EngineError, Sub(S, EP, Code) Heard.Add(Code.ToString())
        Base.AddComputer("pupil", New IPEndPoint(IPAddress.Loopback, PortServant.StandardPort), "")
        Return Iface
    End Function

    Private Sub Expect(ByVal Heard As BlockingCollection(Of String), ByVal Text As String)
        Dim Item As String = Nothing
        Do
            Assert.True(Heard.TryTake(Item, 10000), "nothing more heard, waiting for " & Text)
        Loop Until Item = Text
    End Sub

    <Fact>
    Public Sub ServiceAcceptsOneTeacherAndSavesItsConfigOnStop()
        PortServant.StandardPort = 24811
        PortServant.AuthPort = 24812
        PortServant.DiscoveryGroup = "127.0.0.1"
        Dim Service As New HostedService
        IO.File.Delete(Service.ConfigPath)
        Service.StartHosted()
        Dim First As New BlockingCollection(Of String), Second As New BlockingCollection(Of String)
        Dim FirstTeacher As PluginInterface = ConnectTeacher(First)
        Expect(First, "LoggedOn " & Environment.UserName)
        Dim SecondTeacher As PluginInterface = ConnectTeacher(Second)
        Expect(Second, WinsockErrorCodeConstants.AnotherTeacherConnected.ToString())
        SecondTeacher.Destroy()
        FirstTeacher.Destroy()

        Service.StopHosted()
        Dim Saved As New SolbeLio.CommTeaching.Extensions.Config.Config
        Assert.True(Saved.LoadFromFile(Service.ConfigPath))
        Assert.NotNull(Saved.GetConfigPart(SoftPlugin.DefaultName, "Plugins"))
    End Sub

End Class
