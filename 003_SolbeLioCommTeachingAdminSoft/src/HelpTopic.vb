Imports SolbeLio.CommTeaching.GUIExtensions.Browser
''' <summary>
''' Dockable help window that wraps the HTMLPage browser with a back, forward and refresh toolbar,
''' and passes navigation requests on to the code that owns it.
''' </summary>
Class HelpTopic
    Inherits SolbeLio.CommTeaching.Docking.DockChild

    ''' <summary>
    ''' Raised for each HTMLPage navigation. Cancel is ByRef, so a subscriber that sets it to True
    ''' hands that value back to the browser's own Cancel argument.
    ''' </summary>
    Public Event BeforeNavigate(ByVal DestURL As String, ByRef Cancel As Boolean)

    Sub New()
        MyBase.New()           'Running on default creators
        InitializeComponent()  'Initial Sys-Comps
    End Sub

    ''' <summary>
    ''' Each toolbar button maps to one browser history call. Any exception from the browser is
    ''' discarded, so a failing press simply does nothing.
    ''' </summary>
    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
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

    ''' <summary>
    ''' Only the URL and Cancel are forwarded. Because both Cancel parameters are ByRef, a
    ''' subscriber's choice flows back to HTMLPage.
    ''' </summary>
    Private Sub HTMLPage_BeforeNavigate(ByVal url As String, ByVal flags As Integer, ByVal targetFrame As String, _
                                         ByRef postData As Object, ByVal headers As String, ByRef Cancel As Boolean) _
                                         Handles HTMLPage.BeforeNavigate
        RaiseEvent BeforeNavigate(url, Cancel)
    End Sub

    ''' <summary>
    ''' Closing is never blocked, and the window always reports Cancel as its result.
    ''' </summary>
    Private Sub HelpTopic_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        e.Cancel = False
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' When docked, the page title goes to the dock tab; otherwise it goes to the form holding
    ''' MainForm. For example, the title "Index" becomes "Browser: Index".
    ''' </summary>
    Private Sub HTMLPage_TitleChange(ByVal NewTitleText As String) Handles HTMLPage.TitleChange
        If Not DockPage Is Nothing Then
            DockPage.Title = "Browser: " & NewTitleText
        Else
            MainForm.FindForm.Text = "Browser: " & NewTitleText
        End If
    End Sub

    ''' <summary>
    ''' The base class handles the message first. For &amp;H11 its result is then overwritten with
    ''' 1.
    ''' </summary>
    Protected Overloads Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)
        If m.Msg = &H11 Then
            m.Result = New IntPtr(1)
        End If
    End Sub

End Class
