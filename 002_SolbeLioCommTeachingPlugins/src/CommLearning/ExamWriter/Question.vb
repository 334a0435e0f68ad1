Namespace CommLearning.ExamWriter
Friend NotInheritable Class Question

    Sub New(ByVal TimeOut As Double, ByVal QuestionRTF As String)
        'Dieser Aufruf ist für den Windows-Formular-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem Aufruf von InitializeComponent() hinzu.
        ' Mono gives the whole text the box's font when the box's window is made, so it is made first.
        RichTextBox1.Handle.ToInt64()
        RichTextBox1.Rtf = QuestionRTF
        ' Zero or negative TimeOut keeps the designer text, which says there is no time limit.
        If TimeOut > 0 Then
            Label2.Text = "Sie haben " & TimeOut & " Minuten Zeit, diese Aufgabe zu erledigen."
        End If

    End Sub

    Private Sub DialogControl1_OkClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DialogControl1.OkClicked
        Me.Close()
    End Sub
End Class
End Namespace
