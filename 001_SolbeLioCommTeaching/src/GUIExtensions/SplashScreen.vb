Namespace GUIExtensions
    ''' <summary>
    ''' The borderless start window shown while the teacher program loads a user: product name,
    ''' edition and a loading line.
    ''' </summary>
    Public Class SplashScreen
        Inherits IconForm

        Public Sub New()
            MyBase.New()
            FormBorderStyle = FormBorderStyle.None
            StartPosition = FormStartPosition.CenterScreen
            ShowInTaskbar = False
            TopMost = True
            ClientSize = New Size(400, 160)
            BackColor = SystemColors.Window
            Dim Title As New Label With {.Text = Plugins.CommBase.Localization.CurrentSoftwareName, .Font = New Font("Tahoma", 20.0!, FontStyle.Bold), .Bounds = New Rectangle(16, 24, 368, 40)}
            Dim Edition As New Label With {.Text = Plugins.CommBase.Localization.CurrentEditionName, .Font = New Font("Tahoma", 9.0!), .Bounds = New Rectangle(16, 68, 368, 20)}
            Dim Loading As New Label With {.Text = "Wird geladen...", .Font = New Font("Tahoma", 8.0!), .Bounds = New Rectangle(16, 124, 368, 20)}
            Controls.AddRange(New Control() {Title, Edition, Loading})
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            e.Graphics.DrawRectangle(SystemPens.ControlDark, 0, 0, ClientSize.Width - 1, ClientSize.Height - 1)
        End Sub
    End Class
End Namespace
