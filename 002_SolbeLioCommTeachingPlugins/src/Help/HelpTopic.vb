' Help window around an HTML browser. Toolbar buttons step back, forward or refresh, and each
' browser navigation is passed on as this form's own BeforeNavigate event. Page title changes go
' to the dock page or the main form caption. SetLocation loads a URL, and StartVideo opens a
' separate player window for a byte buffer.
Imports SolbeLio.CommTeaching.GUIExtensions.Browser

Namespace Help
Friend Class HelpTopic

    Public Sub New()
        MyBase.New()

        InitializeComponent()
        Text = CommBase.Localization.CurrentSoftwareName + " Hilfe"
    End Sub

    Private WithEvents VideoWindow As CommLearning.Editor.Elements.GUI.Videoeditor

    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        ' Exceptions from any of these browser calls are caught and dropped, so a click never
        ' passes an error on.
        Try
            If e.Button Is BackBut Then
                HTMLPage.GoBack()
            ElseIf e.Button Is NextBut Then
                HTMLPage.GoForward()
            ElseIf e.Button Is RefreshBut Then
                HTMLPage.Refresh2()
            End If
        Catch
        End Try
    End Sub

    Public Event BeforeNavigate(ByVal DestURL As String, ByRef Cancel As Boolean)

    Private Sub HTMLPage_BeforeNavigate(ByVal url As String, ByVal flags As Integer, ByVal targetFrame As String, ByRef postData As Object, ByVal headers As String, ByRef Cancel As Boolean) Handles HTMLPage.BeforeNavigate
        ' Cancel is ByRef both in the event and here, so a handler that sets it to True stops the
        ' browser's navigation.
        RaiseEvent BeforeNavigate(url, Cancel)

    End Sub

    Private Sub HTMLPage_TitleChange(ByVal NewTitleText As String) Handles HTMLPage.TitleChange
        Dim x As String = "Hilfe: " + NewTitleText

        If Not DockPage Is Nothing Then
            DockPage.Title = x
        Else
            MainForm.FindForm.Text = x
        End If

    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)

        'Message: WM_QUERYENDSESSION
        If m.Msg = 17 Then

            ' A nonzero result tells Windows this window agrees to end the session; it is set
            ' after the base call so it overrides whatever the base returned.
            m.Result = New IntPtr(1)

        End If

    End Sub

    Friend Sub StartVideo(ByVal Buffer() As Byte)

        VideoWindow = New CommLearning.Editor.Elements.GUI.Videoeditor(Nothing, Nothing, Nothing, True, Buffer, True)
        VideoWindow.MainForm.Dock = DockStyle.Fill
        VideoWindow.Show()
        VideoWindow.DoPlay()
        VideoWindow.TopMost = True
    End Sub

    Delegate Sub SetLocationDel(ByVal URL As String)

    Sub SetLocation(ByVal URL As String)
        ' A Nothing URL is ignored; every other value, including an empty string, goes to the
        ' browser.
        If URL Is Nothing Then Exit Sub
        HTMLPage.Navigate(URL, Nothing, Nothing, Nothing, Nothing)
    End Sub
End Class
End Namespace
