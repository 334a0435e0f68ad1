Namespace Plugins.Logging
    ''' <summary>
    ''' The event list filter. Each box filters one column by part of its text; an empty box lets
    ''' every entry through. LoggingPlugin.RefreshFehlerListe fills the boxes' lists with the values
    ''' seen and reads their texts: 1 computer, 2 plugin, 3 type, 4 code, 5 event, 6 tip, 7 room,
    ''' 8 date.
    ''' </summary>
    Friend Class frmFilter
        Inherits GUIExtensions.IconDialog

        Friend ComboBox1, ComboBox2, ComboBox3, ComboBox4, ComboBox5, ComboBox6, ComboBox7, ComboBox8 As ComboBox
        Friend DialogControl1 As GUIExtensions.DialogControl

        Public Sub New()
            MyBase.New()
            Text = "Liste filtern"
            Font = New Font("Tahoma", 8.0!)
            ClientSize = New Size(360, 48 + 8 * 26 + 40)
            Dim Hint As New Label With {.Text = "Es werden nur Ereignisse angezeigt, die in jeder Spalte den eingegebenen Text enthalten. Leere Felder filtern nicht.", .Bounds = New Rectangle(8, 8, 344, 36)}
            Controls.Add(Hint)
            Dim Captions() As String = {"Computer:", "Plugin:", "Typ:", "Code:", "Ereignis:", "Tipp:", "Raum:", "Datum:"}
            Dim Boxes(7) As ComboBox
            For i As Integer = 0 To 7
                Controls.Add(New Label With {.Text = Captions(i), .Bounds = New Rectangle(8, 51 + i * 26, 80, 20)})
                Boxes(i) = New ComboBox With {.Bounds = New Rectangle(96, 48 + i * 26, 256, 21), .TabIndex = i}
                Controls.Add(Boxes(i))
            Next
            ComboBox1 = Boxes(0) : ComboBox2 = Boxes(1) : ComboBox3 = Boxes(2) : ComboBox4 = Boxes(3)
            ComboBox5 = Boxes(4) : ComboBox6 = Boxes(5) : ComboBox7 = Boxes(6) : ComboBox8 = Boxes(7)
            DialogControl1 = New GUIExtensions.DialogControl With {.Dock = DockStyle.Bottom, .TabIndex = 8}
            Controls.Add(DialogControl1)
        End Sub
    End Class
End Namespace
