Imports SolbeLio.CommTeaching.Plugins
Imports SolbeLio.CommTeaching.Plugins.PermissionManagement
Imports System.Threading
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Collections.Specialized
Imports System.Web

Namespace Global.SolbeLio.CommTeaching.Proxy

    ''' <summary>
    ''' Serves one browser connection of the proxy. It reads requests from ClientSocket and checks
    ''' each against MyRights. A request that passes goes to the destination server, or to
    ''' ProxyRelay when UseRelay is set. The answer is copied back chunk by chunk, and text answers
    ''' are searched for forbidden words on the way. HeaderFields and the request-line properties
    ''' are shared state: they are overwritten each time a request or a response is parsed.
    ''' </summary>
    Public NotInheritable Class HttpClient
        Inherits Client

        'Internet access rights of this Client
        Private MyRights As InternetAccessInfo

        'Server that will be used as a Relay
        Private ProxyRelay As IPEndPoint

        'Determines whether the Relay is used or not
        Private UseRelay As Boolean

        'Thread for the Worker Function
        Private WorkerThread As Thread

        'This Query
        Private m_HttpQuery As String = ""

        'The requested Page
        Private m_RequestedPath As String = Nothing

        'List of Header Fiels
        Private m_HeaderFields As StringDictionary = Nothing

        'HTTP Protocol Version
        Private m_HttpVersion As String = ""

        'Requested by HTTP GET
        Private m_HttpRequestType As String = ""

        'Paramter IF Post
        Private m_HttpPost As String = Nothing

        'Is HTTPS or DIRECT-HTTP?
        Private m_Check As Boolean

        'Something sent?
        Private m_AlreadySentSth As Boolean

        'Checks if the TCP connection is HTTP On TLS Proxy Tunneling"
        Private IsHTTPS As Boolean

#Region " Constructor "

        ''' <summary>
        ''' Only stores the relay settings and the rights. Nothing is read from ClientSocket until
        ''' StartHandshake is called.
        ''' </summary>
        Public Sub New(ByVal UseRelay As Boolean, ByVal ProxyRelay As IPEndPoint, ByVal ClientSocket As Socket, ByVal Destroyer As DestroyDelegate, ByVal Rights As InternetAccessInfo)
            MyBase.New(ClientSocket, Destroyer)
            Me.ProxyRelay = ProxyRelay
            Me.UseRelay = UseRelay
            MyRights = Rights
        End Sub

#End Region

#Region " Properties "

        Private Property HeaderFields() As StringDictionary
            Get
                Return m_HeaderFields
            End Get
            Set(ByVal Value As StringDictionary)
                m_HeaderFields = Value
            End Set
        End Property

        Private Property HttpVersion() As String
            Get
                Return m_HttpVersion
            End Get
            Set(ByVal Value As String)
                m_HttpVersion = Value
            End Set
        End Property

        Private Property HttpRequestType() As String
            Get
                Return m_HttpRequestType
            End Get
            Set(ByVal Value As String)
                m_HttpRequestType = Value
            End Set
        End Property

        Public Property RequestedPath() As String
            Get
                Return m_RequestedPath
            End Get
            Set(ByVal Value As String)
                m_RequestedPath = Value
            End Set
        End Property

        ''' <summary>
        ''' The setter refuses Nothing, so the receive loop can always append to and measure this
        ''' buffer. SendCurrentRequest clears the backing field directly instead of going through
        ''' here.
        ''' </summary>
        Private Property HttpQuery() As String
            Get
                Return m_HttpQuery
            End Get
            Set(ByVal Value As String)
                If Value Is Nothing Then
                    Throw New ArgumentNullException
                End If
                m_HttpQuery = Value
            End Set
        End Property

#End Region

#Region " Methods "

        ''' <summary>
        ''' Runs the receive loop on a background thread, so the caller returns at once and an open
        ''' connection does not keep the process alive.
        ''' </summary>
        Public Overrides Sub StartHandshake()
            WorkerThread = New Thread(AddressOf WorkerThreadProc)
            WorkerThread.IsBackground = True
            WorkerThread.Start()
        End Sub


#Region " WorkerThread "
        ''' <summary>
        ''' Appends client bytes to HttpQuery until GetFirstQueryInStringLength reports a complete
        ''' first request. It then processes and sends that request and reads the answer. For
        ''' CONNECT it hands over to StartRelay. The loop ends when ClientSocket is Nothing, the
        ''' client stays silent, a read fails or returns nothing, or a forwarded chunk fails.
        ''' </summary>
        Private Sub WorkerThreadProc()
            Dim MaximumPacketLength As Integer
            Dim Ret As Integer
            While True
                If ClientSocket Is Nothing Then
                    Exit While
                End If
                Try
                    ' Poll takes microseconds, so 10000000 means a client idle for ten seconds is
                    ' disposed.
                    If Not ClientSocket.Poll(10000000, SelectMode.SelectRead) Then
                        Dispose()
                        Exit While
                    End If
                    Ret = ClientSocket.Receive(Buffer, 0, Buffer.Length, 0)
                Catch
                    ' Any receive error is handled like a closed connection by the check below.
                    Ret = -1
                End Try

                If Ret <= 0 Then
                    Dispose()
                    Exit While
                End If

                ' ISO-8859-1 gives each byte one character and back, so a request's body is sent on unchanged.
                HttpQuery += System.Text.Encoding.GetEncoding(28591).GetString(Buffer, 0, Ret)
                ' This is 0 while the header block is still incomplete, so the request is not
                ' handled yet.
                MaximumPacketLength = GetFirstQueryInStringLength(HttpQuery)

                ' Suppose the blank line ending the headers starts at index 96 and Content-Length
                ' is 20. The request is complete at 96 + 4 + 20 = 120 characters, so nothing
                ' happens until HttpQuery holds at least 120.
                If (HttpQuery.Length >= MaximumPacketLength) AndAlso MaximumPacketLength > 0 Then
                    ' The flag is reset for each request, so a block found in this answer sends a
                    ' full 403 response rather than an appended page.
                    m_AlreadySentSth = False
                    ' False means ProcessQuery refused the request or could not connect, and it
                    ' has already answered the browser.
                    If ProcessQuery(HttpQuery) Then
                        SendCurrentRequest()
                        'See if it is HTTP on TLS (HTTPS)
                        If Not IsHTTPS Then
                            Try
                                ' Blocks until the first chunk of the server's answer arrives.
                                Ret = DestinationSocket.Receive(RemoteBuffer, 0, RemoteBuffer.Length, 0)
                            Catch e As Exception
                                CloseRemote()
                            End Try

                            If Ret > 0 Then
                                ' ASCII is used only to find the end of the header block and the
                                ' length fields. The bytes themselves are forwarded unchanged by
                                ' SendCurrentData.
                                Dim CurrentResponse As String = System.Text.Encoding.ASCII.GetString(RemoteBuffer, 0, Ret)
                                ' Besides the answer's total length, this call parses the response
                                ' into HeaderFields, replacing the request's fields.
                                ' SendCurrentData later reads the charset from there.
                                Dim RemoteMaximumPacketLength As Integer = GetFirstQueryInStringLength(CurrentResponse)
                                ' This counts the bytes of the current answer that have been read
                                ' and forwarded so far.
                                Dim CurrentLength As Integer = Ret

                                Try
                                    ' SendCurrentData throws when the page is blocked. The
                                    ' connection is then disposed and the loop ends.
                                    SendCurrentData(Ret)
                                Catch
                                    Dispose()
                                    Exit While
                                End Try

                                Do
                                    ' Reading goes on while the answer is shorter than its known
                                    ' length, or while that length is still unknown (0). With an
                                    ' unknown length, only a close or an error ends the loop.
                                    While (CurrentLength < RemoteMaximumPacketLength) OrElse (RemoteMaximumPacketLength = 0)
                                        Try
                                            Ret = DestinationSocket.Receive(RemoteBuffer, 0, RemoteBuffer.Length, 0)
                                        Catch
                                            ' A failed read ends this answer: the server side is
                                            ' closed and the inner loop is left.
                                            CloseRemote()
                                            If Ret > 0 Then
                                                Try
                                                    SendCurrentData(Ret)
                                                Catch
                                                    Dispose()
                                                    Exit Sub
                                                End Try
                                            End If
                                            Exit While
                                        End Try

                                        ' A zero-byte read means the server closed the connection,
                                        ' so the answer is over.
                                        If Ret = 0 Then
                                            CloseRemote()
                                            Exit While
                                        End If

                                        CurrentLength += Ret

                                        ' While the length is unknown, the decoded text keeps
                                        ' growing so that a header block split across chunks can
                                        ' still be measured.
                                        If RemoteMaximumPacketLength = 0 Then
                                            CurrentResponse += System.Text.Encoding.ASCII.GetString(RemoteBuffer, 0, Ret)
                                            RemoteMaximumPacketLength = GetFirstQueryInStringLength(CurrentResponse)
                                        End If

                                        Try
                                            SendCurrentData(Ret)
                                        Catch
                                            Dispose()
                                            Exit Sub
                                        End Try
                                    End While

                                    ' The last read ran past this answer's end, so the surplus is
                                    ' the start of a following answer on the same connection.
                                    ' Example: length 500, 700 bytes counted, last read 300. Then
                                    ' 200 surplus bytes start at offset 100 of RemoteBuffer and
                                    ' become the next answer to measure. Those bytes were already
                                    ' forwarded with the whole chunk.
                                    If (RemoteMaximumPacketLength < CurrentLength) AndAlso RemoteMaximumPacketLength <> 0 Then
                                        CurrentResponse = System.Text.Encoding.ASCII.GetString(RemoteBuffer, Ret - (CurrentLength - RemoteMaximumPacketLength), CurrentLength - RemoteMaximumPacketLength)
                                        CurrentLength = CurrentResponse.Length
                                        RemoteMaximumPacketLength = 0
                                    Else
                                        ' The answer ended exactly, or ended by a close with no
                                        ' known length.
                                        Exit Do
                                    End If
                                Loop
                            Else
                                ' The first read gave no data, so the server side is closed.
                                CloseRemote()
                            End If
                        Else
                            Ret = 1
                            ' For a CONNECT, after the 200 reply (or the relay's own reply), the
                            ' byte streams are handed to StartRelay instead of being parsed as
                            ' HTTP.
                            StartRelay()
                        End If
                    Else
                        ' SendForbiddenRequest and the error path already answered the client;
                        ' this only drops the server side.
                        CloseRemote()
                    End If

                    ' Keeps any characters beyond the handled request. Example: buffer 150,
                    ' request 120, so the last 30 characters stay for the next round.
                    If HttpQuery.Length > MaximumPacketLength Then
                        HttpQuery = HttpQuery.Substring(MaximumPacketLength)
                    Else
                        HttpQuery = ""
                    End If
                End If
            End While
        End Sub

        ''' <summary>
        ''' Compares the text with the length of its first message. Text without a header end gives
        ''' 0, so even an empty string counts as valid here.
        ''' </summary>
        Private Function IsValidQuery(ByVal Query As String) As Boolean
            Return Query.Length >= GetFirstQueryInStringLength(Query)
        End Function

        ''' <summary>
        ''' Returns the character length of the first complete HTTP message in the text, or 0 while
        ''' it cannot yet be told. It serves both requests and responses, and it replaces
        ''' HeaderFields and the request-line properties with what it parses.
        ''' </summary>
        Private Function GetFirstQueryInStringLength(ByVal QueryString As String) As Integer
            ' The blank line that separates the header block from the body.
            Dim Delimiter As String = ControlChars.CrLf + ControlChars.CrLf
            Dim StartIndex As Integer
            Dim ContentLength As Integer
            StartIndex = QueryString.IndexOf(Delimiter)

            If StartIndex = -1 Then
                Return 0
            Else
                ' StringDictionary keys are case-insensitive, so a header written as
                ' "content-length" is found by the lookups below.
                Me.HeaderFields = ParseQuery(QueryString)
                If HeaderFields.ContainsKey("Content-Length") Then
                    Try
                        ' The number is parsed invariantly. A value that is not a number, or that
                        ' overflows Integer, makes the message count as incomplete.
                        ContentLength = Integer.Parse(HeaderFields.Item("Content-Length").ToString, System.Globalization.NumberFormatInfo.InvariantInfo)
                        ' The 4 covers the CR LF CR LF itself. Example: header end at index 200
                        ' and Content-Length 1000 give 1204.
                        Return StartIndex + 4 + ContentLength
                    Catch
                        Return 0
                    End Try
                ElseIf HeaderFields.ContainsKey("Transfer-Encoding") AndAlso HeaderFields.Item("Transfer-Encoding") <> "identity" Then
                    ' For a transfer encoding other than identity, the message counts as complete
                    ' only once the text ends with a blank line. The last one found is taken as
                    ' the end, as after a final "0" chunk.
                    StartIndex = QueryString.LastIndexOf(Delimiter)
                    If StartIndex = -1 OrElse Not QueryString.EndsWith(Delimiter) Then
                        Return 0
                    Else
                        Return StartIndex + 4
                    End If
                ElseIf HeaderFields.ContainsKey("Content-Type") Then
                    ' A Content-Type without Content-Length makes the code wait for a second blank
                    ' line after the header block.
                    StartIndex = QueryString.IndexOf(Delimiter, StartIndex + 1)
                    If StartIndex = -1 Then
                        Return 0
                    Else
                        Return StartIndex + 4
                    End If
                Else
                    ' Without any body indicator, the message is the header block alone.
                    Return StartIndex + 4
                End If
            End If
        End Function

        ''' <summary>
        ''' Shutdown and Close each sit in their own Try, so a failing shutdown, such as on a socket
        ''' that never connected, still leads to Close. The field is not set to Nothing.
        ''' </summary>
        Private Sub CloseRemote()

            If DestinationSocket Is Nothing Then Return

            Try
                Me.DestinationSocket.Shutdown(SocketShutdown.Both)
            Catch
            End Try

            Try
                Me.DestinationSocket.Close()
            Catch
            End Try
        End Sub

        'Proccess an HttpRequest
        Private Function ProcessQuery(ByVal Query As String) As Boolean
            ' Checks run in this order: Host header present, port, forbidden hosts, allowed hosts,
            ' forbidden extensions, then name resolution and connect. The first failure answers
            ' the browser and returns False. Only a request that passes all of them gets a
            ' connected DestinationSocket.
            Dim CurrentDomain As String
            Dim host As String
            Dim path As String
            Dim port As Integer
            Dim IsDefaultPort As Boolean
            Dim addresses As IPHostEntry
            Dim dest As IPEndPoint
            Dim e As Exception
            Dim i As Integer
            Dim p As Integer
            Dim Ext As String

            Me.HeaderFields = ParseQuery(Query)
            ' A request without a Host header gets a 400 answer.
            If Me.HeaderFields Is Nothing OrElse Not Me.HeaderFields.ContainsKey("Host") Then
                Me.SendBadRequest("<b>Ungültige Anfrage.</b> Wiederholen Sie Ihren Versuch.")
                Return False
            End If

            ' With word filtering active, these headers are removed before the request is rebuilt,
            ' so the server is not asked for a compressed body or a chosen charset.
            ' SendCurrentData can then decode the text it searches.
            If MyRights.ForbiddenWords.Length > 0 Then
                If Me.HeaderFields.ContainsKey("Accept-Encoding") Then
                    Me.HeaderFields.Remove("Accept-Encoding")
                End If

                If Me.HeaderFields.ContainsKey("Accept-Charset") Then
                    Me.HeaderFields.Remove("Accept-Charset")
                End If
            End If

            'Detect host and port
            If Me.HttpRequestType.ToUpper.Equals("CONNECT") Then
                ' A CONNECT names its target as host:port in the request line, not in the Host
                ' header.
                i = Me.RequestedPath.IndexOf(":")
                If i >= 0 Then
                    host = Me.RequestedPath.Substring(0, i)
                    If Me.RequestedPath.Length > i + 1 Then
                        If Not Integer.TryParse(Me.RequestedPath.Substring(i + 1), System.Globalization.NumberStyles.Integer, System.Globalization.NumberFormatInfo.InvariantInfo, port) Then
                            Me.SendBadRequest("<b>Ungültige Anfrage.</b> Wiederholen Sie Ihren Versuch.")
                            Return False
                        End If
                    Else
                        ' A target such as "example.com:" with an empty port falls back to 443.
                        port = 443
                    End If
                Else
                    host = Me.RequestedPath
                    port = 443
                End If
                ' For CONNECT, only port 443 counts as default.
                IsDefaultPort = (port = 443)
            Else
                ' i > 0 requires text before the colon. A Host value that starts with a colon is
                ' taken whole as the host name with port 80.
                i = Me.HeaderFields.Item("Host").ToString.IndexOf(":")
                If i > 0 Then
                    host = Me.HeaderFields.Item("Host").ToString.Substring(0, i)
                    ' A port that is not a number, for example "example.com:abc", gets a 400
                    ' answer.
                    If Not Integer.TryParse(Me.HeaderFields.Item("Host").ToString.Substring(i + 1), System.Globalization.NumberStyles.Integer, System.Globalization.NumberFormatInfo.InvariantInfo, port) Then
                        Me.SendBadRequest("<b>Ungültige Anfrage.</b> Wiederholen Sie Ihren Versuch.")
                        Return False
                    End If
                Else
                    host = Me.HeaderFields.Item("Host").ToString
                    port = 80
                End If
                If Me.HttpRequestType.ToUpper.Equals("POST") Then
                    ' The body after the header block is kept so that RebuildQuery can append it
                    ' after the rewritten headers. The header end is certain to exist, because
                    ' GetFirstQueryInStringLength required it.
                    p = Query.IndexOf(ControlChars.CrLf + ControlChars.CrLf)
                    Me.m_HttpPost = Query.Substring(p + 4)
                End If
                IsDefaultPort = (port = 80)
            End If

            'Access to Other Ports not allowed unless evoked
            If Not IsDefaultPort AndAlso Not Me.MyRights.CanAccessAllPorts Then
                Me.SendForbiddenRequest()
                Return False
            End If

            'Check Host Permission
            Dim allowedhost As String
            Dim permitted As Boolean
            For Each CurrentDomain In MyRights.ForbiddenHosts
                If CurrentDomain.Length > 0 Then
                    If Regex.Match(" " + host.ToLower() + " ", "\W" + CurrentDomain.ToLower() + "\W").Success Then
                        Me.SendForbiddenRequest()
                        Return False
                    End If
                End If
            Next

            ' Without AllowExtra, only the listed hosts are allowed. permitted starts False, so an
            ' empty or all-blank AllowedHosts list refuses every host.
            If Not MyRights.AllowExtra Then
                For Each allowedhost In MyRights.AllowedHosts
                    If allowedhost.Length > 0 Then
                        ' The host is the allowed name or lies under it, never one that merely contains it.
                        If host.ToLower() = allowedhost.ToLower() OrElse host.ToLower().EndsWith("." & allowedhost.ToLower()) Then
                            permitted = True
                            Exit For
                        End If
                    End If
                Next
                If Not permitted Then
                    Me.SendForbiddenRequest()
                    Return False
                End If
            End If

            'Forbidden extension
            If MyRights.ForbiddenExtensions.Length > 0 Then
                ' The query string is cut off first. "/files/a.exe?x=1" gives the path
                ' "/files/a.exe" and the extension ".exe".
                i = Me.RequestedPath.IndexOf("?")
                If i > 0 Then
                    path = Me.RequestedPath.Substring(0, i)
                Else
                    path = Me.RequestedPath
                End If
                ' The extension is everything from the last dot, even if a slash follows. For
                ' CONNECT the path is host:port, so text such as ".com:443" is what gets tested.
                i = path.LastIndexOf(".")
                If i > 0 Then
                    Ext = path.Substring(i)
                    For p = 0 To MyRights.ForbiddenExtensions.Length - 1
                        ' Each entry is matched as a substring of the extension, ignoring case. An
                        ' entry "ex" therefore also blocks ".exe".
                        If Ext.ToLower().IndexOf(MyRights.ForbiddenExtensions(p).ToLower()) > -1 Then
                            SendForbiddenRequest()
                            Return False
                        End If
                    Next
                End If
            End If

            'Resolve Host
            Try
                ' In direct mode the first address of the resolved name is used. In relay mode
                ' every request goes to ProxyRelay, whatever host it names.
                If Not UseRelay Then
                    addresses = Dns.GetHostByName(host)
                    dest = New IPEndPoint(addresses.AddressList(0), port)
                Else
                    dest = Me.ProxyRelay
                End If

                'Connect to destination Server
                If Not DestinationSocket Is Nothing AndAlso DestinationSocket.Connected Then
                    If UseRelay Then
                        Return True
                    End If
                End If
                DestinationSocket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
                'Set Keep Alive
                If HeaderFields.ContainsKey("Proxy-Connection") AndAlso HeaderFields.Item("Proxy-Connection").ToLower.Equals("keep-alive") Then
                    DestinationSocket.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.KeepAlive, 1)
                End If
                ' NoDelay makes small writes, such as a short request, go out at once instead of
                ' being batched.
                DestinationSocket.SetSocketOption(SocketOptionLevel.Tcp, SocketOptionName.NoDelay, 1)
                DestinationSocket.Connect(dest)
                Return True
            Catch e
                ' Only a relay failure gets an explanatory page. A failed lookup or connect in
                ' direct mode gets a 400 answer with no body.
                If UseRelay Then
                    SendBadRequest("<b>Verbindung zum Proxy- Server konnte nicht hergestellt werden.</b> Bitte wenden Sie sich an Ihren Administrator.")
                Else
                    SendBadRequest("")
                End If
                Return False
            End Try
        End Function

        Private Function ParseQuery(ByVal Query As String) As StringDictionary
            Dim ReturnValue As New StringDictionary
            Dim i As Integer
            i = Query.IndexOf(ControlChars.CrLf + ControlChars.CrLf)
            If i > -1 Then
                Query = Query.Substring(0, i)
            End If
            Dim Pairs As String() = Regex.Split(Query, ControlChars.CrLf)
            If Pairs.Length > 0 Then
                ' A first line with no space becomes the whole path. Type and version keep their
                ' earlier values, because they are not reset.
                i = Pairs(0).IndexOf(" "c)
                If i > 0 Then
                    Me.HttpRequestType = Pairs(0).Substring(0, i)
                    Pairs(0) = Pairs(0).Substring(i).Trim()
                End If
                i = Pairs(0).LastIndexOf(" "c)
                If i > 0 Then
                    Me.HttpVersion = Pairs(0).Substring(i).Trim()
                    Me.RequestedPath = Pairs(0).Substring(0, i)
                Else
                    Me.RequestedPath = Pairs(0)
                End If

                If Me.RequestedPath.Length >= 7 AndAlso Me.RequestedPath.Substring(0, 7).ToLower().Equals("http://") Then
                    i = Me.RequestedPath.IndexOf("/"c, 7)
                    If i = -1 Then
                        Me.RequestedPath = "/"
                    Else
                        Me.RequestedPath = Me.RequestedPath.Substring(i)
                    End If
                End If
            End If
            For i = 1 To Pairs.Length - 1
                If Pairs(i) = "" Then Exit For
                Dim p As Integer = Pairs(i).IndexOf(":")
                ' The colon must have text before it and at least one character after it, so a
                ' line such as "X-Empty:" is skipped.
                If p > 0 AndAlso p < Pairs(i).Length - 1 Then
                    Try
                        ' StringDictionary.Add throws on a repeated key. The exception is
                        ' swallowed, so the first occurrence of a repeated header is the one kept.
                        ReturnValue.Add(Pairs(i).Substring(0, p), Pairs(i).Substring(p + 1).Trim())
                    Catch
                    End Try
                End If
            Next

            Return ReturnValue
        End Function

        ''' <summary>
        ''' Answers 400 with "Connection: close". A non-empty Msg is HTML-encoded into a small page.
        ''' The send is asynchronous, and OnErrorSent disposes the connection once it completes.
        ''' </summary>
        Private Sub SendBadRequest(ByVal Msg As String)
            Dim ResponseString As String = "HTTP/1.1 400 Bad Request" + ControlChars.CrLf + "Connection: close" + ControlChars.CrLf
            If Msg <> "" Then
                ResponseString += "Content-Type: text/html" + ControlChars.CrLf + ControlChars.CrLf + "<html><head><title>400 Bad Request</title></head><body>" + "<div align=""center""><table border=""0"" cellspacing=""3"" cellpadding=""3"" bgcolor=""#C0C0C0""><tr><td><table border=""0"" width=""500"" cellspacing=""3"" cellpadding=""3""><tr>" + "<td bgcolor=""#B2B2B2""><p align=""center""><strong><font size=""2"" face=""Arial"">400 Fehlerhafte Anfrage</font></strong></p></td></tr><tr><td bgcolor=""#D1D1D1"">" + _
                HttpUtility.HtmlEncode(Msg) + "</td></tr></table></center></td></tr></table></div></body></html>"
            End If
            Try
                ' Every character is ASCII, so the string length equals the byte count passed to
                ' BeginSend.
                ClientSocket.BeginSend(System.Text.Encoding.ASCII.GetBytes(ResponseString), 0, ResponseString.Length, SocketFlags.None, AddressOf OnErrorSent, ClientSocket)
            Catch e As Exception
                ' If the send cannot even be started, the connection is disposed at once.
                Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Blocks the page in one of two ways. If nothing of the answer has reached the browser
        ''' yet, it sends a complete 403 response. Otherwise the status line and part of the page
        ''' have already gone out, so only HTML can follow: it closes the current document and
        ''' appends the notice. Both paths send synchronously and then dispose.
        ''' </summary>
        Private Sub SendForbiddenRequest()
            Dim ResponseString As String
            If Not m_AlreadySentSth Then
                ResponseString = "HTTP/1.1 403 Forbidden" + ControlChars.CrLf + "Connection: close" + ControlChars.CrLf + "Content-Type: text/html" + ControlChars.CrLf + ControlChars.CrLf _
                                    + "<html><head><title>403 Verboten</title><script language=""javascript"">function Refr(){document.open();document.write(""<html><head><title>400 Bad Request<\/title><\/head><body>" + _
                                    "<div align=\""center\""><table border=\""0\"" cellspacing=\""3\"" cellpadding=\""3\"" bgcolor=\""#C0C0C0\"">" + _
                                    "<tr><td><table border=\""0\"" width=\""500\"" cellspacing=\""3\"" cellpadding=\""3\"">" + _
                                    "<tr><td bgcolor=\""#B2B2B2\""><p align=\""center\""><strong><font size=\""2\"" face=\""Arial\"">400 Bad Request<\/font><\/strong><\/p><\/td><\/tr>" + _
                                    "<tr><td bgcolor=\""#D1D1D1\""><font size=\""2\"" face=\""Arial\"">Die Seite wurde Ihnen gesperrt!<br><br> Seite gesperrt!<\/font><\/td><\/tr><\/table><\/td><\/tr><\/table><\/div><\/body>" + _
                                    "<\/html>"");document.close();}</script><meta http-equiv=""refresh"" content=""0;URL=javascript:Refr()""></head><body>" + _
                                    "<div align=""center""><table border=""0"" cellspacing=""3"" cellpadding=""3"" bgcolor=""#C0C0C0"">" + _
                                    "    <tr>      <td><table border=""0"" width=""500"" cellspacing=""3"" cellpadding=""3"">" + _
                                    "<tr><td bgcolor=""#B2B2B2"">" + _
                                    "<p align=""center""><strong><font size=""2"" face=""Arial"">400                    Bad Request</font></strong></p>" + _
                                    "</td></tr>" + _
                                    "<tr><td bgcolor=""#D1D1D1"">" + _
                                    "<font size=""2"" face=""Arial""> Die Seite wurde Ihnen gesperrt!<br><br>Seite gesperrt!</font>" + _
                                    "</td></tr></table></td></tr></table></div></body></html>"
                Try
                    ' A blocking send ensures the page is written before Dispose closes the
                    ' socket; send errors are ignored.
                    ClientSocket.Send(System.Text.Encoding.ASCII.GetBytes(ResponseString), 0, ResponseString.Length, SocketFlags.None)
                Catch
                End Try
                Dispose()
            Else
                ' The leading closing tags end the page already partly shown before the notice is
                ' appended.
                ResponseString = "</body></html>" + _
                                 "<html><head><title>403 Forbidden</title><script language=""javascript"">" + _
                                    "function Refr()" + _
                                    "{" + _
                                    "document.open();" + _
                                    "document.write(""<html><head><title>400 Bad Request<\/title><\/head><body>" + _
                                    "<div align=\""center\""><table border=\""0\"" cellspacing=\""3\"" cellpadding=\""3\"" bgcolor=\""#C0C0C0\"">" + _
                                    "<tr><td><table border=\""0\"" width=\""500\"" cellspacing=\""3\"" cellpadding=\""3\"">" + _
                                    "<tr><td bgcolor=\""#B2B2B2\""><p align=\""center\""><strong><font size=\""2\"" face=\""Arial\"">400 Bad Request<\/font><\/strong><\/p><\/td><\/tr>" + _
                                    "<tr><td bgcolor=\""#D1D1D1\""><font size=\""2\"" face=\""Arial\"">Die Seite wurde Ihnen gesperrt!<br><br> Seite gesperrt!<\/font><\/td><\/tr><\/table><\/td><\/tr><\/table><\/div><\/body>" + _
                                    "<\/html>"");document.close();}</script><meta http-equiv=""refresh"" content=""0;URL=javascript:Refr()""></head><body>" + _
                                    "<div align=""center""><table border=""0"" cellspacing=""3"" cellpadding=""3"" bgcolor=""#C0C0C0"">" + _
                                    "    <tr>      <td><table border=""0"" width=""500"" cellspacing=""3"" cellpadding=""3"">" + _
                                    "<tr><td bgcolor=""#B2B2B2"">" + _
                                    "<p align=""center""><strong><font size=""2"" face=""Arial"">400                    Bad Request</font></strong></p>" + _
                                    "</td></tr>" + _
                                    "<tr><td bgcolor=""#D1D1D1"">" + _
                                    "<font size=""2"" face=""Arial""> Die Seite wurde Ihnen gesperrt!<br><br>Seite gesperrt!</font>" + _
                                    "</td></tr></table></td></tr></table></div></body></html>"
                Try
                    ClientSocket.Send(System.Text.Encoding.ASCII.GetBytes(ResponseString), 0, ResponseString.Length, SocketFlags.None)
                Catch
                End Try
                Dispose()
            End If
        End Sub

        ''' <summary>
        ''' Rebuilds the request line from the parsed parts and then the headers, leaving out every
        ''' "proxy-" header. StringDictionary keeps keys in lower case, so names are title-cased
        ''' again, for example "content-type" becomes "Content-Type". A stored POST body follows the
        ''' blank line.
        ''' </summary>
        Private Function RebuildQuery() As String
            Dim ReturnValue As String
            Dim CurrentKey As String
            ReturnValue = HttpRequestType + " " + RequestedPath + " " + HttpVersion + ControlChars.CrLf
            If Not Me.HeaderFields Is Nothing Then
                For Each CurrentKey In Me.HeaderFields.Keys
                    ' Keys are stored in lower case, so this lower-case prefix test catches
                    ' "Proxy-Connection" as sent by the browser.
                    If CurrentKey.Length < 6 OrElse Not CurrentKey.Substring(0, 6).Equals("proxy-") Then
                        ReturnValue += System.Globalization.CultureInfo.InvariantCulture.TextInfo.ToTitleCase(CurrentKey) + ": " + Me.HeaderFields.Item(CurrentKey).ToString() + ControlChars.CrLf
                    End If
                Next
                ReturnValue += ControlChars.CrLf
                If Not Me.m_HttpPost Is Nothing Then
                    ReturnValue = ReturnValue + Me.m_HttpPost
                End If
            End If

            Return ReturnValue
        End Function

        Public Overrides Function ToString() As String
            Return ToString(False)
        End Function

        Public Overloads Function ToString(ByVal WithUrl As Boolean) As String
            Try
                ' Before the destination is connected, only the client address is shown.
                If (DestinationSocket Is Nothing) OrElse (DestinationSocket.RemoteEndPoint Is Nothing) Then
                    ToString = "Incoming HTTP connection from " + DirectCast(ClientSocket.RemoteEndPoint, IPEndPoint).Address.ToString
                Else
                    ToString = "HTTP connection from " + DirectCast(ClientSocket.RemoteEndPoint, IPEndPoint).Address.ToString _
                             + " to " + DirectCast(DestinationSocket.RemoteEndPoint, IPEndPoint).Address.ToString _
                             + " on port " + DirectCast(DestinationSocket.RemoteEndPoint, IPEndPoint).Port.ToString
                End If
                ' HeaderFields may hold a parsed response by now, in which case no Host key is
                ' found and no URL is added.
                If (Not m_HeaderFields Is Nothing) AndAlso m_HeaderFields.ContainsKey("Host") AndAlso (Not m_RequestedPath Is Nothing) Then
                    ToString += (ControlChars.CrLf + " requested URL: http://" + m_HeaderFields.Item("Host") + m_RequestedPath)
                End If
            Catch
                Return "HTTP Connection"
            End Try
        End Function

        ''' <summary>
        ''' Completes the asynchronous 400 send, ignores any error from it, and then always disposes
        ''' the connection.
        ''' </summary>
        Private Sub OnErrorSent(ByVal ar As IAsyncResult)
            Try
                If Not Me.ClientSocket Is Nothing Then
                    Me.ClientSocket.EndSend(ar)
                End If
            Catch
            End Try
            Me.Dispose()
        End Sub
#End Region

        ''' <summary>
        ''' Forwards Ret bytes of RemoteBuffer to the browser, first searching them for forbidden
        ''' words when any are configured. A chunk that starts with "HTTP" begins a new answer and
        ''' decides m_Check from its Content-Type. Any other chunk keeps the decision made for its
        ''' answer's headers.
        ''' </summary>
        Private Sub SendCurrentData(ByVal Ret As Integer)
            Dim i As Integer
            Dim s As String
            Dim Lines As String()
            Dim contenttype As String
            Dim msgtype As String
            Dim hmmm As Integer
            If MyRights.ForbiddenWords.Length <= 0 Then
                m_Check = False
            ElseIf RemoteBuffer(0) = Asc("H"c) AndAlso RemoteBuffer(1) = Asc("T"c) AndAlso RemoteBuffer(2) = Asc("T"c) AndAlso RemoteBuffer(3) = Asc("P"c) Then
                m_Check = True
                ' The loop looks for the bytes 13 10 13 10 (CR LF CR LF) to find the end of the
                ' response headers.
                For i = 4 To RemoteBuffer.Length - 5
                    If RemoteBuffer(i) = 13 AndAlso RemoteBuffer(i + 1) = 10 AndAlso RemoteBuffer(i + 2) = 13 AndAlso RemoteBuffer(i + 3) = 10 Then
                        s = System.Text.Encoding.ASCII.GetString(RemoteBuffer, 0, i + 4)
                        Lines = Split(s, ControlChars.CrLf)
                        For Each ss As String In Lines
                            If ss.ToLower.StartsWith("content-type:") Then
                                ' Substring(14) skips "content-type:" and one space.
                                ' "Content-Type: text/html; charset=utf-8" gives "text/html;
                                ' charset=utf-8" and the main type "text".
                                contenttype = ss.Substring(14).ToLower.Trim
                                hmmm = contenttype.IndexOf("/")
                                If hmmm > -1 Then
                                    msgtype = contenttype.Substring(0, hmmm)
                                Else
                                    msgtype = contenttype
                                End If
                                ' Non-text answers such as image/png, and exactly "text/css", are
                                ' forwarded without a word search.
                                If msgtype <> "text" OrElse contenttype = "text/css" Then
                                    m_Check = False
                                    Exit For
                                End If
                            End If
                        Next
                        ' Only the first header block in the buffer is examined.
                        Exit For
                    End If
                Next
            End If
            If m_Check Then
                Dim c As System.Text.Encoding = System.Text.Encoding.ASCII
                ' HeaderFields holds the response headers here, as left by
                ' GetFirstQueryInStringLength. "text/html; charset=utf-8" gives "utf-8". Without
                ' "charset=", the text from index 7 of the value is tried as a name, and ASCII is
                ' used if GetEncoding rejects it.
                If HeaderFields.ContainsKey("Content-Type") Then
                    Try
                        Dim encod As String = HeaderFields.Item("Content-Type")
                        Dim hmm As String = encod.Substring(encod.IndexOf("charset=") + 8)
                        c = System.Text.Encoding.GetEncoding(hmm)
                    Catch
                        c = System.Text.Encoding.ASCII
                    End Try
                End If
                Dim mystring As String = c.GetString(RemoteBuffer, 0, Ret)
                ' The header block is cut off, so header names and values are not searched; the
                ' blank line itself stays.
                Dim idx As Integer = mystring.IndexOf(ControlChars.CrLf + ControlChars.CrLf)
                If idx > -1 Then
                    mystring = mystring.Substring(idx)
                End If
                ' Tags are removed, so words inside markup or attributes do not match. Singleline
                ' lets one tag span several lines.
                mystring = Regex.Replace(mystring, "<[^>]*>", "", RegexOptions.Compiled Or RegexOptions.Singleline)
                ' The words are joined into one alternation and matched ignoring case. Each entry
                ' is therefore regular-expression text.
                If Regex.IsMatch(mystring, String.Join("|", MyRights.ForbiddenWords), RegexOptions.IgnoreCase Or RegexOptions.CultureInvariant) Then
                    Me.SendForbiddenRequest()
                    ' The page is blocked: nothing more of it goes to the browser.
                    Throw New IO.IOException("Seite gesperrt")
                End If
            End If

            ' The raw bytes are forwarded, not the decoded text, so the browser receives exactly
            ' what the server sent.
            ClientSocket.Send(RemoteBuffer, 0, Ret, SocketFlags.None)
            ' From now on, a block can only append to the page, as SendForbiddenRequest does in
            ' its second branch.
            m_AlreadySentSth = True
        End Sub

        ''' <summary>
        ''' In relay mode the buffered request goes out unchanged, absolute URI and proxy headers
        ''' included. In direct mode a CONNECT is answered here with 200, and any other request is
        ''' rebuilt by RebuildQuery. The IsHTTPS value set here tells WorkerThreadProc whether to
        ''' read an HTTP answer or call StartRelay.
        ''' </summary>
        Private Sub SendCurrentRequest()
            If Me.UseRelay Then
                ' The upstream proxy answers a CONNECT itself; then the tunnel is relayed.
                IsHTTPS = HttpRequestType.ToUpper.Equals("CONNECT")
                ' ISO-8859-1 maps each character to one byte, so HttpQuery.Length is the byte
                ' count.
                DestinationSocket.Send(System.Text.Encoding.GetEncoding(28591).GetBytes(HttpQuery), 0, HttpQuery.Length, SocketFlags.None)
            Else
                Dim Ret As Integer
                Dim currentstr As String
                'CONNECT www.gmx.de:443 HTTP/1.1
                If HttpRequestType.ToUpper.Equals("CONNECT") Then
                    IsHTTPS = True
                    ' The status line repeats the client's own HTTP version, for example "HTTP/1.1
                    ' 200 Connection established".
                    currentstr = HttpVersion + " 200 Connection established" + ControlChars.CrLf _
                                + "Proxy-Agent: LorroNia Proxy Server" + ControlChars.CrLf + ControlChars.CrLf
                    Ret = ClientSocket.Send(System.Text.Encoding.ASCII.GetBytes(currentstr), 0, currentstr.Length, SocketFlags.None)
                Else
                    IsHTTPS = False
                    currentstr = Me.RebuildQuery()
                    ' The rebuilt text is encoded as ISO-8859-1, matching how the request was
                    ' decoded, so body bytes go out unchanged.
                    Ret = DestinationSocket.Send(System.Text.Encoding.GetEncoding(28591).GetBytes(currentstr), 0, currentstr.Length, SocketFlags.None)
                End If

                ' In direct mode the buffer and the POST body are cleared here. The trim after
                ' processing in WorkerThreadProc then leaves the buffer empty, and a later request
                ' cannot resend this body.
                m_HttpQuery = ""
                m_HttpPost = ""
            End If
        End Sub
#End Region

    End Class
End Namespace
