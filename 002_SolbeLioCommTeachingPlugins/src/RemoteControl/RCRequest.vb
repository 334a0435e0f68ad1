' Dialog with two buttons that both just close it; while cboAgain is ticked, cmdNo is disabled, so
' only cmdYes can dismiss it.
Namespace RemoteControl
Partial Friend Class RCRequest
    Inherits SolbeLio.CommTeaching.Docking.DockChild

    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub cboAgain_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAgain.CheckedChanged

        cmdNo.Enabled = Not cboAgain.Checked

    End Sub

    ''' <summary>
    ''' Both buttons share this handler, so either click closes the form.
    ''' </summary>
    Private Sub cmdYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdYes.Click, cmdNo.Click

        'Formular schließen

        sender.FindForm.Close()

    End Sub

End Class
End Namespace
