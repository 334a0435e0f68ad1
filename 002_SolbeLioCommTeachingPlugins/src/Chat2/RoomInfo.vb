' Docked panel for entering a room name that rejects the '±' character as it is typed.
Imports SolbeLio.CommTeaching.Docking
Imports System.ComponentModel
Imports SolbeLio.CommTeaching.Protocol
Imports SolbeLio.CommTeaching.EventArguments

Namespace Chat2
Public Class RoomInfo
    Inherits DockChild

    Public Sub New()
        MyBase.new()

        'Dieser Aufruf ist für den Windows-Formular-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    Private Sub txtRoom_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRoom.TextChanged
        ' Every occurrence is stripped after the warning; reassigning Text raises TextChanged
        ' again, but the second pass finds none and stops.
        If txtRoom.Text.IndexOf("±") > -1 Then
            MsgBox("Der Raumname darf nicht da Zeichen '±' enthalten.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Ungültiges Zeichen")
            txtRoom.Text = txtRoom.Text.Replace("±", "")
        End If
    End Sub
End Class
End Namespace
