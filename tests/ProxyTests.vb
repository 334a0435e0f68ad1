Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports SolbeLio.CommTeaching.Plugins.PermissionManagement
Imports SolbeLio.CommTeaching.Proxy
Imports Xunit

''' <summary>
''' The internet sharing's proxy (ProxyEngine handing each browser to an HttpClient) on 127.0.0.1 in
''' front of a small web server of the test; the rights of the address 127.0.0.1 decide what passes.
''' </summary>
Public Class ProxyTests
    Implements IDisposable

    Private ReadOnly Server As New TcpListener(IPAddress.Loopback, 0)
    Private ReadOnly Site As String

    ''' <summary>The web server answers every request with a page naming its path and what was posted; /wort.html holds "Bombe".</summary>
    Public Sub New()
        Server.Start()
        Site = "127.0.0.1:" & CType(Server.LocalEndpoint, IPEndPoint).Port
        Dim Web As New Thread(Sub()
                                  Try
                                      Do
                                          Using S As Socket = Server.AcceptSocket()
                                              Dim Buffer(4095) As Byte
                                              Dim Request As String = Text.Encoding.UTF8.GetString(Buffer, 0, S.Receive(Buffer)), Path As String = Request.Split(" "c)(1)
                                              Dim Body() As Byte = Text.Encoding.UTF8.GetBytes("<html><body>Seite " & Path & If(Path = "/wort.html", " mit Bombe", "") & Request.Substring(Request.IndexOf(vbCrLf & vbCrLf) + 4) & "</body></html>")
                                              S.Send(Text.Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Content-Type: text/html" & vbCrLf & "Content-Length: " & Body.Length & vbCrLf & vbCrLf).Concat(Body).ToArray)
                                          End Using
                                      Loop
                                  Catch
                                  End Try
                              End Sub)
        Web.IsBackground = True
        Web.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Stop()
    End Sub

    Private Shared Function Proxy(ByVal Settings As ProxyServerSettings) As ProxyEngine
        Dim Free As New TcpListener(IPAddress.Loopback, 0)
        Free.Start()
        Settings.HTTPListenPort = CType(Free.LocalEndpoint, IPEndPoint).Port
        Free.Stop()
        Settings.EnableProxy = True
        Return New ProxyEngine(Settings, Nothing)
    End Function

    ''' <summary>
    ''' What a browser set to use the proxy gets for http://Host/Path; KeepOpen leaves its sending side open, as
    ''' browsers do, for an answer that the proxy closes the connection after; Posted is sent as a form's body.
    ''' </summary>
    Private Shared Function Fetch(ByVal Settings As ProxyServerSettings, ByVal Host As String, ByVal Path As String, Optional ByVal KeepOpen As Boolean = False, Optional ByVal Posted As String = Nothing) As String
        Using Browser As New TcpClient("127.0.0.1", Settings.HTTPListenPort)
            Dim Body() As Byte = Text.Encoding.UTF8.GetBytes(If(Posted, ""))
            Dim Request() As Byte = Text.Encoding.ASCII.GetBytes(If(Posted Is Nothing, "GET", "POST") & " http://" & Host & Path & " HTTP/1.1" & vbCrLf & "Host: " & Host & vbCrLf & "Content-Length: " & Body.Length & vbCrLf & vbCrLf).Concat(Body).ToArray
            Browser.ReceiveTimeout = 5000
            Browser.GetStream().Write(Request, 0, Request.Length)
            If Not KeepOpen Then Browser.Client.Shutdown(SocketShutdown.Send)
            Return New IO.StreamReader(Browser.GetStream()).ReadToEnd()
        End Using
    End Function

    <Fact>
    Public Sub ThePupilsRightsDecideWhatPasses()
        Dim Settings As New ProxyServerSettings, Engine As ProxyEngine = Proxy(Settings)
        Try
            ' Any host and port but the forbidden host, word and extension (the set's wire format).
            Engine.AddRight(InternetAccessInfo.FromString("0|0|-1||gesperrt.example|bombe|EXE|", "127.0.0.1"))
            Dim Page As String = Fetch(Settings, Site, "/ok.html")
            Assert.StartsWith("HTTP/1.1 200 OK", Page)
            Assert.EndsWith("<html><body>Seite /ok.html</body></html>", Page)
            ' A form's body passes unchanged, letters beyond ASCII too.
            Assert.EndsWith("<html><body>Seite /form.html Grüße</body></html>", Fetch(Settings, Site, "/form.html", Posted:=" Grüße"))
            For Each Refused As String In New String() {Fetch(Settings, "gesperrt.example", "/"), Fetch(Settings, Site, "/wort.html"), Fetch(Settings, Site, "/setup.exe")}
                Assert.StartsWith("HTTP/1.1 403 Forbidden", Refused)
                Assert.Contains("Seite gesperrt!", Refused)
                Assert.DoesNotContain("Bombe", Refused)
            Next
            ' A port that is no number is refused.
            Assert.StartsWith("HTTP/1.1 400 Bad Request", Fetch(Settings, "127.0.0.1:achtzig", "/", True))

            ' Only the allowed hosts, on any port; then any host, on the standard port only.
            Engine.AddRight(InternetAccessInfo.FromString("-1|0|-1|127.0.0.1||||", "127.0.0.1"))
            Assert.StartsWith("HTTP/1.1 200 OK", Fetch(Settings, Site, "/ok.html"))
            Assert.StartsWith("HTTP/1.1 403 Forbidden", Fetch(Settings, "andere.example", "/"))
            Assert.StartsWith("HTTP/1.1 403 Forbidden", Fetch(Settings, "127.0.0.10", "/"))
            Engine.AddRight(InternetAccessInfo.FromString("0|0|0||||", "127.0.0.1"))
            Assert.StartsWith("HTTP/1.1 403 Forbidden", Fetch(Settings, Site, "/ok.html"))
        Finally
            Engine.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub AnHttpsTunnelPassesThroughTheUpstreamProxy()
        Dim Upstream As New ProxyServerSettings, Settings As New ProxyServerSettings
        Dim First As ProxyEngine = Proxy(Upstream)
        Settings.UseProxy = True
        Settings.HTTPProxyAddress = "127.0.0.1"
        Settings.HTTPPort = Upstream.HTTPListenPort
        Dim Engine As ProxyEngine = Proxy(Settings)
        Try
            Using Browser As New TcpClient("127.0.0.1", Settings.HTTPListenPort)
                Dim Answer(4095) As Byte, Tunnel As NetworkStream = Browser.GetStream()
                Browser.ReceiveTimeout = 5000
                Dim Connect() As Byte = Text.Encoding.ASCII.GetBytes("CONNECT " & Site & " HTTP/1.1" & vbCrLf & "Host: " & Site & vbCrLf & vbCrLf)
                Tunnel.Write(Connect, 0, Connect.Length)
                Assert.StartsWith("HTTP/1.1 200 Connection established", Text.Encoding.ASCII.GetString(Answer, 0, Tunnel.Read(Answer, 0, Answer.Length)))
                ' The tunnel carries the bytes unchanged (here a plain request in place of TLS) until the server closes.
                Dim Request() As Byte = Text.Encoding.ASCII.GetBytes("GET /ok.html HTTP/1.1" & vbCrLf & vbCrLf)
                Tunnel.Write(Request, 0, Request.Length)
                Assert.EndsWith("Seite /ok.html</body></html>", New IO.StreamReader(Tunnel).ReadToEnd())
            End Using
        Finally
            Engine.Dispose()
            First.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' A web server whose answer comes in two reads, the second carrying the start of a further answer after the
    ''' first one's end: both reach the browser whole.
    ''' </summary>
    <Fact>
    Public Sub AnAnswerInSeveralReadsIsPassedOnWithWhatFollowsIt()
        Dim Parts As New TcpListener(IPAddress.Loopback, 0), Follows As String = "HTTP/1.1 200 OK" & vbCrLf & "Content-Length: 2" & vbCrLf & vbCrLf & "ok"
        Parts.Start()
        Dim Web As New Thread(Sub()
                                  Using S As Socket = Parts.AcceptSocket()
                                      Dim Buffer(4095) As Byte
                                      S.Receive(Buffer)
                                      S.Send(Text.Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Content-Length: 100" & vbCrLf & vbCrLf))
                                      Thread.Sleep(300)
                                      S.Send(Text.Encoding.ASCII.GetBytes(New String("x"c, 100) & Follows))
                                  End Using
                              End Sub)
        Web.IsBackground = True
        Web.Start()
        Dim Settings As New ProxyServerSettings, Engine As ProxyEngine = Proxy(Settings)
        Try
            Engine.AddRight(InternetAccessInfo.FromString("0|0|-1||||", "127.0.0.1"))
            Assert.EndsWith(New String("x"c, 100) & Follows, Fetch(Settings, "127.0.0.1:" & CType(Parts.LocalEndpoint, IPEndPoint).Port, "/"))
        Finally
            Engine.Dispose()
            Parts.Stop()
        End Try
    End Sub

End Class
