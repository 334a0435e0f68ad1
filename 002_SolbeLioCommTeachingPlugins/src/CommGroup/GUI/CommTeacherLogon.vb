Imports SolbeLio.CommTeaching.Docking
Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking
Imports SolbeLio.CommTeaching.Extensions.Collections

Namespace CommGroup.GUI
    ''' <summary>
    ''' The panel of "Kurs starten": the groups with their members to tick and the options of the
    ''' course. A whole group alone starts LogonGroup (the pupils see only that group); any other
    ''' choice starts LogonCustomGroup with the ticked members. The course starts on the computers
    ''' chosen in the room view that have no member logged on yet.
    ''' </summary>
    Friend NotInheritable Class CommTeacherLogon
        Inherits DockChild

        Private Connection As CommGroupPlugin
        Private WithEvents tvMembers As New TreeView
        Private chkChoose As New CheckBox
        Private chkTimeLimit As New CheckBox
        Private numMinutes As New NumericUpDown
        Private chkForce As New CheckBox
        Private chkBindToSid As New CheckBox
        Private chkMultiLogon As New CheckBox
        Private WithEvents HelpControl1 As New GUIExtensions.HelpControl
        Private WithEvents cmdStart As New Button

        Public Sub New(ByVal Connection As CommGroupPlugin)
            MyBase.New()
            Me.Connection = Connection
            Text = "Kurs starten"
            MainForm.Size = New Size(240, 336)
            Dim lbl As New Label
            lbl.Text = "Gruppe oder Mitglieder:"
            lbl.SetBounds(0, 0, 240, 16)
            tvMembers.CheckBoxes = True
            tvMembers.SetBounds(0, 16, 240, 160)
            MainForm.Controls.Add(lbl)
            MainForm.Controls.Add(tvMembers)
            Dim Options() As CheckBox = {chkChoose, chkTimeLimit, chkForce, chkBindToSid, chkMultiLogon}
            Dim Texts() As String = {"Benutzername frei wählbar", "Zeitbegrenzung (Min.):", "Anmeldung erzwingen", "An Windows- Benutzer binden", "Mehrfachanmeldung erlauben"}
            For i As Integer = 0 To 4
                Options(i).Text = Texts(i)
                Options(i).FlatStyle = FlatStyle.Popup
                Options(i).SetBounds(0, 184 + 22 * i, CInt(IIf(i = 1, 172, 240)), 18)
                MainForm.Controls.Add(Options(i))
            Next
            numMinutes.SetBounds(176, 206, 64, 20)
            numMinutes.Minimum = 1
            numMinutes.Maximum = 1440
            numMinutes.Value = 45
            HelpControl1.SetBounds(0, 312, 24, 24)
            cmdStart.Text = "Starten"
            cmdStart.FlatStyle = FlatStyle.Popup
            cmdStart.SetBounds(152, 312, 88, 24)
            MainForm.Controls.AddRange(New Control() {numMinutes, HelpControl1, cmdStart})
        End Sub

        ''' <summary>Lists the groups and members again; KeepChecks keeps what was ticked.</summary>
        Public Sub ReDoList(ByVal KeepChecks As Boolean)
            Dim Checked As New ArrayList
            If KeepChecks Then
                For Each GN As TreeNode In tvMembers.Nodes
                    If GN.Checked Then Checked.Add(GN.Tag)
                    For Each MN As TreeNode In GN.Nodes
                        If MN.Checked Then Checked.Add(MN.Tag)
                    Next
                Next
            End If
            tvMembers.Nodes.Clear()
            For Each G As CommGroupPlugin.Group In Connection.Groups.Values
                Dim GN As TreeNode = tvMembers.Nodes.Add(G.Name)
                GN.Tag = G
                GN.Checked = Checked.Contains(G)
                For Each M As CommGroupPlugin.Group.Member In G.Members.Values
                    Dim MN As TreeNode = GN.Nodes.Add(M.Name)
                    MN.Tag = M
                    MN.Checked = Checked.Contains(M)
                Next
            Next
            tvMembers.ExpandAll()
        End Sub

        Private Sub tvMembers_AfterCheck(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles tvMembers.AfterCheck
            ' A ticked group ticks all its members.
            If e.Action <> TreeViewAction.Unknown AndAlso TypeOf e.Node.Tag Is CommGroupPlugin.Group Then
                For Each MN As TreeNode In e.Node.Nodes
                    MN.Checked = e.Node.Checked
                Next
            End If
        End Sub

        Private Sub cmdStart_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdStart.Click
            Dim Groups As New ArrayList
            Dim Members As New List
            For Each GN As TreeNode In tvMembers.Nodes
                If GN.Checked Then Groups.Add(GN.Tag)
                For Each MN As TreeNode In GN.Nodes
                    If MN.Checked Then Members.Add(MN.Text & "±" & GN.Text, MN.Tag)
                Next
            Next
            Dim PCs As New List
            For Each PC As CommSocket In Connection.Roomview.GetSelectedCommSockets.Values
                If Not Connection.ComputersWithMemberLoggedOn.Contains(PC.OwnKey) Then PCs.Add(PC.OwnKey, PC)
            Next
            Dim Minutes As Integer = CInt(IIf(chkTimeLimit.Checked, numMinutes.Value, 0))
            If Groups.Count = 1 AndAlso Members.Count = CType(Groups(0), CommGroupPlugin.Group).Members.Count Then
                Connection.LogonGroup(Groups(0), PCs, chkChoose.Checked, Minutes, chkForce.Checked, chkBindToSid.Checked, chkMultiLogon.Checked)
            ElseIf Members.Count > 0 Then
                Connection.LogonCustomGroup(Members, PCs, chkChoose.Checked, Minutes, chkForce.Checked, chkBindToSid.Checked, chkMultiLogon.Checked)
            Else
                MsgBox("Bitte wählen Sie eine Gruppe oder die Mitglieder aus, die angemeldet werden sollen.", MsgBoxStyle.Exclamation, "Keine Mitglieder gewählt")
                Exit Sub
            End If
            MainForm.FindForm.DialogResult = DialogResult.OK
        End Sub

        Private Sub HelpControl1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HelpControl1.Click
            If Connection.HelpPlug Is Nothing Then
                MsgBox("Die Hilfe ist nicht verfügbar, bitte wenden Sie sich an Ihren Administrator oder fügen Sie das Hilfe- Plugin mit dem Pluginmanager unter ""Extras"", ""Optionen..."" unter ""Plugins"" ein.", MsgBoxStyle.Critical, "Hilfe nicht verfügbar")
            Else
                Connection.HelpPlug.ShowContent(Connection.StartAndStopCourse)
            End If
        End Sub
    End Class
End Namespace
