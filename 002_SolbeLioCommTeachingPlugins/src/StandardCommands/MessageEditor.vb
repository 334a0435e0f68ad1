' Lets the user compose a rich-text message in a docked editor. The confirm button stores the RTF
' as ASCII bytes in Mem before raising OKClicked, so handlers can read it synchronously. It then
' clears the editor and returns OK to the hosting form.
Namespace StandardCommands
Partial Friend NotInheritable Class MessageEditor
    Inherits Docking.DockChild

    Public Event OKClicked()

    Friend Mem As System.IO.MemoryStream

    Private connection As StandardCommands

    Public Sub New(ByVal connection As StandardCommands)
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        Me.connection = connection

    End Sub

    Private Sub HelpControl1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpControl1.Click
        If connection.HelpPlug Is Nothing Then
            MsgBox("Die Hilfe ist nicht verfügbar, bitte wenden Sie sich an Ihren Administrator oder fügen Sie das Hilfe- Plugin mit dem Pluginmanager unter ""Extras"", ""Optionen..."" unter ""Plugins"" ein.", MsgBoxStyle.Critical, "Hilfe nicht verfügbar")
        Else
            connection.HelpPlug.ShowContent(connection.SendMessage)
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Under ASCII encoding, any character above 127 becomes '?'.
        Mem = New System.IO.MemoryStream(System.Text.Encoding.ASCII.GetBytes(GUIExtensions.RTFEditor.GetRtf(Label1.RTFControl)))
        RaiseEvent OKClicked()
        Label1.RTFControl.Clear()
        Label1.Focus()
        ' Setting DialogResult closes the hosting form when it was shown modally.
        MainForm.FindForm.DialogResult = DialogResult.OK
    End Sub
End Class
End Namespace
