Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking

Namespace PermissionManagement
    ''' <summary>
    ''' Panel of "Kommando ausführen": runs a command line on the marked computers with a user
    ''' logged on; the lines used are kept in the list.
    ''' </summary>
    Friend NotInheritable Class RemoteExecutePanel
        Inherits Docking.DockChild

        Private ReadOnly Myc As PermissionManagementPlugin
        Friend ReadOnly ComboBox1 As New ComboBox
        Private WithEvents cmdExecute As New Button With {.Text = "Ausführen", .FlatStyle = FlatStyle.Flat}

        Public Sub New(ByVal Mycs As PermissionManagementPlugin)
            MyBase.New()
            Myc = Mycs
            Text = "Kommando ausführen"
            Dim Title As New Label With {.Text = "Kommando:", .Location = New Point(0, 0), .Size = New Size(208, 16)}
            ComboBox1.SetBounds(0, 18, 208, 21)
            cmdExecute.SetBounds(120, 44, 88, 23)
            ' The button comes before the combo box: under Mono a combo box added first keeps the button from
            ' being clicked.
            MainForm.Controls.AddRange(New Control() {Title, cmdExecute, ComboBox1})
            MainForm.Size = New Size(208, 68)
        End Sub

        Private Sub cmdExecute_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdExecute.Click
            Dim Line As String = ComboBox1.Text.Trim
            If Line = "" Then
                MsgBox("Bitte geben Sie ein Kommando ein.", MsgBoxStyle.Exclamation, "Kein Kommando")
                Exit Sub
            End If
            Dim Sent As Integer
            For Each Computer As CommSocket In Myc.Roomview.GetSelectedCommSockets.Values
                If Myc.BasePlug.ComputerLoggedOn(Computer) Then
                    Computer.SendSomething(Command.FromData("ExecuteCommand", Myc.Name, New Argument("Command", Line)), Computer.StandardRemoteEndPoint, Myc.Name)
                    Sent += 1
                Else
                    MsgBox("Auf dem Computer " & Computer.OwnKey & " ist kein Benutzer angemeldet. Deshalb wird das Kommando dort nicht ausgeführt.", MsgBoxStyle.Information, "Kein Benutzer angemeldet")
                End If
            Next
            If Sent > 0 AndAlso Not ComboBox1.Items.Contains(Line) Then ComboBox1.Items.Insert(0, Line)
            Dim Host As Form = MainForm.FindForm
            If Host IsNot Nothing Then Host.DialogResult = DialogResult.OK
        End Sub
    End Class
End Namespace
