''' <summary>
''' The about box (? > Info...): product, edition and the maker.
''' </summary>
Friend NotInheritable Class frmAbout
    Inherits SolbeLio.CommTeaching.GUIExtensions.IconDialog

    Public Sub New()
        MyBase.New()
        Dim Product As String = "SolbeLio " & Plugins.CommBase.Localization.CurrentSoftwareName
        Text = "Info über " & Product
        Font = New Font("Tahoma", 8.0!)
        ClientSize = New Size(327, 164)
        Dim Title As New Label With {.Text = Product, .Font = New Font("Tahoma", 14.0!, FontStyle.Bold), .Bounds = New Rectangle(8, 8, 311, 28)}
        Dim Info As New Label With {.Bounds = New Rectangle(8, 44, 311, 72), .Text = _
            "Edition: " & Plugins.CommBase.Localization.CurrentEditionName & vbNewLine & vbNewLine & _
            "© SolbeLio. Alle Rechte vorbehalten."}
        Dim Buttons As New GUIExtensions.DialogControl With {.Dock = DockStyle.Bottom, .OKText = "&OK", .CancelEnabled = False}
        Controls.AddRange(New Control() {Title, Info, Buttons})
    End Sub
End Class
