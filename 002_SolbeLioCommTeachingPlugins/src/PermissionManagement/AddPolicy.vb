' A docked dialog for entering a policy; its OK handler cancels closing when a field is empty or a
' registry value is not an integer.
Imports SolbeLio.CommTeaching.GUIExtensions

Namespace PermissionManagement
Public Class AddPolicy
    Inherits SolbeLio.CommTeaching.Docking.DockChild

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Private Sub DialogControl1_OkClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DialogControl1.OkClicked
        ' All listed fields must be non-empty; setting e.Cancel keeps the dialog open for
        ' correction.
        If txtSupportedBy.Text = "" OrElse txtValueOn.Text = "" OrElse txtValueName.Text = "" OrElse txtName.Text = "" _
                OrElse txtKey.Text = "" OrElse txtDescr.Text = "" OrElse txtCat.Text = "" Then
            MsgBox("Sie haben nicht alle Felder ausgefüllt. Bitte tragen Sie in jedes Feld einen Wert ein.", MsgBoxStyle.Exclamation, "Nicht alle Felder ausgefüllt")
            e.Cancel = True
            Exit Sub
        End If
        Try
            ' The results are discarded: these calls only check that both values are integers,
            ' e.g. "1" passes while "1.5" or "" throws.
            Integer.Parse(txtValueOn.Text)
            Integer.Parse(txtValueOff.Text)
        Catch ex As Exception
            MsgBox("Der Wert im Feld ""Registry- Wert, aktiviert"" " _
                    & "ist fehlerhaft oder Ihre Regions- und Sprachoptionen sind fehlerhaft.", MsgBoxStyle.Exclamation, "Wert fehlerhaft")
            ' Any parse failure also cancels OK.
            e.Cancel = True
        End Try
    End Sub
End Class
End Namespace
