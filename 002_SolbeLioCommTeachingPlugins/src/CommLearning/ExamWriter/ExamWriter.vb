' A docked window for picking networked computers that are selected in a room view and sending
' them a task: a rich-text question plus timeout, folder and size settings. RefreshList rebuilds
' the computer list with each computer's logged-on member and course status, and it runs again
' whenever the room view selection, a member logon or logoff, or a start or stop event from the
' plugin changes that status. Ticks in the list decide which computers Button3 sends the task to,
' and ComputerListView_ItemCheck refuses ticks on rows whose status does not allow a start. The
' chosen folder is stored back on the plugin so it is offered again next time.
Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking

Namespace CommLearning.ExamWriter
    Partial Friend NotInheritable Class ExamWriter
        Inherits Docking.DockChild

        ''' <summary>
        ''' The plugin passed in supplies the room view, group plugin, saved folder and the set of
        ''' computers already working, and every handler below reads them through it.
        ''' </summary>
        Public Sub New(ByVal C As SolbeLio.CommTeaching.Plugins.CommLearning.CommLearningPlugin)
            MyBase.New()

            'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
            InitializeComponent()

            'Nun können Sie weitere Initialisierungen nach dem InitializeComponent()-Aufruf hinzufügen.
            Connection = C
            ' These fields are declared WithEvents, so assigning them is what connects the Handles
            ' clauses below; until then no selection or logon events reach this window.
            Roomview = Connection.Roomview
            CommGroup = Connection.CommGroup

            ' A saved folder replaces the designer's text only when one has been stored.
            If C.ExamWriterPath <> "" Then FileLocation.Text = C.ExamWriterPath
        End Sub

        Private WithEvents Roomview As SolbeLio.CommTeaching.Plugins.Roomview.RoomviewPlugin
        Private WithEvents CommGroup As SolbeLio.CommTeaching.Plugins.CommGroup.CommGroupPlugin

        Private WithEvents Connection As CommLearningPlugin

        Private Sub Roomview_SelectedPCsChanged() Handles Roomview.SelectedComputersChanged
            RefreshList()
        End Sub

        ''' <summary>
        ''' Rebuilds every row from scratch, so manual ticks are replaced by the ticks the status
        ''' allows. Each row gets exactly two subitems after the computer key: member text and
        ''' status text.
        ''' </summary>
        Public Sub RefreshList()
            ComputerListView.BeginUpdate()
            ComputerListView.Items.Clear()

            Dim M As ListViewItem
            Dim Computer As SolbeLio.CommTeaching.Engine.Networking.CommNetworking.CommSocket
            Dim Member As SolbeLio.CommTeaching.Plugins.CommGroup.CommGroupPlugin.Group.Member

            ' Only computers currently selected in the room view are listed.
            For Each Computer In Connection.Roomview.GetSelectedCommSockets.Values
                M = New ListViewItem(Computer.OwnKey)
                If Connection.CommGroup.ComputersWithMemberLoggedOn.Contains(Computer.OwnKey) Then
                    Member = Connection.CommGroup.GetMemberForComputer(Computer)
                    ' A member that could not be found or that is flagged IsntLocal is shown the
                    ' same as no member.
                    If Not Member Is Nothing AndAlso Not Member.IsntLocal Then
                        ' A member logged on to exactly one computer counts as started. A member
                        ' on several computers still counts on a computer that is already working.
                        ' For example, a member on two computers, neither of them working, gives
                        ' both rows the "mehreren Computern" status, unticked.
                        If Member.ComputersLoadedOn.Count = 1 OrElse Connection.ComputersWritingExam.ContainsValue(Computer) Then
                            M.SubItems.Add(Member.Name & " (Gruppe: " & Member.Parent.Name & ")")
                            If Connection.ComputersWritingExam.ContainsValue(Computer) Then
                                M.SubItems.Add("Kurs gestartet, Aufgaben werden bearbeitet")
                                M.Checked = True
                            Else
                                M.SubItems.Add("Kurs gestartet")
                                M.Checked = True
                            End If
                        Else
                            M.SubItems.Add("(Benutzer auf zu vielen Computer angemeldet)")
                            M.SubItems.Add("Benutzer auf mehreren Computern angemeldet")
                            M.Checked = False
                        End If
                    Else
                        M.SubItems.Add("(Kein Mitglied angemeldet)")
                        M.SubItems.Add("Kurs nicht gestartet")
                        M.Checked = False
                    End If
                Else
                    M.SubItems.Add("(Kein Mitglied angemeldet)")
                    M.SubItems.Add("Kurs nicht gestartet")
                    M.Checked = False
                End If
                ComputerListView.Items.Add(M)
            Next
            ComputerListView.EndUpdate()
        End Sub

        ''' <summary>
        ''' Stores the chosen folder both in the text box and on the plugin, then refreshes the
        ''' results window if one is open so it reads the new folder.
        ''' </summary>
        Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
            Dim OpenDirectoryDialog As New GUIExtensions.OpenDirectoryDialog
            If OpenDirectoryDialog.ShowDialog(GUIExtensions.OpenDirectoryDialog.FolderBrowserFolder.Desktop) = DialogResult.OK Then
                FileLocation.Text = OpenDirectoryDialog.ReturnPath
                Connection.ExamWriterPath = OpenDirectoryDialog.ReturnPath
                If Not Connection.ResultsForm Is Nothing Then Connection.ResultsForm.RefreshResultList()
            End If
        End Sub

        ''' <summary>
        ''' Checks run in order (rows exist, at least one tick, usable folder, question text), and
        ''' any failure ends the click before anything is sent.
        ''' </summary>
        Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
            If ComputerListView.Items.Count = 0 Then
                MsgBox("Sie haben keinen verbundenen Computer in der Raumansicht markiert. Test kann nicht gestartet werden.", MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "Test kann nicht gestartet werden")
                Exit Sub
            End If

            Dim Computer As CommSocket
            Dim ComputerList As New SortedList
            Dim CI As ListViewItem

            ' Ticked rows whose key the base plugin no longer knows are dropped without a message.
            For Each CI In ComputerListView.CheckedItems
                If Connection.BasePlugin.ContainsComputer(CI.Text) Then ComputerList.Add(CI.Text, Connection.BasePlugin.GetComputer(CI.Text))
            Next

            If ComputerList.Count = 0 Then
                MsgBox("Sie müssen in der oberen Liste mindestens einen Computer, auf dem ein Test geschrieben werden soll, anhaken.", MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "Kein verbundener Computer ausgewählt")
                Exit Sub
            End If

            Dim Dir As IO.DirectoryInfo

            ' The DirectoryInfo constructor only rejects malformed paths. Whether the folder
            ' exists is not checked here.
            Try
                Dir = New IO.DirectoryInfo(FileLocation.Text)
            Catch ex As Exception
                MsgBox("Beim Versuch, den Ordner zu öffnen ist ein Fehler aufgetreten. Bitte wählen Sie einen anderen Ordner aus und überprüfen Sie die Verfügbarkeit des Ordners.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Ungültiger Ordner")
                Exit Sub
            End Try


            ' An empty question is allowed once the user confirms it.
            If Me.Question.RTFControl.Text = "" Then
                If MsgBox("Sie haben keinen Aufgabentext eingegeben. Möchten Sie dennoch fortfahren?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Kein Text eingegeben") = MsgBoxResult.No Then Exit Sub
            End If

            ' The question goes as UTF-16 bytes of its RTF. The command joins six fields with
            ' "~[]~": WriteExam, the auto-close flag, the timeout, the folder, the size-limit flag
            ' and the size limit. With True, 1.5, C:\Tests, False and 100 it gives
            ' "WriteExam~[]~True~[]~1.5~[]~C:\Tests~[]~False~[]~100". Invariant formatting keeps
            ' "1.5" from becoming "1,5" under a German culture. One message is built and sent to
            ' all computers.
            Dim SendableData As New CommData(Connection.Name, System.Text.Encoding.Unicode.GetBytes(GUIExtensions.RTFEditor.GetRtf(Me.Question.RTFControl)), "WriteExam~[]~" & AutoCloseSession.Checked.ToString & "~[]~" & CDbl(SessionTimeOut.Value).ToString(System.Globalization.NumberFormatInfo.InvariantInfo) & "~[]~" & FileLocation.Text & "~[]~" & LimitSize.Checked.ToString & "~[]~" & Decimal.ToInt32(SizeLimit.Value).ToString(System.Globalization.NumberFormatInfo.InvariantInfo), True, True)
            For Each Computer In ComputerList.Values
                ' Computers the plugin already lists by key as working are skipped, so they do not
                ' get a second task.
                If Not Connection.ComputersWritingExam.Contains(Computer.OwnKey) Then
                    Computer.SendSomething(SendableData, Computer.StandardRemoteEndPoint, Connection.Name)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Starting or stopping on a computer changes its status text and tick, so the list is
        ''' rebuilt.
        ''' </summary>
        Private Sub Connection_ExamStarted(ByVal Computer As Engine.Networking.CommNetworking.CommSocket) Handles Connection.ExamStarted
            RefreshList()
        End Sub

        Private Sub Connection_ExamStopped(ByVal Computer As Engine.Networking.CommNetworking.CommSocket) Handles Connection.ExamStopped
            RefreshList()
        End Sub

        Private Sub ComputerListView_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ComputerListView.ItemCheck
            ' Only a new tick is checked. Unticking is always allowed.
            If e.NewValue = CheckState.Checked Then
                ' RefreshList always adds two subitems, so index 2 holds the status text. These
                ' checks compare against the exact strings RefreshList writes, so the texts must
                ' change together.
                ' Mono's ListView does not take NewValue back, so a refused tick is also taken off
                ' once the click is done.
                If ComputerListView.Items(e.Index).SubItems(2).Text = "Benutzer auf mehreren Computern angemeldet" Then
                    MsgBox("Auf dem Computer, den Sie anhaken möchten, ist ein Benutzer angemeldet, der auch auf anderen Computern angemeldet ist. Melden Sie entsprechend Benutzer ab, um das E-Learning zu starten.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Benutzer auf zu vielen Computern angemeldet")
                    e.NewValue = CheckState.Unchecked
                    ComputerListView.BeginInvoke(New Action(Of ListViewItem)(Sub(Item) Item.Checked = False), ComputerListView.Items(e.Index))
                    Exit Sub
                End If
                ' Rows without a status subitem, and rows whose status says no course is running,
                ' cannot be ticked.
                If ComputerListView.Items(e.Index).SubItems.Count < 3 OrElse ComputerListView.Items(e.Index).SubItems(2).Text = "Kurs nicht gestartet" OrElse ComputerListView.Items(e.Index).SubItems(2).Text = "Kurs auf mehreren Computern gestartet" Then
                    MsgBox("Auf dem Computer, den Sie anhaken möchten, ist kein Kurs gestartet. " & vbCrLf & vbCrLf & "Erstellen Sie in der Gruppenverwaltung (""Gruppen verwalten"" unter ""Gruppenverwaltung"" in der Aufgabenliste) eine Gruppe mit ein oder mehreren Mitgliedern. " & vbCrLf & vbCrLf & "Melden Sie diese anschließend mit der Aufgabe ""Kurs starten"" in der Aufgabenliste unter der Rubrik ""Gruppenverwaltung"" an.", MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "Kein Mitglied angemeldet")
                    e.NewValue = CheckState.Unchecked
                    ComputerListView.BeginInvoke(New Action(Of ListViewItem)(Sub(Item) Item.Checked = False), ComputerListView.Items(e.Index))
                    Exit Sub
                End If
            End If
        End Sub

        ''' <summary>
        ''' Snaps the timeout to the nearest quarter. For example, 1.3 times 4 is 5.2, CInt gives 5,
        ''' and 5 / 4 gives 1.25. Setting Value raises this event again, but a quarter value matches
        ''' the first case, so it stops there.
        ''' </summary>
        Private Sub SessionTimeOut_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SessionTimeOut.ValueChanged
            Select Case (SessionTimeOut.Value Mod 1)
                Case 0, 0.25, 0.5, 0.75
                Case Else
                    SessionTimeOut.Value = CInt(SessionTimeOut.Value * 4) / 4
            End Select
        End Sub

        ''' <summary>
        ''' Logoff, logon, relogon and new bindings all change which member sits at which computer,
        ''' so each rebuilds the list.
        ''' </summary>
        Private Sub CommGroup_RemoteLogoff(ByVal computer As CommSocket, ByVal member As SolbeLio.CommTeaching.Plugins.CommGroup.CommGroupPlugin.Group.Member, ByVal computerAvailable As Boolean) Handles CommGroup.RemoteLogoff
            RefreshList()
        End Sub

        Private Sub CommGroup_RemoteLogon(ByVal computer As CommSocket, ByVal member As SolbeLio.CommTeaching.Plugins.CommGroup.CommGroupPlugin.Group.Member) Handles CommGroup.RemoteLogon
            RefreshList()
        End Sub

        Private Sub CommGroup_RemoteReLogon(ByVal computer As CommSocket, ByVal member As SolbeLio.CommTeaching.Plugins.CommGroup.CommGroupPlugin.Group.Member) Handles CommGroup.RemoteReLogon
            RefreshList()
        End Sub

        Private Sub CommGroup_NewBinding(ByVal SenderSocket As CommSocket, ByVal member As SolbeLio.CommTeaching.Plugins.CommGroup.CommGroupPlugin.Group.Member) Handles CommGroup.NewBinding
            RefreshList()
        End Sub

        ''' <summary>
        ''' Help needs the help plugin. Without it, only a message explains how to add it.
        ''' </summary>
        Private Sub HelpControl1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpControl1.Click
            If Connection.HelpPlug Is Nothing Then
                MsgBox("Die Hilfe ist nicht verfügbar, bitte wenden Sie sich an Ihren Administrator oder fügen Sie das Hilfe- Plugin mit dem Pluginmanager unter ""Extras"", ""Optionen..."" unter ""Plugins"" ein.", MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, "Hilfe nicht verfügbar")
            Else
                Connection.HelpPlug.ShowContent(Connection.UseExamWriter)
            End If
        End Sub

        ''' <summary>
        ''' The timeout only matters when sessions close automatically, so it is editable only then.
        ''' </summary>
        Private Sub AutoCloseSession_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoCloseSession.CheckedChanged
            SessionTimeOut.Enabled = AutoCloseSession.Checked
        End Sub

        ''' <summary>
        ''' Likewise, the size limit can be edited only while limiting is switched on.
        ''' </summary>
        Private Sub LimitSize_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LimitSize.CheckedChanged
            SizeLimit.Enabled = LimitSize.Checked
        End Sub
    End Class
End Namespace
