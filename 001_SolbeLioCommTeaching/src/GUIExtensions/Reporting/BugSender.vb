' Collects an error text plus the user's e-mail and comments and posts them as one multipart form
' field to a report URL. ShowErrorInfo opens the dialog modally. The start button builds the
' report and hands it to a worker thread. That thread calls SendBugReport and lets the user retry
' on failure. It then sets the dialog result through the UI thread, which closes the dialog.
' SendBugReport signals failure with the strings "Unreachable" or "ErrorSending" and success with
' the server's reply text.
Imports System
Imports System.IO
Imports System.Text
Imports System.Net
Imports System.Web
Imports System.Threading
Namespace GUIExtensions.Reporting
Public Class BugSender
    Inherits IconDialog

    ''' <summary>
    ''' Target URL, set by ShowErrorInfo before the dialog is shown and read later by the worker
    ''' thread.
    ''' </summary>
    Private Host As String
    ''' <summary>
    ''' Text built by cmdStart_Click and read by SendThread, so it must be set before the thread
    ''' starts.
    ''' </summary>
    Private Report As String

    Private Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    Public Shared Function ShowErrorInfo(ByVal StringData As String) As DialogResult
        Return ShowErrorInfo(StringData, "http://www.bugreports.example/bugreport/bugreport.php")
    End Function

    Public Shared Function ShowErrorInfo(ByVal StringData As String, ByVal Host As String) As DialogResult
        Dim Bug As New BugSender
        Bug.Host = Host
        Bug.ErrorInfo.Text = StringData
        Dim Res As DialogResult = Bug.ShowDialog()
        Return Res
    End Function

    ''' <summary>
    ''' Returns the response body decoded as UTF-8, "Unreachable" if no request stream opens, or
    ''' "ErrorSending" if writing or reading fails. The progress window is closed on each of these
    ''' paths.
    ''' </summary>
    Public Shared Function SendBugReport(ByVal StringData As String, ByVal Host As String) As String

        Dim ProgWin As New ProgressWindow()
        ProgWin.SetStatusText("Daten werden zusammengestellt")

        Dim builder As New StringBuilder
        ' Fill out the Body
        builder.Append("-----------------------------41184676334" & vbNewLine)
        ' The delimiter in the body is the header boundary with two extra leading dashes, as
        ' multipart form data requires. The closing delimiter further down adds two trailing
        ' dashes.
        builder.Append("Content-Disposition: form-data; name=""Bug""" & vbNewLine & vbNewLine)
        builder.Append(StringData & vbNewLine)

        ' Finish the Data
        builder.Append("-----------------------------41184676334--" & vbNewLine & vbNewLine)
        Dim Content() As Byte = Encoding.UTF8.GetBytes(builder.ToString)

        ' Create a Webrequest object
        Dim WebReq As HttpWebRequest = CType(WebRequest.Create(Host), HttpWebRequest)
        WebReq.Method = "POST"   ' Send Method is POST
        ' Uses the UTF-8 byte count rather than the character count, so non-ASCII report text
        ' still matches the declared length.
        WebReq.ContentLength = Content.Length   ' The length of the Request

        ' Boundary of the multipart form data
        WebReq.ContentType = "multipart/form-data; boundary=---------------------------41184676334"

        ' Create the Request....
        Dim ReqStream As Stream
        Try
            ProgWin.SetStatusText("Verbindungsaufbau")
            ReqStream = WebReq.GetRequestStream()
        Catch
            ProgWin.Close()
            Return "Unreachable"
        End Try

        Dim Response As HttpWebResponse = Nothing
        Try
            'Write the Data
            ProgWin.SetStatusText("Daten werden gesendet")
            ProgWin.SetProgress(10)
            ReqStream.Write(Content, 0, Content.Length)
            ReqStream.Close()

            ' Get the response
            Response = CType(WebReq.GetResponse(), HttpWebResponse)

            ' Get the Stream returned from the response.
            Dim StReceive As Stream = Response.GetResponseStream()
            ' Read the response
            Dim bufrec() As Byte = New [Byte](1023) {}
            Dim commencode As New MemoryStream
            ' Reads in chunks of up to 1024 bytes into memory until Read returns 0 at the end of
            ' the stream.
            Dim count As Integer = StReceive.Read(bufrec, 0, bufrec.Length)
            ProgWin.SetProgress(50)
            ProgWin.SetStatusText("Empfangen der Bestätigung")
            ' Copy the Stream into memory
            While count > 0
                commencode.Write(bufrec, 0, count)
                count = StReceive.Read(bufrec, 0, bufrec.Length)
            End While

            'unsere Rückgabe ansehen.

            bufrec = commencode.ToArray()

            StReceive.Close()
            ProgWin.SetProgress(100)
            ProgWin.SetStatusText("Fertig")
            ProgWin.Close()

            Dim response_enc As String
            response_enc = Encoding.UTF8.GetString(bufrec)

            Return response_enc

        Catch
            WebReq.Abort()
            If Response IsNot Nothing Then Response.Close()
            ProgWin.Close()
            Return "ErrorSending"
        End Try

    End Function

    Private Sub cmdStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStart.Click
        If txtEmail.Text = "" Then
            txtEmail.Text = "(N/A)"
        End If

        If txtComments.Text = "" Then
            txtComments.Text = "(N/A)"
        End If

        ' Joins e-mail, comments and error text with CRLF. Empty fields were replaced by (N/A)
        ' above, so all three parts are always present.
        Report = txtEmail.Text & vbCrLf & txtComments.Text & vbCrLf & ErrorInfo.Text

        ' Send the Data away


        txtEmail.Enabled = False
        txtComments.Enabled = False
        ' The inputs stay disabled during sending. The dialog closes once SendThread sets
        ' DialogResult.
        cmdStart.Enabled = False

        Dim t As New Threading.Thread(AddressOf SendThread)
        t.Start()

    End Sub

    Private Sub SendThread()
        Dim ret As String = SendBugReport(Report, Host)

        ' Loops while the user answers Yes. A No leaves a failure string in ret, which then
        ' selects Abort below.
        While ret = "ErrorSending" OrElse ret = "Unreachable"
            If MsgBox("Beim Senden ist ein Fehler aufgetreten, stellen Sie sicher, dass Sie mit dem Internet verbunden sind. Möchten Sie erneut versuchen, die Daten zu übertragen?", MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, "Fehler beim Verbindungsaufbau. Wiederholen?") = MsgBoxResult.Yes Then
                ' Try sending them again.
                ret = SendBugReport(Report, Host)
            Else
                ' exit and ret call will handle it.
                Exit While
            End If
        End While

        If ret = "ErrorSending" OrElse ret = "Unreachable" Then
            SetResult(DialogResult.Abort)

        Else
            SetResult(DialogResult.OK)
        End If

    End Sub

    Private Sub SetResult(ByVal Result As DialogResult)
        ' Called from the worker thread, so setting DialogResult is marshalled to the UI thread
        ' via Invoke. Setting it ends the modal dialog.
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Of DialogResult)(AddressOf SetResult), Result)
        Else
            Me.DialogResult = Result
        End If
    End Sub


    ''' <summary>
    ''' Cancel sets the result directly, since this handler already runs on the UI thread.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        Me.DialogResult = DialogResult.Cancel


    End Sub

End Class
End Namespace
