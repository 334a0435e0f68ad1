Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking

Namespace PermissionManagement
    ''' <summary>
    ''' Panel of "Programm starten": asks the marked computers for their start menus, lists the
    ''' programs all of them have and starts the chosen one on them.
    ''' </summary>
    Friend NotInheritable Class frmStartProgramForm
        Inherits Docking.DockChild

        Private ReadOnly Myc As PermissionManagementPlugin
        Friend ListBox1 As New ListBox
        Friend ReadOnly ProgressBar1 As New ProgressBar
        Friend NumsLoaded, NumsToLoad As Integer
        Private ReadOnly chkForbidOthers As New CheckBox With {.Text = "Andere Programme beenden"}
        Private ReadOnly chkSaveSettings As New CheckBox With {.Text = "Auch nach neuer Anmeldung starten"}
        Private ReadOnly chkRestart As New CheckBox With {.Text = "Beendetes Programm neu starten"}
        Private WithEvents cmdStart As New Button With {.Text = "Starten", .FlatStyle = FlatStyle.Flat}

        Public Sub New(ByVal Mycs As PermissionManagementPlugin)
            MyBase.New()
            Myc = Mycs
            Text = "Programm starten"
            Dim Title As New Label With {.Text = "Programme der markierten Computer:", .Location = New Point(0, 0), .Size = New Size(208, 16)}
            ListBox1.SetBounds(0, 18, 208, 120)
            ProgressBar1.SetBounds(0, 142, 208, 12)
            chkForbidOthers.SetBounds(0, 160, 208, 16)
            chkSaveSettings.SetBounds(0, 178, 208, 16)
            chkRestart.SetBounds(0, 196, 208, 16)
            cmdStart.SetBounds(120, 218, 88, 23)
            MainForm.Controls.AddRange(New Control() {Title, ListBox1, ProgressBar1, chkForbidOthers, chkSaveSettings, chkRestart, cmdStart})
            MainForm.Size = New Size(208, 242)
            AddHandler ListBox1.DoubleClick, AddressOf cmdStart_Click
        End Sub

        ''' <summary>
        ''' Asks every marked computer for its start menu; the list fills as they arrive.
        ''' </summary>
        Public Shadows Sub Load()
            Dim Computers As Extensions.Collections.List = Myc.Roomview.GetSelectedCommSockets
            SyncLock Me
                ListBox1.Items.Clear()
                NumsLoaded = 0
                NumsToLoad = Computers.Count
                ProgressBar1.Value = 0
            End SyncLock
            For Each Computer As CommSocket In Computers.Values
                Computer.SendSomething(Command.FromData("LoadStartMenu", "Programmstarter", Myc.Name, True), Computer.StandardRemoteEndPoint, Myc.Name)
            Next
        End Sub

        Private Sub cmdStart_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdStart.Click
            If ListBox1.SelectedItem Is Nothing Then
                MsgBox("Bitte wählen Sie ein Programm aus der Liste.", MsgBoxStyle.Exclamation, "Kein Programm gewählt")
                Exit Sub
            End If
            Dim Start As Command = Command.FromData("StartProgram", Myc.Name, New Argument("Prog", ListBox1.SelectedItem.ToString), _
                New Argument("ForbidOthers", If(chkForbidOthers.Checked, "1", "0")), New Argument("SaveSettings", If(chkSaveSettings.Checked, "1", "0")), New Argument("Restart", If(chkRestart.Checked, "1", "0")))
            For Each Computer As CommSocket In Myc.Roomview.GetSelectedCommSockets.Values
                If Myc.BasePlug.ComputerLoggedOn(Computer) Then Computer.SendSomething(Start, Computer.StandardRemoteEndPoint, Myc.Name)
            Next
            Dim Host As Form = MainForm.FindForm
            If Host IsNot Nothing Then Host.DialogResult = DialogResult.OK
        End Sub
    End Class
End Namespace
