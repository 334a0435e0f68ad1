' Stand-in for the update server that MsiUpdater.GetUpdateIsAvailable asks (its real address is not known). It
' listens on 127.0.0.1 and serves the patches in a folder, one file "<installed version>.msp" each:
'   GET /update?version=<v>   answers the patch's address and its MD5 (lower-case hex), one line each, or
'                             nothing when the folder holds no patch for that version;
'   GET /files/<name>         the patch file itself.
'
'     mono UpdateServer.exe [port] [folder]      (port 23003, folder "patches" beside the program)
Imports System.IO
Imports System.Net
Imports System.Text

Public Module UpdateServer

    Public Sub Main(ByVal Args As String())
        Dim Port As Integer = If(Args.Length > 0, CInt(Args(0)), 23003)
        Dim Folder As String = If(Args.Length > 1, Args(1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "patches"))
        Dim Listener As HttpListener = Start(Port, Folder)
        Console.WriteLine("Update server (stand-in) on http://127.0.0.1:" & Port & "/, patches in " & Folder)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>Serves Folder on Port until the listener is stopped.</summary>
    Public Function Start(ByVal Port As Integer, ByVal Folder As String) As HttpListener
        Dim Listener As New HttpListener
        Listener.Prefixes.Add("http://127.0.0.1:" & Port & "/")
        Listener.Start()
        Dim Worker As New Threading.Thread(Sub()
                                               Try
                                                   Do
                                                       Answer(Listener.GetContext(), Port, Folder)
                                                   Loop
                                               Catch ex As Exception When Not Listener.IsListening
                                               End Try
                                           End Sub)
        Worker.IsBackground = True
        Worker.Start()
        Return Listener
    End Function

    Private Sub Answer(ByVal Context As HttpListenerContext, ByVal Port As Integer, ByVal Folder As String)
        Dim Body As Byte() = New Byte() {}
        Dim Url As Uri = Context.Request.Url
        If Url.AbsolutePath = "/update" Then
            Dim Patch As String = Path.GetFileName(Context.Request.QueryString("version") & ".msp")
            If File.Exists(Path.Combine(Folder, Patch)) Then
                Dim Hash As String = BitConverter.ToString(System.Security.Cryptography.MD5.Create().ComputeHash(File.ReadAllBytes(Path.Combine(Folder, Patch)))).Replace("-", "").ToLowerInvariant
                Body = Encoding.UTF8.GetBytes("http://127.0.0.1:" & Port & "/files/" & Uri.EscapeDataString(Patch) & vbLf & Hash & vbLf)
            End If
        ElseIf Url.AbsolutePath.StartsWith("/files/") AndAlso File.Exists(Path.Combine(Folder, Path.GetFileName(Uri.UnescapeDataString(Url.AbsolutePath.Substring(7))))) Then
            Body = File.ReadAllBytes(Path.Combine(Folder, Path.GetFileName(Uri.UnescapeDataString(Url.AbsolutePath.Substring(7)))))
        Else
            Context.Response.StatusCode = 404
        End If
        Console.WriteLine(Context.Request.HttpMethod & " " & Context.Request.RawUrl & ": " & Context.Response.StatusCode & ", " & Body.Length & " bytes")
        Context.Response.ContentLength64 = Body.Length
        Context.Response.OutputStream.Write(Body, 0, Body.Length)
        Context.Response.Close()
    End Sub
End Module
