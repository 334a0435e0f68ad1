Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking
Imports SolbeLio.CommTeaching.GUIExtensions
Imports SolbeLio.CommTeaching.Plugins.CommGroup
Imports SolbeLio.CommTeaching.Plugins.CommLearning.Stats
Imports SolbeLio.CommTeaching.Plugins.CommLearning.Stats.GUI
Imports Crownwood.Magic.Menus

Namespace CommLearning.GUI
    Partial Public NotInheritable Class CommLearningMain

#Region "Pages"

        ''' <summary>
        ''' Shows page Index of the hidden tabs: 0 Vorbereiten, 1 Durchführen, 2 Nachbereiten.
        ''' </summary>
        Public Sub SetIndex(ByVal Index As Integer)
            TabControl1.SelectedIndex = Index
            If LastIndex <> Index Then TabControl1_SelectionChanged(TabControl1, EventArgs.Empty)
        End Sub

        Private Sub TabControl1_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TabControl1.SelectionChanged
            If LastIndex = TabControl1.SelectedIndex Then Exit Sub
            LastIndex = TabControl1.SelectedIndex
            If LastIndex = 1 Then
                RefreshStartUnitPage(True)
            ElseIf LastIndex = 2 Then
                RefreshStatsPage(Nothing)
            End If
        End Sub

        ''' <summary>
        ''' Rebuilds the list of the computers selected in the room view. With CopyItems the tree of
        ''' pages to release is copied again from the editor's tree; pages released before stay
        ''' checked.
        ''' </summary>
        Public Sub RefreshStartUnitPage(ByVal CopyItems As Boolean)
            If InvokeRequired Then
                BeginInvoke(New Action(Of Boolean)(AddressOf RefreshStartUnitPage), CopyItems)
                Exit Sub
            End If
            If CopyItems Then
                Dim Released As New ArrayList
                CollectChecked(UnitsToStart.Nodes, Released)
                UnitsToStart.SetRoot(UnitEditorTreeview.GetRoot)
                UnitsToStart.NoAdvancedChecking = False
                SetChecked(UnitsToStart.Nodes, Released)
                UnitsToStart.ExpandAll()
            End If

            ComputerListView.BeginUpdate()
            ComputerListView.Items.Clear()
            Dim M As ListViewItem
            Dim Member As CommGroupPlugin.Group.Member
            For Each Computer As CommSocket In Connection.Roomview.GetSelectedCommSockets.Values
                M = New ListViewItem(Computer.OwnKey)
                Member = Nothing
                If Connection.CommGroup IsNot Nothing AndAlso Connection.CommGroup.ComputersWithMemberLoggedOn.Contains(Computer.OwnKey) Then
                    Member = Connection.CommGroup.GetMemberForComputer(Computer)
                End If
                If Member Is Nothing OrElse Member.IsntLocal Then
                    M.SubItems.Add("(Kein Mitglied angemeldet)")
                    M.SubItems.Add("Kurs nicht gestartet")
                ElseIf Member.ComputersLoadedOn.Count = 1 OrElse Connection.ComputersWithELearningStarted.ContainsValue(Computer) Then
                    M.SubItems.Add(Member.Name & " (Gruppe: " & Member.Parent.Name & ")")
                    If Connection.ComputersWithELearningStarted.ContainsValue(Computer) Then
                        M.SubItems.Add("Kurs gestartet, E-Learning läuft")
                    Else
                        M.SubItems.Add("Kurs gestartet")
                    End If
                    M.Checked = True
                Else
                    M.SubItems.Add("(Benutzer auf zu vielen Computer angemeldet)")
                    M.SubItems.Add("Benutzer auf mehreren Computern angemeldet")
                End If
                ComputerListView.Items.Add(M)
            Next
            ComputerListView.EndUpdate()
        End Sub

        Private Shared Sub CollectChecked(ByVal Nodes As TreeNodeCollection, ByVal Released As ArrayList)
            For Each N As TreeNode In Nodes
                If N.Checked AndAlso N.Nodes.Count = 0 Then Released.Add(CType(N.Tag, Unit).DataBaseDirectory)
                CollectChecked(N.Nodes, Released)
            Next
        End Sub

        Private Shared Sub SetChecked(ByVal Nodes As TreeNodeCollection, ByVal Released As ArrayList)
            For Each N As TreeNode In Nodes
                N.Checked = N.Nodes.Count = 0 AndAlso Released.Contains(CType(N.Tag, Unit).DataBaseDirectory)
                SetChecked(N.Nodes, Released)
            Next
        End Sub

        Private Sub ComputerListView_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ComputerListView.ItemCheck
            If e.NewValue = CheckState.Checked Then
                If ComputerListView.Items(e.Index).SubItems(2).Text = "Benutzer auf mehreren Computern angemeldet" Then
                    MsgBox("Auf dem Computer, den Sie anhaken möchten, ist ein Benutzer angemeldet, der auch auf anderen Computern angemeldet ist. Melden Sie entsprechend Benutzer ab, um das E-Learning zu starten.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Benutzer auf zu vielen Computern angemeldet")
                    e.NewValue = CheckState.Unchecked
                ElseIf ComputerListView.Items(e.Index).SubItems(2).Text = "Kurs nicht gestartet" Then
                    MsgBox("Auf dem Computer, den Sie anhaken möchten, ist kein Kurs gestartet. " & vbCrLf & vbCrLf & "Erstellen Sie in der Gruppenverwaltung (""Gruppen verwalten"" unter ""Gruppenverwaltung"" in der Aufgabenliste) eine Gruppe mit ein oder mehreren Mitgliedern. " & vbCrLf & vbCrLf & "Melden Sie diese anschließend mit der Aufgabe ""Kurs starten"" in der Aufgabenliste unter der Rubrik ""Gruppenverwaltung"" an.", MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "Kein Mitglied angemeldet")
                    e.NewValue = CheckState.Unchecked
                End If
                ' Mono's ListView does not take NewValue back, so a refused tick is taken off once the click is done.
                If e.NewValue = CheckState.Unchecked Then ComputerListView.BeginInvoke(New Action(Of ListViewItem)(Sub(Item) Item.Checked = False), ComputerListView.Items(e.Index))
            End If
        End Sub

        ''' <summary>
        ''' Sends the released pages (the checked pages of UnitsToStart) with the four options to
        ''' every checked computer; its service asks back for the pages it lacks.
        ''' </summary>
        Private Sub cmdStartUnit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdStartUnit.Click
            If ComputerListView.CheckedItems.Count = 0 Then
                MsgBox("Sie müssen in der oberen Liste mindestens einen Computer, auf dem das E-Learning gestartet werden soll, anhaken.", MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "Kein Computer ausgewählt")
                Exit Sub
            End If
            Dim Released As New ArrayList
            CollectChecked(UnitsToStart.Nodes, Released)
            If Released.Count = 0 Then
                MsgBox("Sie müssen in der unteren Liste mindestens eine Seite anhaken, die freigegeben werden soll.", MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "Keine Seite ausgewählt")
                Exit Sub
            End If

            Dim Data As New CommData(Connection.Name, UnitsToStart.GetRoot.Save, "StartUnit/" & chkUnitsChosable.Checked & "/" & chkForbidLeave.Checked & "/" & chkForbidExit.Checked & "/" & If(chkEnableFAQCenter.Checked, "1", "0"), True, True)
            For Each CI As ListViewItem In ComputerListView.CheckedItems
                If Connection.BasePlugin.ContainsComputer(CI.Text) Then
                    Dim Computer As CommSocket = Connection.BasePlugin.GetComputer(CI.Text)
                    Computer.SendSomething(Data, Computer.StandardRemoteEndPoint, Connection.Name)
                End If
            Next
        End Sub

#End Region

#Region "Statistics and protocol"

        ''' <summary>
        ''' Rebuilds the statistics list from the data stored with every member; the row's Tag is
        ''' its member. Computer is the one whose data arrived (Nothing for all).
        ''' </summary>
        Public Sub RefreshStatsPage(ByVal Computer As CommSocket)
            If InvokeRequired Then
                BeginInvoke(New Action(Of CommSocket)(AddressOf RefreshStatsPage), Computer)
                Exit Sub
            End If
            StatList.BeginUpdate()
            StatList.Items.Clear()
            Dim Root As ListItem = UnitEditorTreeview.GetRoot
            For Each Member As CommGroupPlugin.Group.Member In MembersWithStats(Root)
                Dim Pages, UsedPages, Opened, Seconds, SecondsOnce, MaxOpened As Integer
                Dim Lessons As New ArrayList
                Dim MostUsed As String = "-"
                For Each Book As ListItem In Root.SubEntries
                    For Each Lesson As ListItem In Book.SubEntries
                        For Each Page As ListItem In Lesson.SubEntries
                            Dim S As Stat = CType(Page.ConnectedValue, Unit)(Member)
                            If S Is Nothing Then Continue For
                            Pages += 1
                            Opened += S.TimesOpened
                            Seconds += S.TimeOpened
                            SecondsOnce += S.TimeOpenedWithoutRepetitions
                            If S.TimesOpened > 0 Then
                                UsedPages += 1
                                If Not Lessons.Contains(Lesson) Then Lessons.Add(Lesson)
                            End If
                            If S.TimesOpened > MaxOpened Then
                                MaxOpened = S.TimesOpened
                                MostUsed = Page.Text
                            End If
                        Next
                    Next
                Next
                Dim Row As ListViewItem = StatList.Items.Add(Member.Parent.Name)
                Row.Tag = Member
                Dim PCs As String = ""
                For Each PC As String In Member.ComputersLoadedOn.Keys
                    PCs &= If(PCs = "", "", ", ") & PC
                Next
                Row.SubItems.Add(Member.Name)
                Row.SubItems.Add(If(PCs = "", "-", PCs))
                Row.SubItems.Add(If(Pages = 0, 0, Opened / Pages).ToString("0.0"))
                Row.SubItems.Add(MostUsed)
                Row.SubItems.Add(If(Lessons.Count = 0, 0, Seconds / 60 / Lessons.Count).ToString("0.0"))
                Row.SubItems.Add(UsedPages.ToString)
                Row.SubItems.Add((Seconds / 60).ToString("0.0"))
                Row.SubItems.Add((SecondsOnce / 60).ToString("0.0"))
            Next
            StatList.EndUpdate()
        End Sub

        ''' <summary>
        ''' The members with statistics, whose data is loaded into the units of Root.
        ''' </summary>
        Private Function MembersWithStats(ByVal Root As ListItem) As ArrayList
            Dim Members As New ArrayList
            If Connection.CommGroup Is Nothing Then Return Members
            For Each Group As CommGroupPlugin.Group In Connection.CommGroup.Groups.Values
                For Each Member As CommGroupPlugin.Group.Member In Group.Members.Values
                    If Member.ExtraData.ContainsField("CommLearning", "Statistics") Then
                        StatCollection.LoadStats(Member, Member.ExtraData.ReadField("CommLearning", "Statistics"), Root)
                        Members.Add(Member)
                    End If
                Next
            Next
            Return Members
        End Function

        Public Sub RefreshProtocol(ByVal Member As CommGroupPlugin.Group.Member)
            If InvokeRequired Then
                BeginInvoke(New Action(Of CommGroupPlugin.Group.Member)(AddressOf RefreshProtocol), Member)
            ElseIf ProtocolForm IsNot Nothing AndAlso Not ProtocolForm.IsDisposed Then
                ProtocolForm.RefreshProtocol(Member)
            End If
        End Sub

        Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
            For Each Computer As CommSocket In Connection.ComputersWithELearningStarted.Values
                Connection.RetrieveStats(Computer)
                Computer.SendSomething(New Command("GetProtocol", "", Connection.Name, True), Computer.StandardRemoteEndPoint, Connection.Name)
            Next
            RefreshStatsPage(Nothing)
        End Sub

        Private Sub cmdLog_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdLog.Click
            If StatList.SelectedItems.Count = 0 Then
                MsgBox("Bitte wählen Sie in der Liste das Mitglied aus, dessen Protokoll Sie sehen möchten.", MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "Kein Mitglied ausgewählt")
                Exit Sub
            End If
            If ProtocolForm IsNot Nothing Then
                Connection.SoftPlugin.RemoveContent(SoftWare.SoftPlugin.ContentTypeEnum.Plugin, ProtocolForm)
                ProtocolForm.Dispose()
            End If
            ProtocolForm = New ProtocolForm(CType(StatList.SelectedItems(0).Tag, CommGroupPlugin.Group.Member), Connection)
            Connection.SoftPlugin.AddContent(SoftWare.SoftPlugin.ContentTypeEnum.Plugin, ProtocolForm)
        End Sub

        Private Sub cmdUnitstats_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdUnitstats.Click
            Dim Root As ListItem = UnitEditorTreeview.GetRoot
            Dim Members As ArrayList = MembersWithStats(Root)
            If Members.Count = 0 Then
                MsgBox("Es liegt noch keine Statistik vor. Starten Sie das E-Learning und rufen Sie die Statistik ab.", MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "Keine Statistik vorhanden")
                Exit Sub
            End If
            If UnitStatsForm IsNot Nothing Then
                Connection.SoftPlugin.RemoveContent(SoftWare.SoftPlugin.ContentTypeEnum.Plugin, UnitStatsForm)
                UnitStatsForm.Dispose()
            End If
            UnitStatsForm = New Unitstats(Root, Connection, Members, ed)
            Connection.SoftPlugin.AddContent(SoftWare.SoftPlugin.ContentTypeEnum.Plugin, UnitStatsForm)
        End Sub

#End Region

#Region "Tree of units"

        Private Sub CreateMenuCommands()
            NewBookMenu = New MenuCommand("Neues Buch...")
            NewUnitMenu = New MenuCommand("Neue Lektion...")
            NewPageMenu = New MenuCommand("Neue Seite...")
            ImportCmd = New MenuCommand("Importieren...")
            ExportCmd = New MenuCommand("Exportieren")
            ExchangeCmd = New MenuCommand("Lerninhalte austauschen...")
            UploadToCLServer = New MenuCommand("Inhalt auf CommLearning- Server stellen...")
        End Sub

        ''' <summary>
        ''' A lesson needs a selected node and a page a selected lesson or page.
        ''' </summary>
        Private Function NewMenu() As PopupMenu
            NewUnitMenu.Enabled = UnitEditorTreeview.GetCurrentLevel >= 1
            NewPageMenu.Enabled = UnitEditorTreeview.GetCurrentLevel >= 2
            Dim pm As New PopupMenu
            pm.MenuCommands.AddRange(New MenuCommand() {NewBookMenu, NewUnitMenu, NewPageMenu})
            Return pm
        End Function

        Private Sub cmdAddUnit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAddUnit.Click
            NewMenu.TrackPopup(cmdAddUnit.PointToScreen(New Point(0, cmdAddUnit.Height)))
        End Sub

        Private Sub cmdExtraFunc_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdExtraFunc.Click
            Dim pm As New PopupMenu
            pm.MenuCommands.AddRange(New MenuCommand() {ImportCmd, ExportCmd, ExchangeCmd, UploadToCLServer})
            pm.TrackPopup(cmdExtraFunc.PointToScreen(New Point(0, cmdExtraFunc.Height)))
        End Sub

        Private Sub cmdEditUnit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEditUnit.Click
            If UnitEditorTreeview.SelectedNode Is Nothing Then
                MsgBox("Bitte wählen Sie zuerst ein Element aus.", MsgBoxStyle.Information, "Kein Element ausgewählt")
            ElseIf CType(UnitEditorTreeview.SelectedNode.Tag, Unit).UnitType = Unit.UnitTypeEnum.Page Then
                ShowEditorForUnit(CType(UnitEditorTreeview.SelectedNode.Tag, Unit))
            Else
                UnitEditorTreeview.SelectedNode.BeginEdit()
            End If
        End Sub

        ''' <summary>
        ''' Removes the selected node with everything below it; the pages' editors are closed and
        ''' their files deleted.
        ''' </summary>
        Private Sub cmdDeleteUnit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDeleteUnit.Click
            Dim Node As TreeNode = UnitEditorTreeview.SelectedNode
            If Node Is Nothing Then
                MsgBox("Bitte wählen Sie zuerst ein Element aus.", MsgBoxStyle.Information, "Kein Element ausgewählt")
                Exit Sub
            End If
            If MsgBox("Dieser Vorgang lässt sich nicht rückgängig machen. Sind Sie sicher, dass Sie """ & Node.Text & """ mit allen enthaltenen Seiten entfernen möchten?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Element entfernen?") = MsgBoxResult.No Then
                Exit Sub
            End If
            DeletePages(Node)
            Node.Remove()
        End Sub

        Private Sub DeletePages(ByVal Node As TreeNode)
            Dim U As Unit = CType(Node.Tag, Unit)
            If U.UnitType = Unit.UnitTypeEnum.Page Then
                HideEditor(U)
                ed.DeleteUnit(U)
            End If
            For Each Child As TreeNode In Node.Nodes
                DeletePages(Child)
            Next
        End Sub

        Private Sub cmdEditorShiftUp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEditorShiftUp.Click
            ShiftSelected(-1)
        End Sub

        Private Sub cmdEditorShiftDown_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEditorShiftDown.Click
            ShiftSelected(1)
        End Sub

        ''' <summary>
        ''' Moves the selected node one place among its siblings; the tree's order is the order in
        ''' which the pupil's player goes through the pages.
        ''' </summary>
        Private Sub ShiftSelected(ByVal Offset As Integer)
            Dim Node As TreeNode = UnitEditorTreeview.SelectedNode
            If Node Is Nothing Then Exit Sub
            Dim Siblings As TreeNodeCollection = If(Node.Parent Is Nothing, UnitEditorTreeview.Nodes, Node.Parent.Nodes)
            Dim NewIndex As Integer = Node.Index + Offset
            If NewIndex < 0 OrElse NewIndex >= Siblings.Count Then Exit Sub
            Node.Remove()
            Siblings.Insert(NewIndex, Node)
            UnitEditorTreeview.SelectedNode = Node
        End Sub

        Private Sub UnitEditorTreeview_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles UnitEditorTreeview.KeyDown
            If e.KeyCode = Keys.Delete Then
                cmdDeleteUnit_Click(cmdDeleteUnit, EventArgs.Empty)
            ElseIf e.KeyCode = Keys.Enter Then
                cmdEditUnit_Click(cmdEditUnit, EventArgs.Empty)
            ElseIf e.KeyCode = Keys.F2 AndAlso UnitEditorTreeview.SelectedNode IsNot Nothing Then
                UnitEditorTreeview.SelectedNode.BeginEdit()
            End If
        End Sub

        Private Sub UnitEditorTreeview_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles UnitEditorTreeview.MouseUp
            If e.Button <> MouseButtons.Right Then Exit Sub
            UnitEditorTreeview.SelectedNode = UnitEditorTreeview.GetNodeAt(e.X, e.Y)
            Dim pm As PopupMenu = NewMenu()
            If UnitEditorTreeview.SelectedNode IsNot Nothing Then
                pm.MenuCommands.Add(New MenuCommand("Bearbeiten", AddressOf cmdEditUnit_Click))
                pm.MenuCommands.Add(New MenuCommand("Löschen", AddressOf cmdDeleteUnit_Click))
            End If
            pm.TrackPopup(UnitEditorTreeview.PointToScreen(e.Location))
        End Sub

#End Region

    End Class
End Namespace
