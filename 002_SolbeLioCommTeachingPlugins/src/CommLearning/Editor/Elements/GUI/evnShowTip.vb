Namespace CommLearning.Editor.Elements.GUI
    Friend NotInheritable Class evnShowTip
        Inherits SolbeLio.CommTeaching.GUIExtensions.IconDialog

        Public Sub New()
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' The box starts with the existing text, and OK replaces it with the edited text.
        ''' </summary>
        Public Overloads Shared Sub ShowAndReturn(ByVal Ac As VideoController.BrakePoint.GraphicItem.Action)
            Using dia As New evnShowTip
                dia.TextBox1.Text = Ac.WizardOrBalloonOrMessageText
                If dia.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Ac.WizardOrBalloonOrMessageText = dia.TextBox1.Text
                End If
            End Using
        End Sub
    End Class
End Namespace
