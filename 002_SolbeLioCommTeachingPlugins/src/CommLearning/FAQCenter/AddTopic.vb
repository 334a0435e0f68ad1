' Form for entering a new FAQ topic name. It warns about a backslash in the name and replaces it
' with a forward slash.
Imports SolbeLio.CommTeaching.GUIExtensions

Namespace CommLearning.FAQCenter
    Friend Class AddTopic
        Inherits IconForm
#Region " Formular Eigenschaften "

#End Region

#Region " Private Eigenschaften "

#End Region

#Region " Konstruktor "

#End Region

#Region " Serialisierungs- und Datenbankprozeduren "

#End Region

        Private Sub NewName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewName.TextChanged
            ' Runs on every change, so pasted text is caught as well. Setting Text raises this
            ' event again, but no backslash is left at that point.
            If NewName.Text.IndexOf("\") > -1 Then
                MsgBox("Der Name darf nicht das Zeichen ""\"" enthalten!", MsgBoxStyle.Information, "Falscher Name")
                NewName.Text = NewName.Text.Replace("\", "/")
            End If
        End Sub
    End Class
End Namespace
