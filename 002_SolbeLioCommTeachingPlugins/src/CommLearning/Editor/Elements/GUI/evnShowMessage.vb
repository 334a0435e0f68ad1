' Edits an action's message text in a modal dialog, and writes the edited text back to the action
' only when the user closes the dialog with OK.
Namespace CommLearning.Editor.Elements.GUI
    Friend NotInheritable Class evnShowMessage
        Inherits SolbeLio.CommTeaching.GUIExtensions.IconDialog

        Public Sub New()
            InitializeComponent()
        End Sub

        Public Overloads Shared Sub ShowAndReturn(ByVal Ac As VideoController.BrakePoint.GraphicItem.Action)
            Using dia As New evnShowMessage
                ' When the action has no text, the box keeps whatever text the dialog was built
                ' with.
                If Ac.WizardOrBalloonOrMessageText IsNot Nothing Then
                    dia.txtMessage.Text = Ac.WizardOrBalloonOrMessageText
                End If
                If dia.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Ac.WizardOrBalloonOrMessageText = dia.txtMessage.Text
                End If
            End Using
        End Sub

    End Class

End Namespace
