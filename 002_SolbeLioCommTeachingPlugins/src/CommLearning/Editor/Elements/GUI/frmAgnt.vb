Namespace CommLearning.Editor.Elements.GUI
Public Class frmAgnt

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Copies the text fields and the radio button state into the Agnt instance's fields. Values
    ''' the user entered reach the element only when this method is called.
    ''' </summary>
    Friend Sub ClosingForm(ByVal TAgnt As Agnt)

        TAgnt._Cap = txtCap.Text
        TAgnt._Text = txtText.Text
        TAgnt._SetOnStart = rbImmd.Checked

    End Sub


    ''' <summary>
    ''' While rbImmd is checked, the caption field and its label are disabled. They are enabled
    ''' again when it is cleared.
    ''' </summary>
    Private Sub rbImmd_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbImmd.CheckedChanged

        If rbImmd.Checked Then
            txtCap.Enabled = False
            lblCap.Enabled = False
        Else
            txtCap.Enabled = True
            lblCap.Enabled = True
        End If


    End Sub
End Class
End Namespace
