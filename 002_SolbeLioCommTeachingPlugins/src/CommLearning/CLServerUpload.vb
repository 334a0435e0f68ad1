Imports SolbeLio.CommTeaching.GUIExtensions

Namespace CommLearning

Public Class CLServerUpload

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Setting e.Cancel keeps the dialog open for correction. The password is not checked and may
    ''' be empty.
    ''' </summary>
    Private Sub DialogControl1_OkClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DialogControl1.OkClicked
        If txtUserName.Text = "" Then
            MsgBox("Sie haben keinen Benutzernamen eingegeben. Standardmäßig lautet der Benutzername ""admin"" und das dazugehörige Passwort ""admin"".", MsgBoxStyle.Exclamation, "Kein Benutzernamen eingegeben")
            e.Cancel = True : Exit Sub
        End If
        If txtIP.Text = "" OrElse Not (txtIP.Text.ToLower.StartsWith("http://") OrElse txtIP.Text.ToLower.StartsWith("https://")) Then
            MsgBox("Sie haben keine Server- Adresse eingegeben. Bitte geben Sie die vollständige URL ein. Beispiel: http://beispielserver.com:81/CommLearning.", MsgBoxStyle.Exclamation, "Keine Adresse eingegeben")
            e.Cancel = True : Exit Sub
        End If
    End Sub
End Class

End Namespace
