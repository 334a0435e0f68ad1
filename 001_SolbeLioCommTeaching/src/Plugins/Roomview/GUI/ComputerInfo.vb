Namespace Plugins.Roomview.GUI
    ''' <summary>
    ''' Infokarte eines Computers für die Sprechblase der Standardansicht: Name, Benutzer,
    ''' Betriebssystem und Verbindung, nur zum Lesen.
    ''' </summary>
    Friend NotInheritable Class ComputerInfo
        Inherits Panel

        Friend txtAlias, txtUserName, txtOS, txtInfo As TextBox

        Public Sub New()
            Size = New Size(272, 124)
            txtAlias = AddLine("Name:", 0, 16)
            txtUserName = AddLine("Benutzer:", 20, 16)
            txtOS = AddLine("Betriebssystem:", 40, 16)
            txtInfo = AddLine("Verbindung:", 60, 60)
            txtInfo.Multiline = True
        End Sub

        Private Function AddLine(ByVal Caption As String, ByVal Top As Integer, ByVal Height As Integer) As TextBox
            Dim Lbl As New Label With {.Text = Caption, .Bounds = New Rectangle(0, Top, 96, 16)}
            Dim Txt As New TextBox With {.Bounds = New Rectangle(96, Top, Width - 96, Height), .ReadOnly = True, _
                .BorderStyle = BorderStyle.None, .BackColor = SystemColors.Info}
            Txt.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            Controls.Add(Lbl)
            Controls.Add(Txt)
            Return Txt
        End Function
    End Class
End Namespace
