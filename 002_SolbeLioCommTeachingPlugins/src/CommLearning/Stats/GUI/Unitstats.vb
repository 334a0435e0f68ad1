' A form that shows a lesson tree, lists group members and the statistic elements recorded for
' them, and builds a paged statistics report. Selecting a tree node finds the matching tree entry
' and rebuilds the element list from the stat keys of the page-level units below it. The print
' button checks the selection and groups the checked members by their parent group. It also
' collects those page units, resets the paging state and opens the EasyPrinter dialog. That dialog
' raises RenderPrint once per page, and the Last* fields let each call resume where the previous
' page stopped.
Imports SolbeLio.CommTeaching.Extensions.Collections

Namespace CommLearning.Stats.GUI
    ''' <summary>
    ''' Its controls (tree view, two checkable list views, print button, help control and CheckBox1)
    ''' are created by InitializeComponent, and every event handler below works on them.
    ''' </summary>
    Friend Class Unitstats
        ''' <summary>
        ''' Declared WithEvents so that PrinterWindow_RenderPrint is hooked up; cmdPrint_Click
        ''' replaces the instance for every print run.
        ''' </summary>
        Private WithEvents PrinterWindow As GUIExtensions.EasyPrinter

        ''' <summary>
        ''' Provides HelpPlug and ViewStats for the help button.
        ''' </summary>
        Private WithEvents Connection As CommLearningPlugin

        ''' <summary>
        ''' Stores the tree root, plugin and editor before the controls exist, then shows the tree
        ''' and adds one checked row per member. Each row shows the group name, then the member
        ''' name.
        ''' </summary>
        Public Sub New(ByVal Root As GUIExtensions.ListItem, ByVal Con As CommLearningPlugin, ByVal Members As ArrayList, ByVal Editor As CommLearning.Editor.EditorPlugin)
            MyBase.New()

            ' These fields must be set before SetRoot and the member loop below, which read Root
            ' and Members.
            Connection = Con
            Me.Members = Members
            Me.Root = Root
            EditorPlug = Editor
            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'set the root
            ShiftTreeView1.SetRoot(Me.Root)

            'fill the member list
            Dim NewItem As ListViewItem
            Dim CurMember As CommGroup.CommGroupPlugin.Group.Member
            ' Every entry of Members is cast to Member, so the list passed in must contain only
            ' Member objects.
            For Each CurMember In Members
                NewItem = lvMembers.Items.Add(CurMember.Parent.Name)
                NewItem.SubItems.Add(CurMember.Name)
                ' The Tag keeps the Member object itself; RefreshElementList and cmdPrint_Click
                ' read it back from here instead of matching names.
                NewItem.Tag = CurMember
                ' All members start checked, so a print with no changes covers everyone.
                NewItem.Checked = True
            Next
        End Sub

        ''' <summary>
        ''' Members and Root are kept as passed in; Root is searched again on every tree selection.
        ''' </summary>
        Dim Members As ArrayList
        Dim Root As GUIExtensions.ListItem
        ''' <summary>
        ''' Its TagList maps element tags from the element list to the element objects that draw
        ''' their own statistics.
        ''' </summary>
        Dim EditorPlug As CommLearning.Editor.EditorPlugin

        ''' <summary>
        ''' Finds the tree entry for the selected node by object identity (Is) on ConnectedValue,
        ''' searching three levels below Root. Because of the Nothing guard, the first match in
        ''' traversal order wins, and a parent is checked before its children. If nothing matches,
        ''' CurrentUnitTree stays Nothing and the element list is left empty.
        ''' </summary>
        Private Sub ShiftTreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles ShiftTreeView1.AfterSelect
            ' The node Tag is assumed to hold a Unit; any other type makes DirectCast throw.
            Dim SelectedUnit As Unit = DirectCast(ShiftTreeView1.SelectedNode.Tag, Unit)
            CurrentUnit = SelectedUnit
            ' Cleared first so that an earlier selection's entry is not kept when the new unit is
            ' not found.
            CurrentUnitTree = Nothing

            Dim UnitTree1, UnitTree2, UnitTree3 As GUIExtensions.ListItem
            ' Level one lies directly under Root; levels two and three are its children and
            ' grandchildren.
            For Each UnitTree1 In DirectCast(Root.SubEntries, List).Values
                If CurrentUnitTree Is Nothing AndAlso UnitTree1.ConnectedValue Is SelectedUnit Then
                    CurrentUnitTree = UnitTree1
                End If
                For Each UnitTree2 In DirectCast(UnitTree1.SubEntries, List).Values
                    If CurrentUnitTree Is Nothing AndAlso UnitTree2.ConnectedValue Is SelectedUnit Then
                        CurrentUnitTree = UnitTree2
                    End If
                    For Each UnitTree3 In DirectCast(UnitTree2.SubEntries, List).Values
                        If CurrentUnitTree Is Nothing AndAlso UnitTree3.ConnectedValue Is SelectedUnit Then
                            CurrentUnitTree = UnitTree3
                        End If
                    Next
                Next
            Next
            ' The element list depends on the new selection, so it is rebuilt after the search.
            RefreshElementList()
        End Sub

        ''' <summary>
        ''' Rebuilds lvElements from the ExtraData keys of member stats. A selected Page uses its
        ''' own stats, a Unit uses its child entries and a Book uses its grandchildren; those are
        ''' the same units cmdPrint_Click collects. Each key is split at the first Seperator: the
        ''' part after it becomes the row text, the part before it the row Tag. For example, a key
        ''' made of "q1", Seperator, "Quiz" gives text "Quiz" and Tag "q1". Rows are unique by text,
        ''' so the first key with a given text sets its Tag.
        ''' </summary>
        Private Sub RefreshElementList()
            lvElements.Items.Clear()
            ' With no matching tree entry the list stays empty; CurrentUnitTree is read below
            ' without another check.
            If CurrentUnitTree Is Nothing Then
                Exit Sub
            End If
            ' BeginUpdate and EndUpdate stop the list from redrawing for each row added.
            lvElements.BeginUpdate()
            Dim CurrentMember As CommGroup.CommGroupPlugin.Group.Member
            Dim UnitTree, UnitTree2 As GUIExtensions.ListItem
            Dim CurrentElement As ListViewItem
            Dim CurPageUnit As Unit
            Dim CurSearchItem As ListViewItem
            ' Goes through every member row, checked or not, so unchecking a member does not
            ' remove its elements.
            For Each CurrentElement In lvMembers.Items
                CurrentMember = DirectCast(CurrentElement.Tag, CommGroup.CommGroupPlugin.Group.Member)
                ' The Unit default property returns the stat for a member, or Nothing if that
                ' member has no stat there.
                If CurrentUnit.UnitType = Unit.UnitTypeEnum.Page AndAlso Not CurrentUnit(CurrentMember) Is Nothing Then
                    For Each ExtraDataEntry As DictionaryEntry In CurrentUnit(CurrentMember).ExtraData
                        Dim ElementTag As String = DirectCast(ExtraDataEntry.Key, String)
                        ' A key without Seperator makes IndexOf return -1. Then this line gives
                        ' the whole key, but the next Substring call throws
                        ' ArgumentOutOfRangeException.
                        Dim CommandShow As String = ElementTag.Substring(ElementTag.IndexOf(Editor.EditorPlugin.Seperator) + 1)
                        Dim ElmTagg As String = ElementTag.Substring(0, ElementTag.IndexOf(Editor.EditorPlugin.Seperator))
                        Dim Elementfound As Boolean = False
                        ' A linear search over the rows added so far keeps the texts unique, so
                        ' the cost grows with the square of the element count.
                        For Each CurSearchItem In lvElements.Items
                            If CurSearchItem.Text = CommandShow Then
                                Elementfound = True
                                Exit For
                            End If
                        Next
                        If Elementfound = False Then
                            Dim NewItem As ListViewItem = lvElements.Items.Add(CommandShow)
                            NewItem.Tag = ElmTagg
                            NewItem.Checked = True
                        End If
                    Next
                End If
                ' The same child walk runs for each member, and the type checks below choose which
                ' level counts as pages.
                For Each UnitTree In DirectCast(CurrentUnitTree.SubEntries, List).Values
                    'Units
                    If CurrentUnit.UnitType = Unit.UnitTypeEnum.Unit Then
                        ' For a selected Unit, its direct children are the page units.
                        CurPageUnit = DirectCast(UnitTree.ConnectedValue, Unit)
                        If Not CurPageUnit(CurrentMember) Is Nothing Then
                            For Each ExtraDataEntry As DictionaryEntry In CurPageUnit(CurrentMember).ExtraData
                                Dim ElementTag As String = DirectCast(ExtraDataEntry.Key, String)
                                Dim CommandShow As String = ElementTag.Substring(ElementTag.IndexOf(Editor.EditorPlugin.Seperator) + 1)
                                Dim ElmTagg As String = ElementTag.Substring(0, ElementTag.IndexOf(Editor.EditorPlugin.Seperator))
                                Dim Elementfound As Boolean = False
                                For Each CurSearchItem In lvElements.Items
                                    If CurSearchItem.Text = CommandShow Then
                                        Elementfound = True
                                        Exit For
                                    End If
                                Next
                                If Elementfound = False Then
                                    Dim NewItem As ListViewItem = lvElements.Items.Add(CommandShow)
                                    NewItem.Tag = ElmTagg
                                    NewItem.Checked = True
                                End If
                            Next
                        End If
                    End If
                    'Pages
                    If Not UnitTree.SubEntries Is Nothing Then
                        ' For a selected Book, the grandchildren are the page units, so direct
                        ' children add nothing here.
                        For Each UnitTree2 In DirectCast(UnitTree.SubEntries, List).Values
                            If CurrentUnit.UnitType = Unit.UnitTypeEnum.Book Then
                                CurPageUnit = DirectCast(UnitTree2.ConnectedValue, Unit)
                                If Not CurPageUnit(CurrentMember) Is Nothing Then
                                    For Each ExtraDataEntry As DictionaryEntry In CurPageUnit(CurrentMember).ExtraData
                                        Dim ElementTag As String = DirectCast(ExtraDataEntry.Key, String)
                                        Dim CommandShow As String = ElementTag.Substring(ElementTag.IndexOf(Editor.EditorPlugin.Seperator) + 1)
                                        Dim ElmTagg As String = ElementTag.Substring(0, ElementTag.IndexOf(Editor.EditorPlugin.Seperator))
                                        Dim Elementfound As Boolean = False
                                        For Each CurSearchItem In lvElements.Items
                                            If CurSearchItem.Text = CommandShow Then
                                                Elementfound = True
                                                Exit For
                                            End If
                                        Next
                                        If Elementfound = False Then
                                            Dim NewItem As ListViewItem = lvElements.Items.Add(CommandShow)
                                            NewItem.Tag = ElmTagg
                                            NewItem.Checked = True
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                Next
            Next
            ' Must pair with BeginUpdate above, or the list stays frozen.
            lvElements.EndUpdate()
        End Sub

        ''' <summary>
        ''' Adds up opened time, opened time without repetitions and use count over all Units. For a
        ''' group it includes every member in Group.Members, not only checked ones; for a member it
        ''' includes that member only. Each row draws a label in the left half of the margin box and
        ''' its value from the middle. CurPos is ByRef, so the caller continues drawing below the
        ''' last row.
        ''' </summary>
        Private Sub ShowStats(ByVal Group As CommGroup.CommGroupPlugin.Group, ByVal Member As CommGroup.CommGroupPlugin.Group.Member, ByRef CurPos As Single, ByVal Units As Unit(), ByVal Page As System.Drawing.Printing.PrintPageEventArgs, ByVal IsGroup As Boolean)
            ' A pixel-sized font created for each call and disposed at the end; the shared
            ' Brushes.Black is not disposed.
            Dim MyFont As New Font(FontFamily.GenericSansSerif, 12.0!, FontStyle.Regular, GraphicsUnit.Pixel)
            Dim MyBrush As Brush = Brushes.Black
            Dim CurString As String
            Dim CurSize As SizeF
            ' Indented 5 units from the left margin, under the element headings drawn at Left + 5.
            Dim CurLeft As Single = Page.MarginBounds.Left + 5
            Dim TimeOpened, TimeOpenedWIR, TimesOpened, ElementsFound As Integer
            Dim CurStat As Stat
            Dim CurUnit As Unit
            Dim CurMember As CommGroup.CommGroupPlugin.Group.Member
            ' Units with no stat for a member add nothing, so totals show zero when no stat exists
            ' at all.
            If IsGroup Then
                For Each CurUnit In Units
                    For Each CurMember In Group.Members.Values
                        CurStat = CurUnit(CurMember)
                        If Not CurStat Is Nothing Then
                            TimeOpened += CurStat.TimeOpened
                            TimeOpenedWIR += CurStat.TimeOpenedWithoutRepetitions
                            TimesOpened += CurStat.TimesOpened
                            ElementsFound += 1
                        End If
                    Next
                Next
            Else
                For Each CurUnit In Units
                    CurStat = CurUnit(Member)
                    If Not CurStat Is Nothing Then
                        TimeOpened += CurStat.TimeOpened
                        TimeOpenedWIR += CurStat.TimeOpenedWithoutRepetitions
                        TimesOpened += CurStat.TimesOpened
                        ElementsFound += 1
                    End If
                Next
            End If

            'Time opened
            CurString = "Geöffnete Zeit:"
            ' Width is limited to half the margin box, so a long label wraps inside the left
            ' column instead of running into the value.
            CurSize = Page.Graphics.MeasureString(CurString, MyFont, Page.MarginBounds.Width \ 2)
            Page.Graphics.DrawString(CurString, MyFont, MyBrush, New RectangleF(New PointF(CurLeft, CurPos), CurSize))
            ' The total is read as seconds; for example, 3725 prints as 01:02:05 and 90000 as
            ' 1.01:00:00.
            Dim CurSpan As New TimeSpan(0, 0, 0, TimeOpened)
            CurString = CurSpan.ToString
            CurSize = Page.Graphics.MeasureString(CurString, MyFont, Page.MarginBounds.Width \ 2)
            Page.Graphics.DrawString(CurString, MyFont, MyBrush, New RectangleF(New PointF(CurLeft + Page.MarginBounds.Width \ 2, CurPos), CurSize))
            ' The row height comes from the value text measured last, not from the label.
            CurPos += CurSize.Height

            'Time opened without repetitions
            CurString = "Geöffnete Zeit (ohne Wiederholungen):"
            CurSize = Page.Graphics.MeasureString(CurString, MyFont, Page.MarginBounds.Width \ 2)
            Page.Graphics.DrawString(CurString, MyFont, MyBrush, New RectangleF(New PointF(CurLeft, CurPos), CurSize))
            CurSpan = New TimeSpan(0, 0, 0, TimeOpenedWIR)
            CurString = CurSpan.ToString
            CurSize = Page.Graphics.MeasureString(CurString, MyFont, Page.MarginBounds.Width \ 2)
            Page.Graphics.DrawString(CurString, MyFont, MyBrush, New RectangleF(New PointF(CurLeft + Page.MarginBounds.Width \ 2, CurPos), CurSize))
            CurPos += CurSize.Height

            'Times opened
            CurString = "Nutzungen:"
            CurSize = Page.Graphics.MeasureString(CurString, MyFont, Page.MarginBounds.Width \ 2)
            Page.Graphics.DrawString(CurString, MyFont, MyBrush, New RectangleF(New PointF(CurLeft, CurPos), CurSize))
            ' The count is followed by "x", so 7 uses print as "7x".
            CurString = TimesOpened & "x"
            CurSize = Page.Graphics.MeasureString(CurString, MyFont, Page.MarginBounds.Width \ 2)
            Page.Graphics.DrawString(CurString, MyFont, MyBrush, New RectangleF(New PointF(CurLeft + Page.MarginBounds.Width \ 2, CurPos), CurSize))
            ' The extra 5 leaves a gap before whatever the caller draws next.
            CurPos += CurSize.Height + 5
            MyFont.Dispose()
        End Sub

        ''' <summary>
        ''' Shows a message if no help plugin is loaded; otherwise opens the help page given by the
        ''' plugin's ViewStats.
        ''' </summary>
        Private Sub HelpControl1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpControl1.Click
            If Connection.HelpPlug Is Nothing Then
                MsgBox("Die Hilfe ist nicht verfügbar, bitte wenden Sie sich an Ihren Administrator oder fügen Sie das Hilfe- Plugin mit dem Pluginmanager unter ""Extras"", ""Optionen..."" unter ""Plugins"" ein.", MsgBoxStyle.Critical, "Hilfe nicht verfügbar")
            Else
                Connection.HelpPlug.ShowContent(Connection.ViewStats)
            End If
        End Sub

        Private Sub lvElements_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvElements.Resize
            ' The guard keeps the width positive and avoids indexing a missing column while the
            ' form is being built or shrunk.
            If lvElements.Width > 5 AndAlso lvElements.Columns.Count > 0 Then
                lvElements.Columns.Item(0).Width = lvElements.Width - 5
            End If
        End Sub

        Private Sub lvMembers_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvMembers.Resize
            If lvMembers.Width > 10 AndAlso lvMembers.Columns.Count > 1 Then
                ' Splits the width evenly between the group and member columns, minus 5 each; for
                ' example, a width of 300 gives two columns of 145.
                lvMembers.Columns.Item(0).Width = (lvMembers.Width \ 2) - 5
                lvMembers.Columns.Item(1).Width = (lvMembers.Width \ 2) - 5
            End If
        End Sub

        ''' <summary>
        ''' Set by the tree selection and read by RefreshElementList and cmdPrint_Click; both are
        ''' Nothing until a found node is selected.
        ''' </summary>
        Private CurrentUnitTree As GUIExtensions.ListItem
        Private CurrentUnit As Unit
        ''' <summary>
        ''' A typed copy of UnitList, made once per print run and passed to ShowStats and each
        ''' element's OnDrawStat.
        ''' </summary>
        Private UnitListArray As Unit()
        Private UnitList As ArrayList
        ''' <summary>
        ''' Keys are groups in the order their first checked member appears; each value is an
        ''' ArrayList of that group's checked members. RenderPrint reads keys and lists by the same
        ''' index.
        ''' </summary>
        Private Groups As Extensions.Collections.List
        ''' <summary>
        ''' Paging state: each Last* entry index is the loop position where the next page resumes.
        ''' </summary>
        Private LastGroupEntry As Integer
        ''' <summary>
        ''' The *Finished flags mark a heading or summary already drawn on an earlier page, so the
        ''' resumed page skips it once and then clears the flag.
        ''' </summary>
        Private LastGroupNameFinished As Boolean
        Private LastGroupStatFinished As Boolean
        Private LastMemberEntry As Integer
        Private LastMemberNameFinished As Boolean
        Private LastMemberStatFinished As Boolean
        Private LastElmEntry As Integer
        ''' <summary>
        ''' The G-prefixed fields track the group-level element loop, apart from the per-member
        ''' element loop.
        ''' </summary>
        Private GLastElmEntry As Integer
        Private LastElmNameFinished As Boolean
        Private GLastElmNameFinished As Boolean
        ''' <summary>
        ''' The title block is drawn only on the first page of a render pass.
        ''' </summary>
        Private PreLogFinished As Boolean
        ''' <summary>
        ''' Counts the pages of the current pass; it is also used to size the preview at the end.
        ''' </summary>
        Private CurPageNum As Integer

        ''' <summary>
        ''' Checks the selection in order: unit, then members, then elements (only needed when the
        ''' summary check box is off), then an installed printer. It then gathers the report data,
        ''' resets paging and opens the modal printer dialog.
        ''' </summary>
        Private Sub cmdPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPrint.Click
            If CurrentUnit Is Nothing OrElse CurrentUnitTree Is Nothing Then
                MsgBox("Kein Buch, Seite oder Lektion ausgewählt.", MsgBoxStyle.Exclamation, "Ungültige Auswahl")
                Exit Sub
            End If
            If lvMembers.CheckedItems.Count = 0 Then
                MsgBox("Kein Mitglied gewählt.", MsgBoxStyle.Exclamation, "Ungültige Auswahl")
                Exit Sub
            End If
            ' With CheckBox1 checked, the group and member summaries alone are enough content, so
            ' no element has to be selected.
            If CheckBox1.Checked = False AndAlso lvElements.CheckedItems.Count = 0 Then
                MsgBox("Kein Statistik- Element ausgewählt.", MsgBoxStyle.Exclamation, "Ungültige Auswahl")
                Exit Sub
            End If
            If System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count = 0 Then
                MsgBox("Sie haben keinen Drucker installiert. Deshalb kann die Statistik nicht angezeigt werden. Bitte installieren Sie einen Drucker.", MsgBoxStyle.Exclamation, "Kein Drucker installiert")
                Exit Sub
            End If
            ' A new printer window for each run; the WithEvents field moves the RenderPrint
            ' handler to this instance.
            PrinterWindow = New GUIExtensions.EasyPrinter(1)

            'get units to show stats from
            UnitList = New ArrayList
            Groups = New Extensions.Collections.List
            Dim tmpGroup As ArrayList
            Dim CurItem As ListViewItem
            Dim CurMember As CommGroup.CommGroupPlugin.Group.Member
            ' Checked members are grouped by their parent group, and the Contains check keeps a
            ' member from appearing twice in its group list.
            For Each CurItem In lvMembers.CheckedItems
                CurMember = DirectCast(CurItem.Tag, CommGroup.CommGroupPlugin.Group.Member)
                If Groups.ContainsKey(CurMember.Parent) Then
                    tmpGroup = DirectCast(Groups(CurMember.Parent), ArrayList)
                    If Not tmpGroup.Contains(CurMember) Then
                        tmpGroup.Add(CurMember)
                    End If
                Else
                    tmpGroup = New ArrayList
                    tmpGroup.Add(CurMember)
                    Groups.Add(CurMember.Parent, tmpGroup)
                End If
            Next
            ' A selected Page reports on itself. A Unit reports on its child pages and a Book on
            ' its grandchildren, matching RefreshElementList.
            If CurrentUnit.UnitType = Unit.UnitTypeEnum.Page Then
                UnitList.Add(CurrentUnit)
            End If
            Dim UnitTree1, UnitTree2 As GUIExtensions.ListItem
            Dim CurPageUnit As Unit
            For Each UnitTree1 In DirectCast(CurrentUnitTree.SubEntries, List).Values
                If CurrentUnit.UnitType = Unit.UnitTypeEnum.Unit Then
                    CurPageUnit = DirectCast(UnitTree1.ConnectedValue, Unit)
                    UnitList.Add(CurPageUnit)
                End If
                If Not UnitTree1.SubEntries Is Nothing Then
                    For Each UnitTree2 In DirectCast(UnitTree1.SubEntries, List).Values
                        If CurrentUnit.UnitType = Unit.UnitTypeEnum.Book Then
                            CurPageUnit = DirectCast(UnitTree2.ConnectedValue, Unit)
                            UnitList.Add(CurPageUnit)
                        End If
                    Next
                End If
            Next
            ' ToArray with a type gives a Unit() array; it throws if UnitList holds anything but
            ' Unit objects.
            UnitListArray = DirectCast(UnitList.ToArray(GetType(Unit)), Unit())

            'reset print parameters
            LastGroupEntry = 0
            LastGroupNameFinished = False
            LastGroupStatFinished = False
            LastMemberEntry = 0
            LastMemberNameFinished = False
            LastMemberStatFinished = False
            LastElmEntry = 0
            GLastElmEntry = 0
            LastElmNameFinished = False
            GLastElmNameFinished = False
            PreLogFinished = False
            CurPageNum = 0

            ' RenderPrint is raised while this modal dialog is open, once per page of each preview
            ' or print pass.
            PrinterWindow.ShowDialog()
        End Sub

        ''' <summary>
        ''' Draws one page and keeps its place in the member fields. Order: title block (first page
        ''' only), page number at top and bottom, then for each group its heading, summary and
        ''' group-level element stats, then for each member its heading, summary and element stats.
        ''' The bottom check runs after each block, so a block that crosses the bottom margin stays
        ''' on this page. The next call then resumes with the following block, with the Finished
        ''' flags set to skip what was already drawn.
        ''' </summary>
        Private Sub PrinterWindow_RenderPrint(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal PreviewControl As System.Windows.Forms.PrintPreviewControl) Handles PrinterWindow.RenderPrint
            Dim CurTop As Single = e.MarginBounds.Top
            Dim CurRect As RectangleF
            Dim CurSize As SizeF
            Dim SRect As RectangleF
            Dim CurString As String
            Dim CurGroup As CommGroup.CommGroupPlugin.Group
            Dim CurBrush As Brush
            Dim CurFont As Font
            Dim ZWidth As Integer = e.MarginBounds.Width
            Dim CurUnit As Unit
            Dim CurItem As ListViewItem
            Dim CurGElmEntry As Integer

            'draw pre log
            If Not PreLogFinished Then
                ' The title carries the current date and time, taken when the first page of each
                ' pass is drawn.
                CurString = "Lektionen- Statistik vom " & Now.ToShortDateString & " um " & Now.ToShortTimeString & "."
                CurFont = Styles.Heading1
                CurBrush = New SolidBrush(Styles.Heading1Color)
                SRect = New RectangleF(New PointF(e.MarginBounds.Left, CurTop), e.Graphics.MeasureString(CurString, CurFont, ZWidth))
                CurRect = SRect
                e.Graphics.DrawString(CurString, CurFont, CurBrush, CurRect)
                ' A rule from just after the text to the right margin at mid-height, drawn only
                ' when the text leaves room; other headings use the same pattern.
                If SRect.Width < ZWidth Then e.Graphics.DrawLine(Pens.Black, e.MarginBounds.Left + SRect.Width + 5, CurTop + (SRect.Height / 2), e.MarginBounds.Right, CurTop + (SRect.Height / 2))
                CurTop += SRect.Height
                CurBrush.Dispose()
                CurString = "Seiten: "
                ' Lists the names of all units in the report; with no units the text stays
                ' "Seiten: " because it does not end with ", ".
                For Each CurUnit In UnitList
                    CurString &= CurUnit.Name & ", "
                Next
                If CurString.EndsWith(", ") Then CurString = CurString.Substring(0, CurString.Length - 2)
                CurFont = Styles.TextSmall
                CurBrush = New SolidBrush(Styles.Heading1Color)
                SRect = New RectangleF(New PointF(e.MarginBounds.Left, CurTop), e.Graphics.MeasureString(CurString, CurFont, ZWidth))
                CurRect = SRect
                e.Graphics.DrawString(CurString, CurFont, CurBrush, CurRect)
                CurTop += SRect.Height
                CurBrush.Dispose()
                PreLogFinished = True
            End If

            'draw page header
            CurPageNum += 1
            CurString = "Seite " & CurPageNum
            CurFont = Styles.TextSmall
            CurBrush = New SolidBrush(Color.Black)
            CurSize = e.Graphics.MeasureString(CurString, CurFont, ZWidth)
            SRect = New RectangleF(New PointF(e.MarginBounds.Left + CSng(e.MarginBounds.Width / 2) - CurSize.Width / 2, e.PageBounds.Top), CurSize)
            CurRect = SRect
            e.Graphics.DrawString(CurString, CurFont, CurBrush, CurRect)

            'draw page footer
            SRect = New RectangleF(New PointF(e.MarginBounds.Left + CSng(e.MarginBounds.Width / 2) - CurSize.Width / 2, e.PageBounds.Bottom - CurSize.Height - 1), CurSize)
            CurRect = SRect
            e.Graphics.DrawString(CurString, CurFont, CurBrush, CurRect)

            CurBrush.Dispose()

            ' Resumes at the group that overflowed the previous page; the inner loops then resume
            ' through their own saved indices.
            For CurGroupEntry As Integer = LastGroupEntry To Groups.Count - 1
                CurGroup = DirectCast(Groups.SimpleKeyCollection(CurGroupEntry), CommGroup.CommGroupPlugin.Group)

                'Draw group header
                If Not LastGroupNameFinished Then
                    CurString = "Gruppe: " & CurGroup.Name
                    CurFont = Styles.Heading1
                    CurBrush = New SolidBrush(Styles.Heading1Color)
                    SRect = New RectangleF(New PointF(e.MarginBounds.Left, CurTop), e.Graphics.MeasureString(CurString, CurFont, ZWidth))
                    CurRect = SRect
                    e.Graphics.DrawString(CurString, CurFont, CurBrush, CurRect)
                    If SRect.Width < ZWidth Then e.Graphics.DrawLine(Pens.Black, e.MarginBounds.Left + SRect.Width + 5, CurTop + (SRect.Height / 2), e.MarginBounds.Right, CurTop + (SRect.Height / 2))
                    CurTop += SRect.Height
                    CurBrush.Dispose()
                Else
                    ' The heading was drawn on the previous page; clearing the flag makes later
                    ' groups draw theirs.
                    LastGroupNameFinished = False
                End If
                ' Overflow after the group heading means everything below it starts fresh on the
                ' next page.
                If CurTop > e.MarginBounds.Bottom Then
                    LastGroupEntry = CurGroupEntry
                    LastGroupNameFinished = True
                    LastGroupStatFinished = False
                    LastMemberEntry = 0
                    LastMemberNameFinished = False
                    LastMemberStatFinished = False
                    LastElmEntry = 0
                    GLastElmEntry = 0
                    LastElmNameFinished = False
                    GLastElmNameFinished = False
                    e.HasMorePages = True
                    Exit Sub
                End If

                'draw group- statistic
                If Not LastGroupStatFinished Then
                    ' Group totals over all units; with CheckBox1 off nothing is drawn, but the
                    ' stat flag is still honoured on resume.
                    If CheckBox1.Checked Then ShowStats(CurGroup, Nothing, CurTop, UnitListArray, e, True)
                Else
                    LastGroupStatFinished = False
                End If
                If CurTop > e.MarginBounds.Bottom Then
                    LastGroupEntry = CurGroupEntry
                    LastGroupNameFinished = True
                    LastGroupStatFinished = True
                    LastMemberEntry = 0
                    LastMemberNameFinished = False
                    LastMemberStatFinished = False
                    LastElmEntry = 0
                    GLastElmEntry = 0
                    LastElmNameFinished = False
                    GLastElmNameFinished = False
                    e.HasMorePages = True
                    Exit Sub
                End If

                ' First the statistics of each checked element for the whole group; list order
                ' decides print order.
                For CurGElmEntry = GLastElmEntry To lvElements.CheckedItems.Count - 1
                    'element name
                    CurItem = lvElements.CheckedItems.Item(CurGElmEntry)
                    If Not GLastElmNameFinished Then
                        CurString = CurItem.Text & " für Gruppe: " & CurGroup.Name
                        CurFont = Styles.Heading2
                        CurBrush = New SolidBrush(Styles.Heading2Color)
                        SRect = New RectangleF(New PointF(e.MarginBounds.Left + 5, CurTop), e.Graphics.MeasureString(CurString, CurFont, ZWidth))
                        CurRect = SRect
                        e.Graphics.DrawString(CurString, CurFont, CurBrush, CurRect)
                        If SRect.Width < ZWidth Then e.Graphics.DrawLine(Pens.Black, e.MarginBounds.Left + SRect.Width + 5, CurTop + (SRect.Height / 2), e.MarginBounds.Right, CurTop + (SRect.Height / 2))
                        CurTop += SRect.Height + 5
                        CurBrush.Dispose()
                    Else
                        GLastElmNameFinished = False
                    End If
                    If CurTop > e.MarginBounds.Bottom Then
                        LastGroupEntry = CurGroupEntry
                        LastGroupNameFinished = True
                        LastGroupStatFinished = True
                        LastMemberEntry = 0
                        LastMemberNameFinished = False
                        LastMemberStatFinished = False
                        LastElmEntry = 0
                        ' Resumes at this same element with its heading marked done.
                        GLastElmEntry = CurGElmEntry
                        LastElmNameFinished = False
                        GLastElmNameFinished = True
                        e.HasMorePages = True
                        Exit Sub
                    End If

                    'draw element
                    For Each CurElement As Editor.Elements.ElementBase In EditorPlug.TagList
                        If DirectCast(CurItem.Tag, String) = CurElement.Tag Then
                            Try
                                CurElement.OnDrawStat(CurGroup, Nothing, True, UnitListArray, CurTop, e)
                            Catch
                                MsgBox("Es ist ein Fehler beim Generieren der Statistik des Elementes """ & CurItem.Text & """ aufgetreten. Stellen Sie sicher, dass Sie eine ausreichend große Papiergröße (wie DIN A4) gewählt haben und die Seitenränder richtig eingestellt sind. Sollte dieser Fehler weiterhin auftreten, wenden Sie sich bitte an den SolbeLio Support.", MsgBoxStyle.Exclamation, "Fehler aufgetreten")
                            End Try
                        End If
                    Next
                    ' The check can only see progress that OnDrawStat made to CurTop.
                    If CurTop > e.MarginBounds.Bottom Then
                        LastGroupEntry = CurGroupEntry
                        LastGroupNameFinished = True
                        LastGroupStatFinished = True
                        LastMemberEntry = 0
                        LastMemberNameFinished = False
                        LastMemberStatFinished = False
                        LastElmEntry = 0
                        GLastElmEntry = CurGElmEntry
                        LastElmNameFinished = False
                        GLastElmNameFinished = True
                        e.HasMorePages = True
                        Exit Sub
                    End If
                Next
                ' The group-level elements are done, so their resume state is cleared before the
                ' members are drawn.
                GLastElmEntry = 0
                GLastElmNameFinished = False
                ' GetByIndex uses the same index as SimpleKeyCollection above, so this is the
                ' member list of CurGroup.
                Dim CurMemberList As ArrayList = DirectCast(Groups.GetByIndex(CurGroupEntry), ArrayList)

                For CurMemberEntry As Integer = LastMemberEntry To CurMemberList.Count - 1
                    'Draw member
                    Dim CurMember As CommGroup.CommGroupPlugin.Group.Member = DirectCast(CurMemberList.Item(CurMemberEntry), CommGroup.CommGroupPlugin.Group.Member)
                    ' The loop bounds were fixed on entry, so clearing the resume index here only
                    ' makes the next group's member loop start at 0.
                    LastMemberEntry = 0

                    'Draw member header
                    If Not LastMemberNameFinished Then
                        CurString = "Gruppe: " & CurGroup.Name & "; Mitglied: " & CurMember.Name
                        CurFont = Styles.Heading1
                        CurBrush = New SolidBrush(Styles.Heading1Color)
                        SRect = New RectangleF(New PointF(e.MarginBounds.Left, CurTop), e.Graphics.MeasureString(CurString, CurFont, ZWidth))
                        CurRect = SRect
                        e.Graphics.DrawString(CurString, CurFont, CurBrush, CurRect)
                        If SRect.Width < ZWidth Then e.Graphics.DrawLine(Pens.Black, e.MarginBounds.Left + SRect.Width + 5, CurTop + (SRect.Height / 2), e.MarginBounds.Right, CurTop + (SRect.Height / 2))
                        CurTop += SRect.Height
                        CurBrush.Dispose()
                    Else
                        LastMemberNameFinished = False
                    End If
                    ' Resumes this member with its heading marked done; the element loops start
                    ' over.
                    If CurTop > e.MarginBounds.Bottom Then
                        LastGroupEntry = CurGroupEntry
                        LastGroupNameFinished = True
                        LastGroupStatFinished = True
                        LastMemberEntry = CurMemberEntry
                        LastMemberNameFinished = True
                        LastMemberStatFinished = False
                        LastElmEntry = 0
                        GLastElmEntry = CurGElmEntry
                        LastElmNameFinished = False
                        GLastElmNameFinished = True
                        e.HasMorePages = True
                        Exit Sub
                    End If


                    'draw member- statistic
                    If Not LastMemberStatFinished Then
                        ' Per-member totals use the same ShowStats call with IsGroup False.
                        If CheckBox1.Checked Then ShowStats(CurGroup, CurMember, CurTop, UnitListArray, e, False)
                    Else
                        LastMemberStatFinished = False
                    End If
                    If CurTop > e.MarginBounds.Bottom Then
                        LastGroupEntry = CurGroupEntry
                        LastGroupNameFinished = True
                        LastGroupStatFinished = True
                        LastMemberEntry = CurMemberEntry
                        LastMemberNameFinished = True
                        LastMemberStatFinished = True
                        LastElmEntry = 0
                        GLastElmEntry = CurGElmEntry
                        LastElmNameFinished = False
                        GLastElmNameFinished = True
                        e.HasMorePages = True
                        Exit Sub
                    End If

                    ' The per-member element loop works like the group-level one, with its own
                    ' resume index and heading flag.
                    For CurElmEntry As Integer = LastElmEntry To lvElements.CheckedItems.Count - 1
                        'element name
                        CurItem = lvElements.CheckedItems.Item(CurElmEntry)
                        If Not LastElmNameFinished Then
                            CurString = CurItem.Text & " für Mitglied: " & CurMember.Name
                            CurFont = Styles.Heading2
                            CurBrush = New SolidBrush(Styles.Heading2Color)
                            SRect = New RectangleF(New PointF(e.MarginBounds.Left + 5, CurTop), e.Graphics.MeasureString(CurString, CurFont, ZWidth))
                            CurRect = SRect
                            e.Graphics.DrawString(CurString, CurFont, CurBrush, CurRect)
                            If SRect.Width < ZWidth Then e.Graphics.DrawLine(Pens.Black, e.MarginBounds.Left + SRect.Width + 5, CurTop + (SRect.Height / 2), e.MarginBounds.Right, CurTop + (SRect.Height / 2))
                            CurTop += SRect.Height + 5
                            CurBrush.Dispose()
                        Else
                            LastElmNameFinished = False
                        End If
                        If CurTop > e.MarginBounds.Bottom Then
                            LastGroupEntry = CurGroupEntry
                            LastGroupNameFinished = True
                            LastGroupStatFinished = True
                            LastMemberEntry = CurMemberEntry
                            LastMemberNameFinished = True
                            LastMemberStatFinished = True
                            LastElmEntry = CurElmEntry
                            GLastElmEntry = CurGElmEntry
                            LastElmNameFinished = True
                            GLastElmNameFinished = True
                            e.HasMorePages = True
                            Exit Sub
                        End If

                        'Draw element
                        For Each CurElement As Editor.Elements.ElementBase In EditorPlug.TagList
                            If DirectCast(CurItem.Tag, String) = CurElement.Tag Then
                                Try
                                    ' Passes the member's parent group with IsGroup False, so each
                                    ' element draws the statistic for this one member.
                                    CurElement.OnDrawStat(CurMember.Parent, CurMember, False, UnitListArray, CurTop, e)
                                Catch
                                    MsgBox("Es ist ein Fehler beim Generieren der Statistik des Elementes """ & CurItem.Text & """ aufgetreten. Stellen Sie sicher, dass Sie eine ausreichend große Papiergröße (wie DIN A4) gewählt haben und die Seitenränder richtig eingestellt sind. Sollte dieser Fehler weiterhin auftreten, wenden Sie sich bitte an den SolbeLio Support.", MsgBoxStyle.Exclamation, "Fehler aufgetreten")
                                End Try
                            End If
                        Next
                        If CurTop > e.MarginBounds.Bottom Then
                            LastGroupEntry = CurGroupEntry
                            LastGroupNameFinished = True
                            LastGroupStatFinished = True
                            LastMemberEntry = CurMemberEntry
                            LastMemberNameFinished = True
                            LastMemberStatFinished = True
                            LastElmEntry = CurElmEntry
                            GLastElmEntry = CurGElmEntry
                            LastElmNameFinished = True
                            GLastElmNameFinished = True
                            e.HasMorePages = True
                            Exit Sub
                        End If

                    Next
                    ' Cleared after each member so the next member starts with the first element.
                    LastElmEntry = 0
                Next
            Next
            ' Reached only when all content is drawn. The preview is set to show as many rows as
            ' there are pages, so every page appears.
            If PreviewControl.Rows <> CurPageNum Then PreviewControl.Rows = CurPageNum
            ' Resets everything, including the title and page counter, so the next pass (such as
            ' printing after preview) starts again from the first page.
            LastGroupEntry = 0
            LastGroupNameFinished = False
            LastGroupStatFinished = False
            LastMemberEntry = 0
            LastMemberNameFinished = False
            LastMemberStatFinished = False
            LastElmEntry = 0
            GLastElmEntry = 0
            LastElmNameFinished = False
            GLastElmNameFinished = False
            PreLogFinished = False
            CurPageNum = 0
        End Sub

        ''' <summary>
        ''' Rebuilds the element list whenever a member's check state is about to change.
        ''' </summary>
        Private Sub lvMembers_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lvMembers.ItemCheck
            RefreshElementList()
        End Sub
    End Class
End Namespace
