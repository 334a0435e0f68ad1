' A docked form whose help button opens the owning StandardCommands' help plugin on its ShutdownPC
' content, and whose OK button raises OKClicked and then sets DialogResult to OK on the form found
' from MainForm.
Imports SolbeLio.CommTeaching.Docking
Namespace StandardCommands
Friend NotInheritable Class PowerForm
    Inherits DockChild

    ''' <summary>
    ''' Owner set once in the constructor and read by both click handlers.
    ''' </summary>
    Private connection As StandardCommands

    Public Sub New(ByVal connection As StandardCommands)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.connection = connection
    End Sub

    Private Sub HelpControl1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpControl1.Click
        ' The help plugin can be absent, so a message replaces the call.
        If connection.HelpPlug Is Nothing Then
            MsgBox("Die Hilfe ist nicht verfügbar, bitte wenden Sie sich an Ihren Administrator oder fügen Sie das Hilfe- Plugin mit dem Pluginmanager unter ""Extras"", ""Optionen..."" unter ""Plugins"" ein.", MsgBoxStyle.Critical, "Hilfe nicht verfügbar")
        Else
            connection.HelpPlug.ShowContent(connection.ShutdownPC)
        End If
    End Sub

    Public Event OKClicked()

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Subscribers run synchronously before DialogResult is set.
        RaiseEvent OKClicked()
        MainForm.FindForm.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
End Namespace
