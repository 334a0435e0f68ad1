' Edits a unit's description, its visit limit and an attached file path, and writes them into a
' PInfo element when ClosingForm is called. The checkbox only enables the limit spinner, and
' browsing only fills the path box; BinData is rebuilt from that text at close.
Namespace CommLearning.Editor.Elements.GUI
Public Class frmPInfo
    Inherits SolbeLio.CommTeaching.Docking.DockChild

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Overloads Sub ClosingForm(ByVal tag As PInfo)
        tag.CurrentUnit.Description = txtDesc.Text
        If chkLimitUse.Checked Then
            tag.CurrentUnit.MaxVisitCount = Decimal.ToByte(UseLimit.Value)
        Else : tag.CurrentUnit.MaxVisitCount = 0
        End If
        tag.BinData.Clear()
        ' Text with no backslash, such as an empty box, leaves BinData empty. Otherwise the key is
        ' the name after the last backslash, so "C:\a\b.png" gives "b.png".
        If txtPath.Text.LastIndexOf("\") <> -1 Then
            tag.BinData.Add(txtPath.Text.Substring(txtPath.Text.LastIndexOf("\") + 1), txtPath.Text)
        End If
    End Sub

    Private Sub cmdBrow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBrow.Click
        If ofd.ShowDialog = DialogResult.OK Then
            txtPath.Text = ofd.FileName
        End If
    End Sub

    Private Sub chkLimitUse_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLimitUse.CheckedChanged
        UseLimit.Enabled = chkLimitUse.Checked
    End Sub
End Class
End Namespace
