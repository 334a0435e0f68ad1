Namespace GUIExtensions
    ''' <summary>
    ''' A small modeless window showing a status line and a progress bar while the caller works on
    ''' the UI thread. It shows itself when created; each setter repaints it at once, because the
    ''' caller's thread does not return to the message loop until Close.
    ''' </summary>
    Public Class ProgressWindow
        Inherits IconForm

        Private ReadOnly Status As New Label
        Private ReadOnly Bar As New ProgressBar

        Public Sub New()
            MyBase.New()
            Text = "Bitte warten..."
            FormBorderStyle = FormBorderStyle.FixedDialog
            ControlBox = False
            ShowInTaskbar = False
            StartPosition = FormStartPosition.CenterScreen
            ClientSize = New Size(320, 64)
            Status.SetBounds(8, 8, 304, 20)
            Bar.SetBounds(8, 32, 304, 20)
            Controls.Add(Status)
            Controls.Add(Bar)
            Show()
            Repaint()
        End Sub

        Public Sub SetStatusText(ByVal Text As String)
            Status.Text = Text
            Repaint()
        End Sub

        ''' <summary>
        ''' Percent from 0 to 100; values outside are clamped.
        ''' </summary>
        Public Sub SetProgress(ByVal Percent As Integer)
            Bar.Value = Math.Max(0, Math.Min(100, Percent))
            Repaint()
        End Sub

        ''' <summary>Paints the window and its controls now, without the message loop.</summary>
        Private Sub Repaint()
            Refresh()
            Status.Refresh()
            Bar.Refresh()
        End Sub
    End Class
End Namespace
