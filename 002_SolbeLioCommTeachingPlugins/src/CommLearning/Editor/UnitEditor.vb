Imports Crownwood.Magic.Menus
Imports SolbeLio.CommTeaching.Plugins.CommLearning.Editor.Elements

Namespace CommLearning.Editor
    ''' <summary>
    ''' The page editor, shown by CommLearningMain as a tab. It lists the page's elements in their
    ''' order (the check box is the element's Visible), adds them from the EditorPlugin's TagList,
    ''' shows the settings panel of the selected element (GetCreateForm; ClosingCreateForm commits
    ''' it when another element is chosen and before a preview or a save), previews the page
    ''' through HTMLBuilder and writes its .cl file through EditorPlugin.SavePage.
    ''' </summary>
    Public Class UnitEditor
        Inherits SolbeLio.CommTeaching.Docking.DockChild

        Private ReadOnly Unit As Unit
        Private ReadOnly Ed As EditorPlugin
        Private ReadOnly Connection As ICLConnection
        Private ReadOnly Elements As New ArrayList
        ' The element whose panel is shown, its panel, and the page as last loaded or saved.
        Private Shown As ElementBase
        Private ShownPanel As SolbeLio.CommTeaching.Docking.DockChild
        Private SavedData As Byte()

        Friend WithEvents lstElements As New ListView
        Friend WithEvents cmdAdd As New Button, cmdRemove As New Button, cmdUp As New Button, cmdDown As New Button, cmdPreview As New Button, cmdSave As New Button
        Friend Tabs As New TabControl
        Friend tpSettings As New TabPage("Eigenschaften"), tpPreview As New TabPage("Vorschau")
        Friend WithEvents brow As New GUIExtensions.Browser.HTMLControl

        Public Sub New(ByVal Unit As Unit, ByVal Ed As EditorPlugin, ByVal Connection As ICLConnection)
            MyBase.New()
            Me.Unit = Unit
            Me.Ed = Ed
            Me.Connection = Connection
            Text = "Editor: " & Unit.Name

            Dim Left As New Panel With {.Dock = DockStyle.Left, .Width = 210}
            Dim Buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 96}
            lstElements.View = View.Details
            lstElements.HeaderStyle = ColumnHeaderStyle.None
            lstElements.Columns.Add("Element", 180)
            lstElements.CheckBoxes = True
            lstElements.FullRowSelect = True
            lstElements.HideSelection = False
            lstElements.MultiSelect = False
            lstElements.Dock = DockStyle.Fill
            Dim Captions As String() = {"Hinzufügen...", "Entfernen", "Nach oben", "Nach unten", "Vorschau", "Speichern"}
            Dim Cmds As Button() = {cmdAdd, cmdRemove, cmdUp, cmdDown, cmdPreview, cmdSave}
            For i As Integer = 0 To Cmds.Length - 1
                Cmds(i).Text = Captions(i)
                Cmds(i).FlatStyle = FlatStyle.Popup
                Cmds(i).Size = New Size(96, 24)
            Next
            Buttons.Controls.AddRange(Cmds)
            Left.Controls.Add(lstElements)
            Left.Controls.Add(Buttons)
            brow.Dock = DockStyle.Fill
            tpPreview.Controls.Add(brow)
            Tabs.TabPages.AddRange(New TabPage() {tpSettings, tpPreview})
            Tabs.Dock = DockStyle.Fill
            MainForm.Controls.Add(Tabs)
            MainForm.Controls.Add(Left)
            MainForm.Size = New Size(760, 480)
            LoadUnit()
        End Sub

        ''' <summary>
        ''' (Re)reads the page from its file; a page without a file starts empty. An open panel is
        ''' dropped without being committed.
        ''' </summary>
        Public Sub LoadUnit()
            If ShownPanel IsNot Nothing Then tpSettings.Controls.Remove(ShownPanel.MainForm)
            Shown = Nothing
            ShownPanel = Nothing
            Elements.Clear()
            lstElements.Items.Clear()
            Dim Loaded As SortedList = Ed.LoadPage(Unit)
            If Loaded IsNot Nothing Then
                For Each E As ElementBase In Loaded.Values
                    AddToList(E)
                Next
            End If
            SavedData = Ed.GetPageData(Elements)
        End Sub

        Private Sub AddToList(ByVal E As ElementBase)
            E.Connection = Connection
            E.CurrentUnit = Unit
            Elements.Add(E)
            Dim Item As New ListViewItem(E.Name.Substring(E.Name.LastIndexOf("\") + 1))
            Item.Tag = E
            Item.Checked = E.Visible
            lstElements.Items.Add(Item)
        End Sub

        ''' <summary>
        ''' Shows the settings panel of E, after committing the one shown before.
        ''' </summary>
        Private Sub ShowElement(ByVal E As ElementBase)
            If E Is Shown Then Exit Sub
            CloseElement()
            If E Is Nothing Then Exit Sub
            ShownPanel = E.GetCreateForm()
            Shown = E
            If ShownPanel IsNot Nothing Then
                ShownPanel.MainForm.Dock = DockStyle.Fill
                tpSettings.Controls.Add(ShownPanel.MainForm)
            End If
            Tabs.SelectedTab = tpSettings
        End Sub

        Private Sub CloseElement()
            If Shown Is Nothing Then Exit Sub
            Shown.ClosingCreateForm()
            If ShownPanel IsNot Nothing Then tpSettings.Controls.Remove(ShownPanel.MainForm)
            Shown = Nothing
            ShownPanel = Nothing
        End Sub

        ''' <summary>
        ''' Commits the shown panel and opens it again, so the element holds what the panel shows.
        ''' </summary>
        Private Sub CommitShown()
            Dim E As ElementBase = Shown
            CloseElement()
            ShowElement(E)
        End Sub

        Private Sub lstElements_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstElements.SelectedIndexChanged
            If lstElements.SelectedItems.Count = 1 Then ShowElement(CType(lstElements.SelectedItems(0).Tag, ElementBase))
        End Sub

        Private Sub lstElements_ItemChecked(ByVal sender As Object, ByVal e As ItemCheckedEventArgs) Handles lstElements.ItemChecked
            CType(e.Item.Tag, ElementBase).Visible = e.Item.Checked
        End Sub

        ''' <summary>
        ''' The palette: the TagList's elements by the category their default name starts with. An
        ''' element that may stand only once on a page (Highlander) is offered while it is not there.
        ''' </summary>
        Private Sub cmdAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAdd.Click
            Dim pm As New PopupMenu
            For Each Proto As ElementBase In Ed.TagList
                Dim Parts As String() = Proto.Name.Split("\"c)
                Dim Category As MenuCommand = pm.MenuCommands(Parts(0))
                If Category Is Nothing Then Category = pm.MenuCommands.Add(New MenuCommand(Parts(0)))
                Dim Cmd As New MenuCommand(Parts(Parts.Length - 1))
                Cmd.Description = Proto.Description
                Cmd.Tag = Proto
                Cmd.Enabled = Not (Proto.Highlander AndAlso Elements.Cast(Of ElementBase).Any(Function(Other) Other.Tag = Proto.Tag))
                Category.MenuCommands.Add(Cmd)
            Next
            Dim Chosen As MenuCommand = pm.TrackPopup(cmdAdd.PointToScreen(New Point(0, cmdAdd.Height)))
            If Chosen IsNot Nothing AndAlso Chosen.Tag IsNot Nothing Then AddElement(CType(Chosen.Tag, ElementBase))
        End Sub

        ''' <summary>
        ''' Adds a new, visible element made from the palette's prototype and shows its panel.
        ''' </summary>
        Public Function AddElement(ByVal Proto As ElementBase) As ElementBase
            Dim E As ElementBase = Proto.CreateInstance()
            E.Visible = True
            AddToList(E)
            lstElements.Items(lstElements.Items.Count - 1).Selected = True
            ShowElement(E)
            Return E
        End Function

        Private Sub cmdRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdRemove.Click
            If lstElements.SelectedItems.Count = 0 Then Exit Sub
            Dim Item As ListViewItem = lstElements.SelectedItems(0)
            If MsgBox("Soll das Element """ & Item.Text & """ von der Seite entfernt werden?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Element entfernen?") = MsgBoxResult.No Then Exit Sub
            If Item.Tag Is Shown Then CloseElement()
            Elements.Remove(Item.Tag)
            Item.Remove()
        End Sub

        Private Sub cmdUp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdUp.Click
            MoveSelected(-1)
        End Sub

        Private Sub cmdDown_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDown.Click
            MoveSelected(1)
        End Sub

        ''' <summary>
        ''' Moves the selected element one place; the list's order is the order on the page.
        ''' </summary>
        Private Sub MoveSelected(ByVal Offset As Integer)
            If lstElements.SelectedItems.Count = 0 Then Exit Sub
            Dim Item As ListViewItem = lstElements.SelectedItems(0)
            Dim NewIndex As Integer = Item.Index + Offset
            If NewIndex < 0 OrElse NewIndex >= Elements.Count Then Exit Sub
            Elements.RemoveAt(Item.Index)
            Elements.Insert(NewIndex, Item.Tag)
            lstElements.Items.Remove(Item)
            lstElements.Items.Insert(NewIndex, Item)
            Item.Selected = True
        End Sub

        ''' <summary>
        ''' Writes the preview page (HTMLBuilder in preview mode) into the Temp folder and shows it.
        ''' </summary>
        Private Sub cmdPreview_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdPreview.Click
            CommitShown()
            Dim Path As String = CommLearningPlugin.CLRoot
            If Not Path.EndsWith("\") Then Path &= "\"
            Path &= "CommLearning\Temp\"
            Dim FileName As String = Unit.DataBaseDirectory.ToString & "_vorschau.htm"
            Dim Builder As New HTMLBuilder(Path, FileName)
            Builder.Start(Unit.Name, True, "", "", "", "", "", "")
            For Each Element As ElementBase In Elements
                Builder.ApplyElement(Element, True, False)
            Next
            Builder.CloseFile(True)
            Tabs.SelectedTab = tpPreview
            brow.Navigate(New Uri(Path & FileName).AbsoluteUri)
        End Sub

        ''' <summary>
        ''' The preview's links and forms lead nowhere: only the preview page itself is shown.
        ''' </summary>
        Private Sub brow_BeforeNavigate(ByVal url As String, ByVal flags As Integer, ByVal targetFrame As String, ByRef postData As Object, ByVal headers As String, ByRef Cancel As Boolean) Handles brow.BeforeNavigate
            Cancel = Not url.EndsWith("_vorschau.htm", StringComparison.OrdinalIgnoreCase)
        End Sub

        Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSave.Click
            CommitShown()
            SavePage()
        End Sub

        ''' <summary>
        ''' Writes the .cl file. The page's version goes up, so pupils holding the old content are
        ''' sent the new one.
        ''' </summary>
        Public Sub SavePage()
            Ed.SavePage(Unit, Elements)
            SavedData = Ed.GetPageData(Elements)
            Unit.Version += 1
        End Sub

        ''' <summary>
        ''' When the tab closes: a page that differs from its file is saved or kept on request.
        ''' </summary>
        Private Sub UnitEditor_Hiding(ByRef CancelHide As Boolean) Handles Me.Hiding
            Dim E As ElementBase = Shown
            CloseElement()
            If Ed.GetPageData(Elements).SequenceEqual(SavedData) Then Exit Sub
            Select Case MsgBox("Die Seite """ & Unit.Name & """ wurde geändert. Sollen die Änderungen gespeichert werden?", MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, "Seite speichern?")
                Case MsgBoxResult.Yes
                    SavePage()
                Case MsgBoxResult.Cancel
                    CancelHide = True
                    ShowElement(E)
            End Select
        End Sub
    End Class
End Namespace
