' Stand-in for a CommLearning server (the web server that the e-learning editor uploads units to, see
' CommLearningMain.SendUnitToCLServer). It listens on 127.0.0.1, takes a multipart form POST with the fields
' "User", "Password" and "Units", checks the admin user and password and stores each page of the package:
' its content as <folder>/<page guid>.cl and a line "guid, book, lesson, page" (tab separated) in
' <folder>/units.txt. It answers "OK", "FalsePass" (wrong user or password) or "Error" (no readable package).
'
'     mono CommLearningServer.exe <port> <folder> [user] [password]      (user and password default to admin)
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Text

Public Module CommLearningServer

    Private Latin1 As Encoding = Encoding.GetEncoding(28591)

    Public Sub Main(ByVal Args As String())
        If Args.Length < 2 Then
            Console.WriteLine("CommLearningServer <port> <folder> [user] [password]")
            Return
        End If
        Dim Folder As String = Args(1), User As String = "admin", Password As String = "admin"
        If Args.Length > 2 Then User = Args(2)
        If Args.Length > 3 Then Password = Args(3)
        Directory.CreateDirectory(Folder)
        Dim Listener As New HttpListener
        Listener.Prefixes.Add("http://127.0.0.1:" & Args(0) & "/")
        Listener.Start()
        Console.WriteLine("CommLearning server (stand-in) on http://127.0.0.1:" & Args(0) & "/, units in " & Folder)
        Do
            Dim Context As HttpListenerContext = Listener.GetContext()
            Dim Answer As String = Receive(Context.Request, Folder, User, Password)
            Console.WriteLine(Context.Request.HttpMethod & " " & Context.Request.RawUrl & ": " & Answer)
            Dim Bytes As Byte() = Encoding.UTF8.GetBytes(Answer)
            Context.Response.ContentType = "text/plain; charset=utf-8"
            Context.Response.OutputStream.Write(Bytes, 0, Bytes.Length)
            Context.Response.Close()
        Loop
    End Sub

    ''' <summary>The form fields of a multipart body, each value as its raw bytes in a Latin-1 string.</summary>
    Private Function Fields(ByVal Request As HttpListenerRequest) As Dictionary(Of String, String)
        Dim Result As New Dictionary(Of String, String)
        Dim Type As String = If(Request.ContentType, "")
        Dim At As Integer = Type.IndexOf("boundary=")
        If At < 0 Then Return Result
        Dim Body As New MemoryStream
        Request.InputStream.CopyTo(Body)
        Dim Text As String = Latin1.GetString(Body.ToArray)
        For Each Part As String In Text.Split(New String() {"--" & Type.Substring(At + 9).Trim(""""c)}, StringSplitOptions.None)
            Dim HeadEnd As Integer = Part.IndexOf(vbCrLf & vbCrLf)
            Dim NameAt As Integer = Part.IndexOf("name=""")
            If HeadEnd < 0 OrElse NameAt < 0 OrElse NameAt > HeadEnd Then Continue For
            Dim Name As String = Part.Substring(NameAt + 6, Part.IndexOf(""""c, NameAt + 6) - NameAt - 6)
            Dim Value As String = Part.Substring(HeadEnd + 4)
            If Value.EndsWith(vbCrLf) Then Value = Value.Substring(0, Value.Length - 2)
            Result(Name) = Value
        Next
        Return Result
    End Function

    Private Function Receive(ByVal Request As HttpListenerRequest, ByVal Folder As String, ByVal User As String, ByVal Password As String) As String
        Dim Form As Dictionary(Of String, String) = Fields(Request)
        If Not Form.ContainsKey("User") OrElse Not Form.ContainsKey("Password") OrElse Not Form.ContainsKey("Units") Then Return "Error"
        If Encoding.UTF8.GetString(Latin1.GetBytes(Form("User"))) <> User OrElse Encoding.UTF8.GetString(Latin1.GetBytes(Form("Password"))) <> Password Then Return "FalsePass"
        Try
            Dim Data As Byte() = Latin1.GetBytes(Form("Units"))
            ' "UnitHandshake" in UTF-16, the number of pages, then per page its length before and
            ' after compression and the compressed bytes.
            If Encoding.Unicode.GetString(Data, 0, 26) <> "UnitHandshake" Then Return "Error"
            Dim Count As Integer = BitConverter.ToInt32(Data, 26), Pos As Integer = 30
            Dim Pages As New List(Of Byte())
            For I As Integer = 1 To Count
                Dim Size As Integer = BitConverter.ToInt32(Data, Pos), Packed As Integer = BitConverter.ToInt32(Data, Pos + 4)
                Pages.Add(Inflate(Data, Pos + 8, Packed, Size))
                Pos += 8 + Packed
            Next
            For Each Page As Byte() In Pages
                Store(Page, Folder)
            Next
            Return "OK"
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Return "Error"
        End Try
    End Function

    ''' <summary>A zlib stream (2 bytes header, deflate data, checksum) unpacked to Size bytes.</summary>
    Private Function Inflate(ByVal Data As Byte(), ByVal Offset As Integer, ByVal Length As Integer, ByVal Size As Integer) As Byte()
        Dim Result(Size - 1) As Byte, Done As Integer
        Using Z As New DeflateStream(New MemoryStream(Data, Offset + 2, Length - 2), CompressionMode.Decompress)
            Do While Done < Size
                Dim N As Integer = Z.Read(Result, Done, Size - Done)
                If N = 0 Then Throw New InvalidDataException("Seite unvollständig")
                Done += N
            Loop
        End Using
        Return Result
    End Function

    ''' <summary>
    ''' One page: three Int32 lengths of the book, lesson and page records, the page content, then the
    ''' three records (each: name length at 0, page guid at 8, UTF-16 name from 25).
    ''' </summary>
    Private Sub Store(ByVal Page As Byte(), ByVal Folder As String)
        Dim L1 As Integer = BitConverter.ToInt32(Page, 0), L2 As Integer = BitConverter.ToInt32(Page, 4), L3 As Integer = BitConverter.ToInt32(Page, 8)
        Dim ContentLength As Integer = Page.Length - 12 - L1 - L2 - L3
        Dim Book As Integer = 12 + ContentLength, Lesson As Integer = Book + L1, Own As Integer = Lesson + L2
        Dim Guid(15) As Byte
        Array.Copy(Page, Own + 8, Guid, 0, 16)
        Dim Id As String = New Guid(Guid).ToString
        Using F As New FileStream(Path.Combine(Folder, Id & ".cl"), FileMode.Create)
            F.Write(Page, 12, ContentLength)
        End Using
        File.AppendAllText(Path.Combine(Folder, "units.txt"), Id & vbTab & RecordName(Page, Book) & vbTab & RecordName(Page, Lesson) & vbTab & RecordName(Page, Own) & vbLf, Encoding.UTF8)
    End Sub

    Private Function RecordName(ByVal Data As Byte(), ByVal At As Integer) As String
        Return Encoding.Unicode.GetString(Data, At + 25, BitConverter.ToInt32(Data, At))
    End Function

End Module
