Namespace CommLearning.Student
    Partial Friend Class PlayerForm

    ''' <summary>
    ''' Con may be Nothing. The form then runs without network features: closing is not intercepted,
    ''' tab 2 is refused, no open or close entries are logged, and RefreshStats starts the first
    ''' unlocked page by itself. IgnoreCheck sets Checked on every entry at all three levels, so
    ''' StartLesson and the navigation methods, which test Checked, accept every page.
    ''' </summary>
    Public Sub New(ByVal Con As CommLearningPlugin, ByVal AvailableUnits As GUIExtensions.ListItem, ByVal Proto As Stats.Protocol, ByVal Player As Player, ByVal IgnoreCheck As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        connection = Con
        protocol = Proto
        ' The minimize box is hidden when the connection says the user should not leave the
        ' learning environment.
        If Not Con Is Nothing Then Me.MinimizeBox = Not Con.CurrentUserShouldntLeaveCL
        _Player = Player
        Units = AvailableUnits

        ' Builds the sidebar table that StartLesson hands to every generated page. Names are
        ' HTML-encoded so that tag characters in them cannot break the markup.
        Dim s As New System.Text.StringBuilder
        s.Append("<table width=""100%"" cellpadding=""0"" cellspacing=""0"" border=""0"">")
        s.Append("<tr><td class=""td_book"" style=""border-bottom:1px solid #bad5ff;"">Navigation</td></tr>")
        ' This link is caught by the showoverview branch of brow_BeforeNavigate, which switches
        ' back to tab 0.
        s.Append("<tr><td class=""td_page""><a href=""cl://showoverview"">&Uuml;bersicht</a></td></tr>")
        s.Append("<tr><td class=""td_book"" style=""border-bottom:1px solid #bad5ff;"">Lektionen</td></tr>")
        For Each item As GUIExtensions.ListItem In Units.SubEntries.Values
            s.Append("<tr><td class=""td_book"">" & System.Web.HttpUtility.HtmlEncode(DirectCast(item.ConnectedValue, Unit).Name) & "</td></tr>")
            If IgnoreCheck Then item.Checked = True
            item.UnSelectedImage = 0
            For Each subitem As GUIExtensions.ListItem In item.SubEntries.Values
                s.Append("<tr><td class=""td_unit"">" & System.Web.HttpUtility.HtmlEncode(DirectCast(subitem.ConnectedValue, Unit).Name) & "</td></tr>")
                If IgnoreCheck Then subitem.Checked = True
                subitem.UnSelectedImage = 0
                For Each subsubitem As GUIExtensions.ListItem In subitem.SubEntries.Values
                    ' Checked is read before IgnoreCheck overwrites it below. With IgnoreCheck,
                    ' pages that were unchecked still appear as disabled rows here, even though
                    ' StartLesson will now accept them.
                    If subsubitem.Checked Then
                        ' The text after "?" is the page's DataBaseDirectory. The showpage branch
                        ' of brow_BeforeNavigate parses it back as a Guid and compares it with
                        ' each checked page.
                        s.Append("<tr><td class=""td_page""><a href=""cl://showpage/?" & DirectCast(subsubitem.ConnectedValue, Unit).DataBaseDirectory.ToString & """>" & System.Web.HttpUtility.HtmlEncode(DirectCast(subsubitem.ConnectedValue, Unit).Name) & "</a></td></tr>")
                    Else
                        s.Append("<tr><td class=""td_page_disabled"">" & System.Web.HttpUtility.HtmlEncode(DirectCast(subsubitem.ConnectedValue, Unit).Name) & "</td></tr>")
                    End If
                    If IgnoreCheck Then subsubitem.Checked = True
                    subsubitem.UnSelectedImage = 2
                Next
            Next
        Next
        s.Append("</table>")
        LessonTableSimple = s.ToString

        ' LoadRoot receives this color. Elsewhere in the form, any tree item whose BackColor
        ' equals it is treated as locked and is skipped or refused.
        SpecialColor = ControlPaint.Dark(SystemColors.Control)
        tvUnits.LoadRoot(Units, SpecialColor)

        ' StartLesson later calls ed.LoadPage on this instance to get the element objects of each
        ' page.
        ed = New SolbeLio.CommTeaching.Plugins.CommLearning.Editor.EditorPlugin(connection, _Player)
        ed.AddAllElements()

        RefreshStats(True)
        ' A trailing backslash is ensured so that the result reads root\CommLearning\Temp\.
        ' StartLesson builds the same path to write its pages.
        Dim pt As String = CommLearningPlugin.CLRoot
        If Not pt.EndsWith("\") Then pt = pt & "\"
        pt = pt & "CommLearning\Temp\"
        If Not System.IO.Directory.Exists(pt) Then System.IO.Directory.CreateDirectory(pt)
        ' Each support file gets a target inside the folder where pages are written. The generated
        ' HTML refers to back.gif, next.gif and icon.gif by bare relative name.
        i_ecke_titel = New Help.SupportFile(Me, "SolbeLio.CommTeaching.ecke-titel.gif", IO.Path.Combine(pt, "ecke-titel.gif"))
        i_back = New Help.SupportFile(Me, "SolbeLio.CommTeaching.back.gif", IO.Path.Combine(pt, "back.gif"))
        i_next = New Help.SupportFile(Me, "SolbeLio.CommTeaching.next.gif", IO.Path.Combine(pt, "next.gif"))
        i_ecke_unten = New Help.SupportFile(Me, "SolbeLio.CommTeaching.ecke-unten.gif", IO.Path.Combine(pt, "ecke-unten.gif"))
        i_icon = New Help.SupportFile(Me, "SolbeLio.CommTeaching.icon.gif", IO.Path.Combine(pt, "icon.gif"))

        ' The form fills the working area of the primary screen.
        Left = 0
        Top = 0
        Size = Screen.PrimaryScreen.WorkingArea.Size
    End Sub 'New

    ''' <summary>
    ''' Walks the tree through top-level items, then second-level items, then pages. Column 1 gets
    ''' each Description and column 2 gets a status: "Angezeigt" or "Nicht angezeigt" for pages, a
    ''' percentage of viewed pages for the two upper levels. With SelectFirst it also selects the
    ''' first unlocked page.
    ''' </summary>
    Private Sub RefreshStats(ByVal SelectFirst As Boolean)
        tvUnits.BeginUpdate()
        ' The T counters total the pages of the current top-level item. The plain counters total
        ' the pages of the current second-level item.
        Dim NotVisibleT As Integer
        Dim VisibleT As Integer
        Dim NotVisible As Integer
        Dim Visible As Integer
        Dim HasStarted As Boolean
        For Each book As SolbeLio.CommTeaching.GUIExtensions.TreeListViewItem In tvUnits.Items
            For Each unitItem As SolbeLio.CommTeaching.GUIExtensions.TreeListViewItem In book.Items
                For Each li As SolbeLio.CommTeaching.GUIExtensions.TreeListViewItem In unitItem.Items
                    If Not li.Tag Is Nothing Then
                        AddOrSet(li, 1, DirectCast(li.Tag, Unit).Description)

                        Dim st As Unit = DirectCast(li.Tag, Unit)
                        ' A page counts as viewed once the per-computer statistic shows at least
                        ' one opening.
                        If st.StatForThisComputer.TimesOpened > 0 Then
                            AddOrSet(li, 2, "Angezeigt").BackColor = Color.LightGreen
                            VisibleT += 1
                            Visible += 1
                        Else
                            AddOrSet(li, 2, "Nicht angezeigt").BackColor = Color.Goldenrod
                            NotVisibleT += 1
                            NotVisible += 1
                        End If
                        st = Nothing
                        unitItem.Expand()

                        ' Only the first page whose BackColor is not SpecialColor is selected.
                        ' HasStarted is set even when no lesson is started, so later pages are
                        ' never selected.
                        If SelectFirst AndAlso Not HasStarted Then
                            If Not li.BackColor.Equals(SpecialColor) Then
                                li.Selected = True
                                ' A page is started automatically only when there is no
                                ' connection, or when the user may not choose units.
                                If connection Is Nothing OrElse Not connection.CurrentUnitsChosable Then
                                    StartLesson(li.Tag)
                                End If
                                HasStarted = True
                            End If
                        End If
                    End If
                Next
                ' The per-unit counters are reset only inside this branch. Each percentage
                ' therefore covers the pages counted since the last tagged unit row.
                If Not unitItem.Tag Is Nothing Then
                    AddOrSet(unitItem, 1, DirectCast(unitItem.Tag, Unit).Description)

                    Dim Relation As Integer
                    If Visible + NotVisible > 0 Then
                        ' The Double result is converted to Integer with VB rounding. For example,
                        ' 2 viewed of 3 gives 66.67, which becomes 67.
                        Relation = (Visible / (Visible + NotVisible)) * 100
                    Else
                        Relation = 0
                    End If
                    ' The bands are: above 90 green, 51 to 90 yellow, 50 or less goldenrod. So 9
                    ' viewed of 10 (exactly 90) shows yellow, and 1 of 2 (50) shows goldenrod.
                    If Relation > 90 Then
                        AddOrSet(unitItem, 2, Relation & "%").BackColor = Color.LightGreen
                    ElseIf Relation > 50 Then
                        AddOrSet(unitItem, 2, Relation & "%").BackColor = Color.Yellow
                    Else
                        AddOrSet(unitItem, 2, Relation & "%").BackColor = Color.Goldenrod
                    End If

                    Visible = 0
                    NotVisible = 0
                End If
            Next
            ' The top-level percentage uses every page counted under this item, across all its
            ' units.
            If Not book.Tag Is Nothing Then
                AddOrSet(book, 1, DirectCast(book.Tag, Unit).Description)

                Dim Relation As Integer
                If VisibleT + NotVisibleT > 0 Then
                    Relation = (VisibleT / (VisibleT + NotVisibleT)) * 100
                Else
                    Relation = 0
                End If
                If Relation > 90 Then
                    AddOrSet(book, 2, Relation & "%").BackColor = Color.LightGreen
                ElseIf Relation > 50 Then
                    AddOrSet(book, 2, Relation & "%").BackColor = Color.Yellow
                Else
                    AddOrSet(book, 2, Relation & "%").BackColor = Color.Goldenrod
                End If

                VisibleT = 0
                NotVisibleT = 0
            End If
            book.Expand()

        Next
        tvUnits.EndUpdate()
    End Sub

    ''' <summary>
    ''' Returns the subitem at SubItemNumber so the caller can color it, creating it if needed.
    ''' Example: an item holding only its main text (count 1) asked for index 2 gets one empty
    ''' filler, making the count 2. The new value then lands at index 2.
    ''' </summary>
    Private Function AddOrSet(ByVal Listitem As GUIExtensions.TreeListViewItem, ByVal SubItemNumber As Integer, ByVal ValueToSet As String) As ListViewItem.ListViewSubItem
        If Listitem.SubItems.Count > SubItemNumber Then
            Listitem.SubItems(SubItemNumber).Text = ValueToSet
            Return Listitem.SubItems(SubItemNumber)
        Else
            While Listitem.SubItems.Count < SubItemNumber
                Listitem.SubItems.Add("")
            End While
            Return Listitem.SubItems.Add(ValueToSet)
        End If
    End Function

    ''' <summary>
    ''' The root of the lesson tree. Its entries and their SubEntries form the top level, second
    ''' level and pages that every scan in this form walks.
    ''' </summary>
    Private Units As GUIExtensions.ListItem
    Private ed As Editor.EditorPlugin
    Private connection As CommLearningPlugin
    Private protocol As Stats.Protocol
    Private _Player As Student.Player
    Private SpecialColor As Color
    Private i_ecke_titel As SolbeLio.CommTeaching.Plugins.Help.SupportFile
    Private i_back As SolbeLio.CommTeaching.Plugins.Help.SupportFile
    Private i_next As SolbeLio.CommTeaching.Plugins.Help.SupportFile
    Private i_ecke_unten As SolbeLio.CommTeaching.Plugins.Help.SupportFile
    Private i_icon As SolbeLio.CommTeaching.Plugins.Help.SupportFile

    ''' <summary>
    ''' The sidebar HTML built once in the constructor and passed to every generated page.
    ''' </summary>
    Private LessonTableSimple As String
    Private Pages As SortedList
    Private CurItem As Integer

    ''' <summary>
    ''' Tab 0 refreshes the statistics once a page has been opened. Tab 1 opens the selected tree
    ''' item. Tab 2 needs the FAQ permission and a reachable teacher, and otherwise snaps back to
    ''' tab 0.
    ''' </summary>
    Private Sub tc_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tc.SelectionChanged
        If tc.SelectedIndex = 0 AndAlso Not CurrentUnit Is Nothing Then
            RefreshStats(False)
        ElseIf tc.SelectedIndex = 1 Then
            StartSelection()
        ElseIf tc.SelectedIndex = 2 Then
            If connection Is Nothing OrElse connection.CurrentHasFAQ = False Then
                MsgBox("Die Problemzentrale wurde Ihnen nicht freigeschaltet.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Problemzentrale nicht freigeschaltet")
                tc.SelectedIndex = 0
            Else
                If connection.BasePlugin.TeacherIsAvailable = False Then
                    MsgBox("Keine Verbindung zum Lehrer- Computer.", MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, "Keine Verbindung")
                    tc.SelectedIndex = 0
                Else
                    ' Sends a GetFAQs command carrying this client's name to the teacher computer.
                    connection.SendSomething(New Engine.Networking.CommNetworking.Command("GetFAQs", "", connection.Name, True), connection.BasePlugin.Teacher)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' With a connection, a normal close is always cancelled unless DoShutdown set ShutdownAllowed.
    ''' The e-learning session is stopped instead, unless the user is flagged as not allowed to shut
    ''' it down.
    ''' </summary>
    Private Overloads Sub MainForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If connection Is Nothing Then Exit Sub
        If Not ShutdownAllowed Then
            If Not connection.CurrentUserShouldntShutdownCL Then
                connection.StopElearning()
            End If
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Set only for the duration of DoShutdown's Close call, so that the Closing handler lets that
    ''' one close through.
    ''' </summary>
    Dim ShutdownAllowed As Boolean
    Protected Overloads Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        ' WM_QUERYENDSESSION
        If m.Msg = &H11 Then
            DoShutdown()
            ' A nonzero result answers the query with consent to end the session.
            m.Result = New IntPtr(1)
        End If
    End Sub

    Public CurrentUnit As Unit

    ''' <summary>
    ''' Records the page as closed before closing. ShutdownAllowed is reset afterwards, so a later
    ''' ordinary close is intercepted again.
    ''' </summary>
    Friend Sub DoShutdown()
        If Not CurrentUnit Is Nothing Then CurrentUnit.StatForThisComputer.PageClosed()
        ShutdownAllowed = True
        Close()
        ShutdownAllowed = False
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Switching to tab 1 raises SelectionChanged, which runs StartSelection.
        tc.SelectedIndex = 1
    End Sub

    ''' <summary>
    ''' Opens what is selected in the tree. A page opens directly. A second-level item opens its
    ''' first unlocked page, and a top-level item opens the first unlocked page across all its
    ''' units. When nothing can be opened, the view returns to tab 0.
    ''' </summary>
    Private Sub StartSelection()
        If Not connection Is Nothing AndAlso Not connection.CurrentUnitsChosable Then
            MsgBox("Sie dürfen die Lektion nicht manuell auswählen. Wenden Sie sich an Ihren Lehrer.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Manuelle Wahl nicht gestattet")
        Else
            If tvUnits.SelectedItems.Count > 0 Then
                If DirectCast(tvUnits.SelectedItems(0), GUIExtensions.TreeListViewItem).BackColor.Equals(SpecialColor) Then
                    MsgBox("Die angewählte Lektion ist gesperrt!", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Lektion gesperrt")
                    tc.SelectedIndex = 0
                Else
                    ' The Tag of a tree item holds its Unit, and UnitType tells which of the three
                    ' levels it is.
                    Dim p As Unit = DirectCast(tvUnits.SelectedItems(0), GUIExtensions.TreeListViewItem).Tag
                    If p.UnitType = Unit.UnitTypeEnum.Page Then
                        StartLesson(p)
                        tc.SelectedIndex = 1
                    ElseIf p.UnitType = Unit.UnitTypeEnum.Unit Then
                        For Each g As SolbeLio.CommTeaching.GUIExtensions.TreeListViewItem In DirectCast(tvUnits.SelectedItems(0), GUIExtensions.TreeListViewItem).Items
                            If Not g.BackColor.Equals(SpecialColor) Then


                                StartLesson(g.Tag)
                                tc.SelectedIndex = 1
                                Exit Sub

                            End If
                        Next
                        MsgBox("In der ausgewählten Lektion befindet sich keine freigegebene Seite.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Lektion gesperrt")
                        tc.SelectedIndex = 0
                    ElseIf p.UnitType = Unit.UnitTypeEnum.Book Then
                        For Each c As SolbeLio.CommTeaching.GUIExtensions.TreeListViewItem In DirectCast(tvUnits.SelectedItems(0), GUIExtensions.TreeListViewItem).Items
                            For Each g As SolbeLio.CommTeaching.GUIExtensions.TreeListViewItem In c.Items
                                If Not g.BackColor.Equals(SpecialColor) Then

                                    StartLesson(g.Tag)
                                    tc.SelectedIndex = 1
                                    Exit Sub

                                End If
                            Next
                        Next
                        MsgBox("In der ausgewählten Lektion befindet sich keine freigegebene Seite.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Lektion gesperrt")
                        tc.SelectedIndex = 0
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Closes the current page's statistic, logs a PageClosed entry and blanks the browser. The
    ''' blanking happens even when no page is open.
    ''' </summary>
    Private Sub StopLesson()
        If Not CurrentUnit Is Nothing Then
            CurrentUnit.StatForThisComputer.PageClosed()
            Dim sOwnBook As String
            ' Finds the second-level entry that contains the current page. Its name goes into the
            ' log entry's book field.
            For Each a As SolbeLio.CommTeaching.GUIExtensions.ListItem In Units.SubEntries.Values
                For Each b As SolbeLio.CommTeaching.GUIExtensions.ListItem In a.SubEntries.Values
                    For Each c As SolbeLio.CommTeaching.GUIExtensions.ListItem In b.SubEntries.Values
                        If c.ConnectedValue Is CurrentUnit Then
                            sOwnBook = DirectCast(b.ConnectedValue, Unit).Name
                            GoTo Ready
                        End If
                    Next
                Next
            Next
Ready:
            Dim sOwnName As String
            If Not connection.CommGroup Is Nothing AndAlso Not connection.CommGroup.LocalMember Is Nothing Then
                sOwnName = connection.CommGroup.LocalMember.Name
            Else
                ' This fallback name is used whenever the group or its local member is missing.
                sOwnName = "(nicht ermittelbar)"
            End If
            protocol.Log(New Stats.Protocol.ProtocolItem(sOwnName, sOwnBook, CurrentUnit.Name, Stats.Protocol.ProtocolItem.ProtocolAction.PageClosed))
        End If


        brow.Navigate("about:blank")
    End Sub


    ''' <summary>
    ''' Logs a wrong answer for the current page under the name of its second-level entry. It does
    ''' nothing without a page or a connection.
    ''' </summary>
    Friend Sub TaskAnsweredIncorrectly()
        If CurrentUnit Is Nothing OrElse connection Is Nothing Then Exit Sub
        Dim sOwnBook As String
        For Each a As SolbeLio.CommTeaching.GUIExtensions.ListItem In Units.SubEntries.Values
            For Each b As SolbeLio.CommTeaching.GUIExtensions.ListItem In a.SubEntries.Values
                For Each c As SolbeLio.CommTeaching.GUIExtensions.ListItem In b.SubEntries.Values
                    If c.ConnectedValue Is CurrentUnit Then
                        sOwnBook = DirectCast(b.ConnectedValue, Unit).Name
                        GoTo Ready
                    End If
                Next
            Next
        Next
Ready:
        Dim sOwnName As String
        If Not connection.CommGroup Is Nothing AndAlso Not connection.CommGroup.LocalMember Is Nothing Then
            sOwnName = connection.CommGroup.LocalMember.Name
        Else
            sOwnName = "(nicht ermittelbar)"
        End If
        protocol.Log(New Stats.Protocol.ProtocolItem(sOwnName, sOwnBook, CurrentUnit.Name, Stats.Protocol.ProtocolItem.ProtocolAction.TaskAnsweredIncorrect))
    End Sub

    ''' <summary>
    ''' Same lookup as TaskAnsweredIncorrectly, but logs a correct answer.
    ''' </summary>
    Friend Sub TaskAnsweredCorrectly()
        If CurrentUnit Is Nothing OrElse connection Is Nothing Then Exit Sub
        Dim sOwnBook As String
        For Each a As SolbeLio.CommTeaching.GUIExtensions.ListItem In Units.SubEntries.Values
            For Each b As SolbeLio.CommTeaching.GUIExtensions.ListItem In a.SubEntries.Values
                For Each c As SolbeLio.CommTeaching.GUIExtensions.ListItem In b.SubEntries.Values
                    If c.ConnectedValue Is CurrentUnit Then
                        sOwnBook = DirectCast(b.ConnectedValue, Unit).Name
                        GoTo Ready
                    End If
                Next
            Next
        Next
Ready:
        Dim sOwnName As String
        If Not connection.CommGroup Is Nothing AndAlso Not connection.CommGroup.LocalMember Is Nothing Then
            sOwnName = connection.CommGroup.LocalMember.Name
        Else
            sOwnName = "(nicht ermittelbar)"
        End If
        protocol.Log(New Stats.Protocol.ProtocolItem(sOwnName, sOwnBook, CurrentUnit.Name, Stats.Protocol.ProtocolItem.ProtocolAction.TaskAnsweredCorrect))
    End Sub

#Region "StartStop"
    ''' <summary>
    ''' The element objects of the open page, as returned by ed.LoadPage. brow_BeforeNavigate passes
    ''' every unhandled navigation to each of them.
    ''' </summary>
    Private CurrentElements As SortedList
    ''' <summary>
    ''' Returns False when the page is over its visit limit, unchecked, cannot be loaded, or its
    ''' file cannot be written. Reopening the page that is already open returns True at once and
    ''' does nothing.
    ''' </summary>
    Friend Function StartLesson(ByVal u As Unit) As Boolean

        If CurrentUnit Is u Then Return True

        ' A MaxVisitCount of 0 means no limit. With a limit of 3, the page opens while TimesOpened
        ' is 0 to 2 and is refused at 3.
        If u.MaxVisitCount > 0 AndAlso u.MaxVisitCount <= u.StatForThisComputer.TimesOpened Then
            MsgBox("Sie dürfen die Seite nicht mehr einsehen, da Sie dies bereits " & u.StatForThisComputer.TimesOpened & "x getan haben, und lediglich " & u.MaxVisitCount & " Nutzungen zugelassen sind.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Öffnung nicht möglich")
            Return False
        End If


        Dim sCurrentBook As String
        Dim sNextBook As String
        Dim sNextUnit As String
        ' In one pass, collects the second-level name of the current page, and the second-level
        ' and top-level names of the target. The scan stops early only once both second-level
        ' names are known, so with no current page it runs to the end.
        For Each b As SolbeLio.CommTeaching.GUIExtensions.ListItem In Units.SubEntries.Values
            For Each c As SolbeLio.CommTeaching.GUIExtensions.ListItem In b.SubEntries.Values
                For Each d As SolbeLio.CommTeaching.GUIExtensions.ListItem In c.SubEntries.Values
                    If d.ConnectedValue Is CurrentUnit Then
                        sCurrentBook = DirectCast(c.ConnectedValue, Unit).Name
                        If sCurrentBook <> "" AndAlso sNextBook <> "" Then GoTo Ready
                    End If
                    If d.ConnectedValue Is u Then
                        ' An unchecked target is refused here, before any statistics or log
                        ' entries change.
                        If Not d.Checked Then
                            MsgBox("Die Seite ist nicht freigeschaltet.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OKOnly, "Seite nicht freigeschaltet")
                            Return False
                        Else
                            sNextBook = DirectCast(c.ConnectedValue, Unit).Name
                            sNextUnit = DirectCast(b.ConnectedValue, Unit).Name
                            If sCurrentBook <> "" AndAlso sNextBook <> "" Then GoTo Ready
                        End If
                    End If
                Next
            Next
        Next
Ready:
        Dim sOwnName As String
        If Not connection Is Nothing AndAlso Not connection.CommGroup Is Nothing AndAlso Not connection.CommGroup.LocalMember Is Nothing Then
            sOwnName = connection.CommGroup.LocalMember.Name
        Else
            sOwnName = "(nicht ermittelbar)"
        End If

        ' The previous page is closed in its statistics and log only when a connection exists.
        ' Without one, no open or close is recorded.
        If Not connection Is Nothing AndAlso Not CurrentUnit Is Nothing Then
            CurrentUnit.StatForThisComputer.PageClosed()
            protocol.Log(New Stats.Protocol.ProtocolItem(sOwnName, sCurrentBook, CurrentUnit.Name, Stats.Protocol.ProtocolItem.ProtocolAction.PageClosed))
        End If

        ' The player is notified before CurrentUnit changes, while the old page is still current.
        _Player.OnLessonChanging()

        If Not connection Is Nothing Then
            protocol.Log(New Stats.Protocol.ProtocolItem(sOwnName, sNextBook, u.Name, Stats.Protocol.ProtocolItem.ProtocolAction.PageOpened))
            u.StatForThisComputer.PageOpened()
        End If

        ' From here on u is current, even if loading below fails.
        CurrentUnit = u

        Dim pt As String = CommLearningPlugin.CLRoot
        If Not pt.EndsWith("\") Then pt = pt & "\"
        pt = pt & "CommLearning\Temp\"

        ' The old elements lose their links to the player, unit, connection and settings before
        ' the list is emptied.
        If Not CurrentElements Is Nothing Then
            For Each a As Editor.Elements.ElementBase In CurrentElements.Values
                a.Player = Nothing
                a.Connection = Nothing
                a.CurrentUnit = Nothing
                a.Settings = Nothing
                a = Nothing
            Next
            CurrentElements.Clear()
        End If
        CurrentElements = ed.LoadPage(u)
        ' When LoadPage returns Nothing, the browser is blanked and the new CurrentUnit stays set.
        If CurrentElements Is Nothing Then
            brow.Navigate("about:blank")
            Return False
        End If

        ' The default header image is icon.gif relative to the temp folder. A PInfo element with
        ' binary data replaces it with its first entry, and the last such element wins.
        Dim sBookImg As String = "<img width=""32"" height=""32"" src=""" & New Uri(pt).MakeRelative(New Uri(pt & "icon.gif")) & """>"
        Dim sUnitText As String = u.Description
        For i As Integer = 0 To CurrentElements.Count - 1
            If TypeOf CurrentElements.GetByIndex(i) Is Editor.Elements.PInfo Then
                Dim info As Editor.Elements.PInfo = CurrentElements.GetByIndex(i)
                If Not info.BinData Is Nothing AndAlso info.BinData.Count > 0 Then
                    sBookImg = "<img width=""32"" height=""32"" src=""" & New Uri(pt).MakeRelative(New Uri(info.BinData.GetByIndex(0).ToString)) & """>"
                End If
            End If
        Next
        Try
            Dim baseuri As New Uri(pt)
            ' The page file is named after the unit's DataBaseDirectory plus .htm, inside the temp
            ' folder.
            htmlb = New Editor.HTMLBuilder(pt, u.DataBaseDirectory.ToString & ".htm")
            htmlb.Start(u.Name, False, sNextUnit, sNextBook, sBookImg, sUnitText, LessonTableSimple, "<a href=""cl://PrevPage""><img src=""back.gif"" width=""24"" height=""24"" border=""0""></a><a href=""cl://NextPage""><img src=""next.gif"" width=""24"" height=""24"" border=""0""></a>")
            For Each a As Editor.Elements.ElementBase In CurrentElements.Values
                ' Each binary path is rewritten relative to the temp folder, so the generated HTML
                ' resolves it next to the page file.
                For i As Integer = 0 To a.BinData.Count - 1
                    a.BinData.SetByIndex(i, baseuri.MakeRelative(New Uri(a.BinData.GetByIndex(i).ToString)))
                Next
                a.Player = _Player
                a.CurrentUnit = CurrentUnit
                ' Connection receives the player object, not the plugin connection.
                a.Connection = _Player
                htmlb.ApplyElement(a, False, False)
            Next
            htmlb.CloseFile(False)
        Catch ex As Security.SecurityException
            MsgBox("Auf die Datei konnte nicht zugegriffen werden. Stellen Sie sicher, dass Sie genügend Zugriffsrechte besitzen. Melden Sie sich evt. als Administrator am System an.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Zugriff verweigert")
            Return False
        Catch ex As UnauthorizedAccessException
            MsgBox("Auf die Datei konnte nicht zugegriffen werden. Stellen Sie sicher, dass Sie genügend Zugriffsrechte besitzen. Melden Sie sich evt. als Administrator am System an.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Zugriff verweigert")
            Return False
        Catch ex As IO.IOException
            MsgBox("Die Datei konnte nicht geschrieben werden.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Schreibfehler")
            Return False
        End Try

        brow.Navigate(New Uri(pt & u.DataBaseDirectory.ToString & ".htm").AbsoluteUri)

        Return True
    End Function
#End Region

    ''' <summary>
    ''' Opens the next checked page after the current one in tree order.
    ''' </summary>
    Friend Sub NavigateOn()
        navigateNext(CurrentUnit)
    End Sub

    Friend Sub NavigateBack()
        navigatePrev(CurrentUnit)
    End Sub

    ''' <summary>
    ''' Scans pages in tree order. After the current page is found, the first checked page after it
    ''' is started. If the current page is not in the tree, nothing happens and no message is shown.
    ''' </summary>
    Private Function navigateNext(ByVal Current As Unit) As Unit
        Dim found As Boolean
        For Each a As SolbeLio.CommTeaching.GUIExtensions.ListItem In Units.SubEntries.Values
            For Each b As SolbeLio.CommTeaching.GUIExtensions.ListItem In a.SubEntries.Values
                For Each c As SolbeLio.CommTeaching.GUIExtensions.ListItem In b.SubEntries.Values
                    If found AndAlso c.Checked Then
                        StartLesson(c.ConnectedValue)
                        Return c.ConnectedValue
                    ElseIf c.ConnectedValue Is Current Then
                        found = True
                    End If
                Next
            Next
        Next
        If found Then MsgBox("Dies war die letzte freigeschaltete Lektion. Es kann nicht vorwärts navigiert werden.", MsgBoxStyle.Information Or MsgBoxStyle.OKOnly, "Letzte Lektion erreicht.")
        Return Nothing
    End Function


    ''' <summary>
    ''' Remembers the last checked page seen before reaching the current one. The current page is
    ''' compared before it can update prevItem, so it never returns itself.
    ''' </summary>
    Private Function navigatePrev(ByVal Current As Unit) As Unit
        Dim prevItem As Unit
        For Each a As SolbeLio.CommTeaching.GUIExtensions.ListItem In Units.SubEntries.Values
            For Each b As SolbeLio.CommTeaching.GUIExtensions.ListItem In a.SubEntries.Values
                For Each c As SolbeLio.CommTeaching.GUIExtensions.ListItem In b.SubEntries.Values
                    If c.ConnectedValue Is Current Then
                        If Not prevItem Is Nothing Then
                            StartLesson(prevItem)
                            Return prevItem
                        Else
                            MsgBox("Sie sind bei der ersten Lektion angekommen, es kann nicht zurück navigiert werden.", MsgBoxStyle.Information Or MsgBoxStyle.OKOnly, "Zurücknavigieren nicht möglich")
                        End If
                    End If
                    ' Unchecked pages are skipped as back targets.
                    If c.Checked Then prevItem = c.ConnectedValue
                Next
            Next
        Next
        Return Nothing
    End Function

    Private Sub HelpControl1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpControl1.Click
        SoftWare.SoftPlugin.ShowTipBalloonWithoutCheck("E-Learning Info", "Wählen Sie oben eine Lektion aus, mit der Sie starten möchten und klicken Sie auf ""Lernen"".", SoftWare.GUI.IconConstants.InfoIcon)
    End Sub

    Private Sub tvUnits_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvUnits.DoubleClick
        ' A double-click acts like the learn button and opens the selected item.
        If tvUnits.SelectedItems.Count > 0 Then Button1_Click(Button1, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Widths below 200 are treated as 200. At 500 the columns become 200, 200 and 98, using
    ''' integer division: 500\5 = 100.
    ''' </summary>
    Private Sub tvUnits_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvUnits.Resize
        Dim totalWidth As Integer
        If tvUnits.Width < 200 Then
            totalWidth = 200
        Else
            totalWidth = tvUnits.Width
        End If
        ColumnHeader1.Width = totalWidth \ 5 * 2
        ColumnHeader3.Width = totalWidth \ 5 * 2
        ColumnHeader2.Width = totalWidth \ 5 * 1 - 2
    End Sub

    Private htmlb As Editor.HTMLBuilder
    Private Sub brow_BeforeNavigate(ByVal url As String, ByVal flags As Integer, ByVal targetFrame As String, ByRef postData As Object, ByVal headers As String, ByRef Cancel As Boolean) Handles brow.BeforeNavigate
        Dim erg As Integer = url.IndexOf("|")
        If erg = -1 Then erg = url.Length - 1
        If url.Length >= 5 Then
            If url.Substring(url.Length - 1) = "/" Then url = url.Substring(0, url.Length - 1)
            If url.Substring(0, 5).ToLower = "cl://" Then
                ' The command text is compared lowercased with StartsWith, so any case and any
                ' suffix after the command name still match.
                If url.Substring(5, erg - 5).ToLower.StartsWith("showpage") Then

                    Cancel = True
                    Dim curr As SolbeLio.CommTeaching.GUIExtensions.ListItem = _Player.GetCurrentUnits
                    Dim FoundTarget As Unit
                    Dim TargetText As String
                    If url.IndexOf("?") > -1 Then
                        ' The URL-decoded text after "?" must be a GUID. Other text makes the Guid
                        ' constructor throw.
                        TargetText = System.Web.HttpUtility.UrlDecode(url.Substring(url.IndexOf("?") + 1))
                    End If
                    If Not TargetText Is Nothing Then
                        Dim TargetLessonID As Guid = New Guid(TargetText)
                        For Each a As GUIExtensions.ListItem In curr.SubEntries.Values
                            For Each sa As GUIExtensions.ListItem In a.SubEntries.Values
                                For Each ssa As GUIExtensions.ListItem In sa.SubEntries.Values
                                    ' Only checked pages match. If several share the GUID, the
                                    ' last one found in tree order wins.
                                    If ssa.Checked AndAlso DirectCast(ssa.ConnectedValue, Unit).DataBaseDirectory.Equals(TargetLessonID) Then
                                        FoundTarget = ssa.ConnectedValue
                                    End If
                                Next
                            Next
                        Next
                        If Not FoundTarget Is Nothing Then
                            _Player.StartLesson(FoundTarget)
                        Else
                            MsgBox("Die entsprechende Seite wurde Ihnen nicht freigeschaltet.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Seite nicht freigeschaltet")
                        End If
                    End If
                    Exit Sub
                ElseIf url.Substring(5, erg - 5).ToLower.StartsWith("showoverview") Then
                    Cancel = True
                    tc.SelectedIndex = 0
                    Exit Sub
                ElseIf url.Substring(5, erg - 5).ToLower.StartsWith("nextpage") Then
                    Cancel = True
                    ' The page's back and next buttons are handed to the player's MoveNext and
                    ' MoveBack.
                    _Player.MoveNext()
                    Exit Sub
                ElseIf url.Substring(5, erg - 5).ToLower.StartsWith("prevpage") Then
                    Cancel = True
                    _Player.MoveBack()
                    Exit Sub
                ElseIf url.Substring(5, erg - 5).ToLower.StartsWith("nextlsn") Then
                    Cancel = True


                    ' Jumps a whole unit forward: it finds the current page, skips the rest of its
                    ' unit, and starts the first checked page of any later unit.
                    Dim curr As SolbeLio.CommTeaching.GUIExtensions.ListItem = _Player.GetCurrentUnits
                    Dim FoundStart As Boolean
                    Dim ItmFound As Unit
                    Dim ItmHolder As Unit
                    For Each a As GUIExtensions.ListItem In curr.SubEntries.Values
                        If Not ItmFound Is Nothing Then
                            Exit For
                        End If
                        For Each sa As GUIExtensions.ListItem In a.SubEntries.Values
                            If Not ItmFound Is Nothing Then
                                Exit For
                            End If
                            For Each sa1 As GUIExtensions.ListItem In sa.SubEntries.Values
                                ItmHolder = sa1.ConnectedValue
                                If FoundStart AndAlso sa1.Checked Then
                                    FoundStart = False
                                    ItmFound = ItmHolder
                                    Exit For
                                ElseIf ItmHolder Is _Player.MainFrm.CurrentUnit Then
                                    FoundStart = True
                                    Exit For
                                End If
                            Next
                        Next
                    Next
                    If Not ItmFound Is Nothing Then
                        _Player.StartLesson(ItmFound)
                    Else
                        MsgBox("Sie sind bereits bei der letzten, freigeschalteten Lektion angelangt.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Keine weitere Lektionen freigeschaltet oder vorhanden")
                    End If
                    Exit Sub
                ElseIf url.Substring(5, erg - 5).ToLower.StartsWith("prevlsn") Then
                    Cancel = True
                    Dim curr As SolbeLio.CommTeaching.GUIExtensions.ListItem = _Player.GetCurrentUnits
                    Dim FoundStart As Boolean
                    Dim ItmFound As Unit
                    Dim ItmHolder As Unit
                    Dim FirstInUnit As Unit
                    Dim FirstInPrevUnit As Unit
                    ' Jumps a whole unit back: the first checked page of the nearest earlier unit
                    ' that has one.
                    For Each a As GUIExtensions.ListItem In curr.SubEntries.Values
                        If Not ItmFound Is Nothing Then
                            Exit For
                        End If
                        For Each sa As GUIExtensions.ListItem In a.SubEntries.Values
                            If Not ItmFound Is Nothing Then
                                Exit For
                            End If
                            ' FoundStart is reset for each unit so that FirstInUnit picks up that
                            ' unit's first checked page.
                            FoundStart = True
                            For Each sa1 As GUIExtensions.ListItem In sa.SubEntries.Values
                                ItmHolder = sa1.ConnectedValue
                                If FoundStart AndAlso sa1.Checked Then
                                    FoundStart = False
                                    FirstInUnit = ItmHolder
                                End If
                                If ItmHolder Is _Player.MainFrm.CurrentUnit Then
                                    ItmFound = FirstInPrevUnit
                                    Exit For
                                End If
                            Next
                            ' FirstInUnit is not cleared per unit. A unit without checked pages
                            ' therefore passes on the earlier unit's first page. In the very first
                            ' unit FirstInPrevUnit is still Nothing, which leads to the message.
                            FirstInPrevUnit = FirstInUnit
                        Next
                    Next
                    If Not ItmFound Is Nothing Then
                        _Player.StartLesson(ItmFound)
                    Else
                        MsgBox("Sie sind bei der ersten, freigeschalteten Lektion angelangt.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Keine weitere Lektionen freigeschaltet oder vorhanden")
                    End If
                    Exit Sub
                ElseIf url.Substring(5, erg - 5).ToLower.StartsWith("golesson") Then
                    Cancel = True
                    Dim curr As SolbeLio.CommTeaching.GUIExtensions.ListItem = _Player.GetCurrentUnits
                    Dim FoundTargetText As String
                    Dim FoundTarget As Unit
                    If url.IndexOf("?") > -1 Then
                        FoundTargetText = System.Web.HttpUtility.UrlDecode(url.Substring(url.IndexOf("?") + 1))
                    End If
                    If Not FoundTargetText Is Nothing Then
                        ' The decoded text must be exactly three parts separated by backslashes:
                        ' top-level name, second-level name, page name. Each part is compared
                        ' case-insensitively, and only checked pages count.
                        Dim ss() As String = Split(FoundTargetText, "\", , CompareMethod.Binary)
                        If ss.Length = 3 Then
                            For Each a As GUIExtensions.ListItem In curr.SubEntries.Values
                                For Each b As GUIExtensions.ListItem In a.SubEntries.Values
                                    For Each c As GUIExtensions.ListItem In b.SubEntries.Values
                                        If c.Checked AndAlso DirectCast(c.ConnectedValue, Unit).Name.ToLower = ss(2).ToLower AndAlso DirectCast(b.ConnectedValue, Unit).Name.ToLower = ss(1).ToLower AndAlso DirectCast(a.ConnectedValue, Unit).Name.ToLower = ss(0).ToLower Then
                                            FoundTarget = c.ConnectedValue
                                        End If
                                    Next
                                Next
                            Next
                        End If
                        If Not FoundTarget Is Nothing Then
                            _Player.StartLesson(FoundTarget)
                        Else
                            MsgBox("Die entsprechende Seite wurde Ihnen nicht freigeschaltet.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Seite nicht freigeschaltet")
                        End If
                    End If
                    Exit Sub
                End If
            End If
            ' Navigations not handled above reach every element of the open page, which can set
            ' Cancel through the ByRef argument.
            If Not CurrentElements Is Nothing Then
                For Each d As Editor.Elements.ElementBase In CurrentElements.Values
                    d.OnSiteNavigation(url, postData, Cancel)
                Next
            End If
        End If
    End Sub

End Class
End Namespace
