' A student uses this form to hand in exam result files to the teacher while a countdown runs. The
' constructor loads the task text and, when time is given, starts a one-second timer. Files enter
' the list through the file dialog or by drag and drop. OK reads each listed file, impersonating
' on Windows NT when SoftPlugin holds a user token, and sends each file that was read to the
' teacher. It then either keeps the form open for more files or reports ExamStopped and closes.
' Each timer tick lowers TimeLeft and updates the label on the UI thread, closing the form 30
' seconds after zero.
Imports SolbeLio.CommTeaching.AppTools
Imports SolbeLio.CommTeaching.Engine.Networking

Namespace CommLearning.ExamWriter
Friend Class Reply
    Inherits SolbeLio.CommTeaching.GUIExtensions.IconDialog
    Public Sub New(ByVal TimeLeft As Double, ByVal Connection As CommLearningPlugin)
        MyBase.New()

        'Dieser Aufruf ist für Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie nach dem Aufruf von InitializeComponent() jeglichen Initialisierungscode hinzu.

        ' Mono gives the whole text the box's font when the box's window is made, so it is made first.
        Me.RichTextBox1.Handle.ToInt64()
        Me.RichTextBox1.Rtf = Connection.CurrentRTF
        ' TimeLeft arrives in minutes and is kept in milliseconds, e.g. 45 becomes 45 * 60 * 1000
        ' = 2,700,000.
        Me.TimeLeft = TimeLeft * 60D * 1000D
        If Me.TimeLeft > 0 Then
            ' The minutes value only seeds the constructor; Interval is then set to 1000, so the
            ' timer fires once per second, and AutoReset keeps it repeating.
            Me.LeftTimer = New System.Timers.Timer(TimeLeft)
            Me.LeftTimer.Interval = 1000D
            Me.LeftTimer.Enabled = True
            Me.LeftTimer.AutoReset = True
        End If
        Me.Connection = Connection
    End Sub
    ''' <summary>
    ''' Stays Nothing when no time was given, which the finish path in OkClicked checks before
    ''' disabling it.
    ''' </summary>
    Private WithEvents LeftTimer As System.Timers.Timer
    Dim Connection As CommLearningPlugin
    ''' <summary>
    ''' Remaining time in milliseconds; it keeps falling below zero until it reaches -30000.
    ''' </summary>
    Public TimeLeft As Double




    ''' <summary>
    ''' Impersonation is undone in Finally only under the same two conditions that started it, so
    ''' the dialog and the size checks run under that identity.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim wic As System.Security.Principal.WindowsImpersonationContext
        Try
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                If Not (Me.Connection.SoftPlugin.CurrentUserToken.Equals(IntPtr.Zero)) Then
                    wic = System.Security.Principal.WindowsIdentity.Impersonate(Me.Connection.SoftPlugin.CurrentUserToken)
                End If
            End If


            Dim Dialog As New System.Windows.Forms.OpenFileDialog

            Dialog.CheckFileExists = True
            Dialog.CheckPathExists = True
            Dialog.DereferenceLinks = True
            Dialog.Multiselect = True
            If Dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim strFile As String
                For Each strFile In Dialog.FileNames
                    Try
                    ' A limit of zero or below means no limit. CLng makes the product a Long, e.g.
                    ' a limit of 5 gives 5 * 1024 * 1024 = 5,242,880 bytes.
                    If (Not Connection.CurrentExamSizeLimit <= 0) AndAlso New System.IO.FileInfo(strFile).Length > CLng(Connection.CurrentExamSizeLimit) * 1024 * 1024 Then
                        MsgBox("Die Datei """ & strFile & """ ist größer als " & Connection.CurrentExamSizeLimit & " Megabytes. Sie sind nicht berechtigt, Dateien mit dieser Größe zu versenden.", Microsoft.VisualBasic.MsgBoxStyle.OkOnly + Microsoft.VisualBasic.MsgBoxStyle.Exclamation, "Datei zu groß")
                    Else
                        Me.ListBox1.Items.Add(strFile)
                    End If
                    Catch
                        MsgBox("Die Datei " & strFile & " konnte nicht eingelesen werden, bitte stellen Sie sicher, dass die Datei existiert und Sie außerdem entsprechende Zugriffsrechte besitzen.", Microsoft.VisualBasic.MsgBoxStyle.Critical + Microsoft.VisualBasic.MsgBoxStyle.OkOnly, "Fehler beim Einlesen")
                    End Try
                Next
            End If
        Catch
        Finally
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                If Not (Me.Connection.SoftPlugin.CurrentUserToken.Equals(IntPtr.Zero)) Then
                    wic.Undo()
                End If
            End If
        End Try

    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' SelectedIndex is -1 when nothing is selected, and then nothing is removed.
        If Me.ListBox1.SelectedIndex > -1 Then Me.ListBox1.Items.RemoveAt(Me.ListBox1.SelectedIndex)
    End Sub
    Private Sub ListBox1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListBox1.DragDrop
        ' Only file lists are accepted, and no size check is made here; the limit is checked again
        ' when the files are sent.
        If e.Data.GetDataPresent(DataFormats.FileDrop, False) Then
            e.Effect = e.AllowedEffect
            Dim strFile As String
            For Each strFile In CType(e.Data.GetData(DataFormats.FileDrop), String())
                Me.ListBox1.Items.Add(strFile)
            Next
        End If
    End Sub

    ''' <summary>
    ''' DragDrop is only raised when DragEnter has set an effect other than None.
    ''' </summary>
    Private Sub ListBox1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListBox1.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop, False) Then
            e.Effect = e.AllowedEffect
        End If
    End Sub

    ''' <summary>
    ''' Needs at least one file and a reachable teacher; either failure shows a message and returns
    ''' without sending anything.
    ''' </summary>
    Private Sub DialogControl1_OkClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DialogControl1.OkClicked
        If Me.ListBox1.Items.Count = 0 Then
            MsgBox("Die Liste enthält keine Dateien, der Test kann nicht abgeschlossen werden.", Microsoft.VisualBasic.MsgBoxStyle.OkOnly + Microsoft.VisualBasic.MsgBoxStyle.Critical, "Keine Dateien in der Liste")
            Exit Sub
        End If
        If Not Me.Connection.BasePlugin.TeacherIsAvailable Then
            MsgBox("Die Verbindung zum Lehrer ist nicht vorhanden. Bitte wenden Sie sich an Ihren Lehrer.", Microsoft.VisualBasic.MsgBoxStyle.OkOnly + Microsoft.VisualBasic.MsgBoxStyle.Critical, "Keine Verbindung")
            Exit Sub
        End If
        Dim CurrentFile() As Byte
        Dim Send As New SortedList
        ' The form stays disabled with a wait cursor until every file has been handled.
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor


        Dim strFile As String
        For Each strFile In Me.ListBox1.Items
            ' Reset for each file, so a skipped or failed file can never resend the previous
            ' file's bytes.
            CurrentFile = Nothing
            Dim Failed = False
            ' Impersonation covers only the read and is undone in Finally before sending.
            Dim wic As System.Security.Principal.WindowsImpersonationContext
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                If Not (Me.Connection.SoftPlugin.CurrentUserToken.Equals(IntPtr.Zero)) Then
                    wic = System.Security.Principal.WindowsIdentity.Impersonate(Me.Connection.SoftPlugin.CurrentUserToken)
                End If
            End If
            Try
                ' A limit of zero or below means no limit. A file over the limit leaves
                ' CurrentFile as Nothing and is skipped with a message.
                If (Me.Connection.CurrentExamSizeLimit <= 0) OrElse New System.IO.FileInfo(strFile).Length <= CLng(Me.Connection.CurrentExamSizeLimit) * 1024 * 1024 Then
                    CurrentFile = Me.ReadFile(strFile)
                Else
                    MsgBox("Die Datei """ & strFile & """ ist größer als " & Me.Connection.CurrentExamSizeLimit & " Megabytes. Sie sind nicht berechtigt, Dateien mit dieser Größe zu versenden.", Microsoft.VisualBasic.MsgBoxStyle.OkOnly + Microsoft.VisualBasic.MsgBoxStyle.Exclamation, "Datei zu groß")
                End If
            Catch
                Failed = True
            Finally
                If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                    If Not (Me.Connection.SoftPlugin.CurrentUserToken.Equals(IntPtr.Zero)) Then
                        wic.Undo()
                    End If
                End If
            End Try
            ' A read error is reported per file, and the loop goes on with the next file.
            If Failed Then
                MsgBox("Die Datei " & strFile & " konnte nicht eingelesen und versendet werden, bitte stellen Sie sicher, dass die Datei existiert und Sie außerdem entsprechende Zugriffsrechte besitzen.", Microsoft.VisualBasic.MsgBoxStyle.Critical + Microsoft.VisualBasic.MsgBoxStyle.OkOnly, "Fehler beim Einlesen")
            End If

            If (Not Failed) AndAlso (Not CurrentFile Is Nothing) Then
                ' The name is sent with a leading backslash, e.g. "C:\x\a.doc" (or "/x/a.doc" under Mono) becomes "\a.doc".
                Dim newcommand As CommNetworking.CommData = CommNetworking.CommData.FromByteArray(CurrentFile, Me.Connection.Name, "ExamResult?" & Me.Connection.CurrentRemoteExamDestination & "?" & "\" & strFile.Substring(strFile.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1))
                ' One message goes to the teacher for each file.
                Me.Connection.SendSomething(newcommand, Me.Connection.BasePlugin.Teacher)
            End If


        Next

        Me.Enabled = True
        Me.Cursor = Cursors.Default
        ' Clearing the list keeps files from being sent twice if the student chooses to hand in
        ' more.
        Me.ListBox1.Items.Clear()

        ' Yes leaves the form open with the timer still running; No ends the exam.
        If MsgBox("Die Dateien wurden übertragen. Möchten Sie noch weitere Dateien abgeben?", Microsoft.VisualBasic.MsgBoxStyle.YesNo + Microsoft.VisualBasic.MsgBoxStyle.Question, "Weitere Dokumente abgeben?") = MsgBoxResult.Yes Then Exit Sub
        If Not Me.LeftTimer Is Nothing Then Me.LeftTimer.Enabled = False
        ' The timer is stopped first, then the teacher gets ExamStopped, and the plugin is told to
        ' close its reply form.
        Me.Connection.SendSomething(New CommNetworking.Command("ExamStopped", "", Me.Connection.Name, False), Me.Connection.BasePlugin.Teacher)
        Me.Connection.CloseReplyForm()

        Me.Close()


    End Sub

    ''' <summary>
    ''' Opens the file and reads at most one byte, returning False on any exception instead of
    ''' throwing.
    ''' </summary>
    Private Function IsValidFile(ByVal Path As String) As Boolean
        Try
            Dim FileInfo As New System.IO.FileInfo(Path)
            Dim FileReader As System.IO.FileStream = FileInfo.OpenRead
            If FileReader.Length > 0 Then FileReader.Read(New Byte() {0}, 0, 1)
            FileReader.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Reads the whole file with a single Read call and throws if fewer bytes come back. An empty
    ''' file gives FileArray(-1), an empty array, which is returned and sent. FileShare.Read lets
    ''' other readers open the file but keeps writers out.
    ''' </summary>
    Private Function ReadFile(ByVal Path As String) As Byte()
        Try
            Dim FileInfo As New System.IO.FileInfo(Path)
            Dim FileReader As New System.IO.FileStream(Path, System.IO.FileMode.Open, System.IO.FileAccess.Read, IO.FileShare.Read)
            Dim FileArray(FileReader.Length - 1) As Byte
            If FileReader.Read(FileArray, 0, FileArray.Length) <> FileArray.Length Then Throw New Exception
            FileReader.Flush()
            FileReader.Close()
            Return FileArray
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Runs on a thread-pool thread each second and lowers TimeLeft by one second.
    ''' </summary>
    Private Sub LeftTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles LeftTimer.Elapsed
        Me.TimeLeft = Me.TimeLeft - 1000D
        ' Counts on after Cancel, as the plugin reopens the form with this TimeLeft; a shown form
        ' is updated on its own thread.
        If Me.IsHandleCreated AndAlso Not Me.IsDisposed Then Me.BeginInvoke(New Action(Of Double)(AddressOf ShowTimeLeft), Me.TimeLeft)
    End Sub

    ''' <summary>
    ''' Shows minutes and unpadded seconds, e.g. 125000 gives 125000 \ 1000 = 125, then 125 \ 60 = 2
    ''' and 125 Mod 60 = 5, so "Zeit: 2:5". The value falls by 1000 per tick, so the exact tests
    ''' below match when the start is a whole number of seconds. One minute reaches 0 after 60 ticks
    ''' and -30000 after 90.
    ''' </summary>
    Private Sub ShowTimeLeft(ByVal TimeLeft As Double)
        If Me.IsDisposed Then Exit Sub
        Me.Label2.Text = "Zeit: " & CLng(TimeLeft \ 1000) \ 60 & ":" & CLng(TimeLeft \ 1000) Mod 60
        If TimeLeft = 0 Then
            MsgBox("Ihre Zeit ist abgelaufen. Sie haben noch 30 Sekunden um Ihre Ergebnisse abzuschicken.", MsgBoxStyle.Information, "Zeit vorbei")
        End If
        If TimeLeft = -30000 Then
            MsgBox("Die Zeit ist abgelaufen, das Formular wird geschlossen.", MsgBoxStyle.Information, "Zeit abgelaufen")
            ' The timer is stopped before closing so no further ticks queue updates for the closed
            ' form.
            Me.LeftTimer.Enabled = False
            Me.Close()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Unlike the finish path in OkClicked, this path sends no ExamStopped, does not call
    ''' CloseReplyForm and leaves the timer running.
    ''' </summary>
    Private Sub DialogControl1_CancelClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DialogControl1.CancelClicked
        Me.Close()

    End Sub

End Class
End Namespace
