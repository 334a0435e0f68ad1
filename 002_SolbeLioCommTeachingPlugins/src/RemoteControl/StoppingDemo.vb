Namespace RemoteControl
Friend Class StoppingDemo
    Inherits GUIExtensions.IconDialog
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Timer2.Interval = 75
        Timer2.Enabled = True
    End Sub

    Friend CanClose As Boolean
    Private Sub Timer2_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        If ProgressBar1.Value < 100 Then
            ProgressBar1.Value += 1
        Else
            DialogResult = Windows.Forms.DialogResult.Cancel
        End If
    End Sub

    Private Sub StoppingDemo_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If CanClose Then
            'do nothing
        Else
            If ProgressBar1.Value < 33 Then
                e.Cancel = True
            End If
        End If
    End Sub
End Class
End Namespace
