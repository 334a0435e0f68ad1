' Edits an action's WizardOrBalloonOrMessageText in a modal dialog. ShowAndReturn preloads the
' current text into TextBox1 and writes the edited text back only when the dialog closes with OK.
Imports SolbeLio.CommTeaching.GUIExtensions
Imports SolbeLio.CommTeaching.CommLibrary
Imports SolbeLio.CommTeaching.CommLibrary.ComponentInterfaces

Namespace CommLearning.Editor.Elements.GUI
Friend NotInheritable Class evnSetAssistant
    Inherits IconDialog

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

    End Sub

    Public Shared Sub ShowAndReturn(ByVal Ac As VideoController.BrakePoint.GraphicItem.Action)
        Using e As New evnSetAssistant
        ' When the text is Nothing, the textbox keeps its designer default.
        If Ac.WizardOrBalloonOrMessageText IsNot Nothing Then
            e.TextBox1.Text = Ac.WizardOrBalloonOrMessageText
        End If
        Dim DR As System.Windows.Forms.DialogResult = e.ShowDialog()
        ' Any result other than OK leaves the action unchanged.
        If DR <> DialogResult.OK Then
            Exit Sub
        Else
            Ac.WizardOrBalloonOrMessageText = e.TextBox1.Text
        End If
        End Using

    End Sub
End Class
End Namespace
