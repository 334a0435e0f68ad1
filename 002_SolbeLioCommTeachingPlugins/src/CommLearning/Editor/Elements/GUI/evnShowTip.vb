Namespace CommLearning.Editor.Elements.GUI
    Friend NotInheritable Class evnShowTip
        Inherits SolbeLio.CommTeaching.GUIExtensions.IconDialog

        Public Sub New()
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' The box starts empty, so OK replaces any existing text, even with an empty string.
        ''' </summary>
        Public Overloads Shared Sub ShowAndReturn(ByVal Ac As VideoController.BrakePoint.GraphicItem.Action)
            Dim dia As New evnShowTip
            If dia.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Ac.WizardOrBalloonOrMessageText = dia.TextBox1.Text
            End If
        End Sub
    End Class
End Namespace
