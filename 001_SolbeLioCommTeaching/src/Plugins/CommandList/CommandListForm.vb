' Shows a plugin's commands as a category tree, with a description panel and a related-tasks
' panel, and runs the chosen command. The plugin's UpdateList event rebuilds the tree from its
' Categories, and RefreshRelatedTasks rebuilds the link rows from its RelatedTasks. Double-click,
' the execute button, Enter, a related-task link and a drag drop all run a command the same way. A
' command that has an ExtPanel is shown in a modal Balloon, and only when its OnSelectionChanged
' returns True; any other command raises its execute event. CurSel carries the shown command to
' the help link.
Imports SolbeLio.CommTeaching.GUIExtensions
Imports SolbeLio.CommTeaching.Logging
Imports System.Windows.Forms
Imports SolbeLio.CommTeaching.GUIExtensions.Win32API_Declarations
Imports System.Drawing
Imports SolbeLio.CommTeaching.GUIExtensions.Win32API_Declarations.Consts

Namespace Plugins.CommandList
    Partial Friend NotInheritable Class CommandListForm
        Inherits SolbeLio.CommTeaching.Docking.DockChild

        ''' <summary>
        ''' Takes the plugin whose events drive this form. The theme draws on system Control
        ''' colours: Light for the form background and LightLight for the panels. Start and end
        ''' colours are both Control, so the panel header gradients come out flat.
        ''' </summary>
        Public Sub New(ByVal TheCLP As CommandListPlugin)
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call
            ' Mono takes the tree's anchor margins anew from a squeezed panel when it is made or shown, so the panel keeps room for them.
            CmdPanel.MinimumSize = New Size(0, CmdPanel.Height - tvCmds.Height)

            ' Assigning CLP here hooks the UpdateList and RefreshRelatedTasks handlers, since the
            ' field is declared WithEvents.
            CatsList = New Collections.SortedList()
            CLP = TheCLP

            ' Add theme colours
            Dim GroupColor As Drawing.Color = System.Drawing.SystemColors.Control
            Dim FadeColor As Drawing.Color = System.Drawing.SystemColors.Control
            Dim LinkTextColor As Drawing.Color = System.Drawing.SystemColors.ControlText
            Dim BGColor As Drawing.Color
            Dim PanelBGColor As Drawing.Color

            BGColor = System.Windows.Forms.ControlPaint.Light(System.Drawing.SystemColors.Control)
            PanelBGColor = System.Windows.Forms.ControlPaint.LightLight(System.Drawing.SystemColors.Control)
            LinkTextColor = System.Drawing.SystemColors.ControlText

            MainForm.BackColor = BGColor
            txtCmdDesc.BackColor = PanelBGColor
            RelatedTasksPanel.StartColour = GroupColor
            RelatedTasksPanel.EndColour = FadeColor
            RelatedTasksPanel.BackColor = PanelBGColor
            RelatedTasksPanel.TitleFontColour = LinkTextColor
            CmdPanel.StartColour = GroupColor
            CmdPanel.EndColour = FadeColor
            CmdPanel.BackColor = PanelBGColor
            CmdPanel.TitleFontColour = LinkTextColor
            InfoPanel.StartColour = GroupColor
            InfoPanel.EndColour = FadeColor
            InfoPanel.BackColor = PanelBGColor
            InfoPanel.TitleFontColour = LinkTextColor
        End Sub

        ''' <summary>
        ''' WithEvents binding: each new value assigned to it moves the two Handles subscriptions
        ''' onto that object.
        ''' </summary>
        Public WithEvents CLP As CommandListPlugin

#Region "PopulateTreeView"
        ''' <summary>
        ''' Merges the tree with CLP.Categories instead of clearing it, so nodes that still exist
        ''' keep their expansion and selection. New categories go in sorted position, new commands
        ''' are appended, and stale nodes are removed afterwards.
        ''' </summary>
        Private Sub PopulateTreeView()
            tvCmds.BeginUpdate()

            Dim Cat As CommandListPlugin.Category
            Dim Cmd As CommandListPlugin.Command

            Dim CatTN As Windows.Forms.TreeNode
            Dim CmdTN As Windows.Forms.TreeNode

            For Each Cat In CLP.Categories
                Dim CatFound As Boolean = False
                ' Counts the existing nodes whose text sorts before the name. With roots "A" and
                ' "C" and a new "B", only "A" counts, so "B" is inserted at 1. This keeps the
                ' roots sorted when they already were.
                Dim CatTNInsert As Int32 = 0
                For Each CatTN In tvCmds.Nodes
                    If CatTN.Text.CompareTo(Cat.Name) < 0 Then
                        CatTNInsert += 1
                    End If
                    If CatTN.Text = Cat.Name Then
                        CatFound = True
                        Exit For
                    End If
                Next
                If CatFound = False Then
                    CatTN = New Windows.Forms.TreeNode(Cat.Name, 0, 0)
                    CatTN.Tag = Cat
                    tvCmds.Nodes.Insert(CatTNInsert, CatTN)
                End If
                ' When the category was found, CatTN is still the matching node, because Exit For
                ' left the loop variable on it. Commands are matched to their nodes by display
                ' name only.
                For Each Cmd In Cat.Commands
                    Dim CmdFound As Boolean = False
                    For Each CmdTN In CatTN.Nodes
                        If CmdTN.Text = Cmd.Name Then
                            CmdFound = True
                            Exit For
                        End If
                    Next
                    If CmdFound = False Then
                        CmdTN = New Windows.Forms.TreeNode(Cmd.Name, Cmd.IconType, Cmd.IconType)
                        CmdTN.Tag = Cmd
                        CatTN.Nodes.Add(CmdTN)
                        ' Expands the category whenever a new command is added to it, so newly
                        ' added commands are visible.
                        CatTN.Expand()
                    End If
                Next
            Next

            ' Second pass: collects, without removing, the category nodes whose name has left
            ' CLP.Categories, along with all their children. It also collects command nodes whose
            ' Tag object is no longer in the category's Commands. Removal is deferred because
            ' removing nodes while enumerating a Nodes collection would change that collection
            ' mid-loop.
            Dim OldTNs As New Collections.ArrayList
            For Each CatTN In tvCmds.Nodes
                Dim CatFound As Boolean = False
                For Each Cat In CLP.Categories
                    If Cat.Name = CatTN.Text Then
                        CatFound = True
                        Exit For
                    End If
                Next
                If CatFound = False Then
                    For Each CmdTN In CatTN.Nodes
                        OldTNs.Add(CmdTN)
                    Next
                    OldTNs.Add(CatTN)
                Else
                    For Each CmdTN In CatTN.Nodes
                        ' Cat is the matched category here, again left on it by Exit For. This
                        ' test compares the Command object itself, not its name.
                        If Cat.Commands.Contains(CmdTN.Tag) = False Then
                            OldTNs.Add(CmdTN)
                        End If
                    Next
                End If
            Next

            For Each OldTN As Windows.Forms.TreeNode In OldTNs
                OldTN.Tag = Nothing     '' Prevent any memory leaks
                OldTN.Remove()
            Next

            tvCmds.EndUpdate()

            ' Scrolls the tree back to the first root node after a rebuild.
            If tvCmds.Nodes.Count > 0 Then
                tvCmds.Nodes(0).EnsureVisible()
            End If
        End Sub
#End Region

        Private Sub CLP_UpdateList() Handles CLP.UpdateList
            PopulateTreeView()
        End Sub

        ''' <summary>
        ''' Command currently shown in the info panel, or Nothing when a category is shown. The help
        ''' link reads it.
        ''' </summary>
        Private CurSel As CommandListPlugin.Command
        ''' <summary>
        ''' A node whose Tag is not a Command, including one with no Tag, is treated as a category.
        ''' Selecting it disables the help link and clears the info panel's command.
        ''' </summary>
        Private Sub tvCmds_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvCmds.AfterSelect
            ' Handle selection changes
            If TypeOf (tvCmds.SelectedNode.Tag) Is CommandListPlugin.Command = False Then
                ' A category is selected
                CurSel = Nothing
                InfoPanel.TitleText = tvCmds.SelectedNode.Text
                LinkLabel1.Enabled = False
                txtCmdDesc.Text = "Kategorie"
                DoUnSel()
            Else
                ' A command is selected
                CurSel = CType(tvCmds.SelectedNode.Tag, CommandListPlugin.Command)
                InfoPanel.TitleText = tvCmds.SelectedNode.Text
                txtCmdDesc.Text = CurSel.Description
                LinkLabel1.Enabled = True
            End If
        End Sub

        Private Sub tvCmds_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvCmds.VisibleChanged
            ' Mono's tree places its scroll bar only on a resize while shown, so it places it anew once shown.
            If tvCmds.Visible Then tvCmds.Scrollable = False : tvCmds.Scrollable = True
        End Sub

        ''' <summary>
        ''' Runs the selected node's command. Category nodes and untagged nodes do nothing. An
        ''' ExtPanel command opens a modal Balloon anchored on screen at cmdExec's horizontal
        ''' centre, 3 pixels below its top. Other commands raise their execute event.
        ''' </summary>
        Private Sub tvCmds_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvCmds.DoubleClick
            If tvCmds.SelectedNode Is Nothing Then
                MsgBox("Bitte markieren Sie eine Aufgabe, die Sie ausführen möchten.", MsgBoxStyle.Exclamation, "Keine Aufgabe ausgewählt")
                Exit Sub
            End If

            If tvCmds.SelectedNode.Tag Is Nothing = False Then
                If TypeOf tvCmds.SelectedNode.Tag Is CommandListPlugin.Command Then
                    Dim TheCMD As CommandListPlugin.Command = CType(tvCmds.SelectedNode.Tag, CommandListPlugin.Command)
                    If TheCMD.ExtPanel Is Nothing = False Then
                        If TheCMD.OnSelectionChanged() = True Then
                            Dim PotictionedPanel As New Balloon(TheCMD.ExtPanel, TheCMD.Name)

                            PotictionedPanel.SetPosition(cmdExec.PointToScreen(New Point(cmdExec.Width \ 2, 3)), 80)
                            PotictionedPanel.ShowDialog()
                        End If
                    Else
                        TheCMD.RaiseExecEvent()
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Starts a drag from the tree, the execute button or a related-task link. The WasDown flag
        ''' toggles on each move with the left button held, so the drag begins only on every second
        ''' such move. The first move sets it True; the second resets it and calls DragData.
        ''' </summary>
        Private Sub tvCmds_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvCmds.MouseMove
            If e.Button And MouseButtons.Left Then
                ' Implement delay to prevent oversensitivity
                If WasDown = False Then
                    WasDown = True
                Else
                    WasDown = False

                    Dim MovedOverItem As TreeNode
                    Dim CJE As CommandListPlugin.Command

                    If TypeOf sender Is Button OrElse TypeOf sender Is TreeView Then
                        If TypeOf sender Is TreeView Then
                            ' On the tree, the node under the pointer also becomes the selection,
                            ' which triggers AfterSelect. On the button, the already selected node
                            ' is used.
                            MovedOverItem = Me.tvCmds.GetNodeAt(e.X, e.Y)
                            tvCmds.SelectedNode = MovedOverItem
                        Else
                            MovedOverItem = tvCmds.SelectedNode
                        End If

                        If MovedOverItem Is Nothing Then
                            Exit Sub
                        Else
                            If MovedOverItem.Tag Is Nothing Then
                                Exit Sub
                            ElseIf TypeOf MovedOverItem.Tag Is CommandListPlugin.Command = False Then
                                Exit Sub
                            Else
                                CJE = CType(tvCmds.SelectedNode.Tag, CommandListPlugin.Command)
                            End If
                        End If
                    ElseIf TypeOf sender Is LinkLabel Then
                        ' Related-task links carry their Command in Tag, as set in
                        ' CLP_RefreshRelatedTasks.
                        CJE = CType(CType(sender, LinkLabel).Tag, CommandListPlugin.Command)
                    Else
                        Exit Sub
                    End If
                    MyDragExecuter.DragData(CJE, DragDropEffects.Copy, sender)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Docks on the left and reuses the current form size for all three size arguments. A new
        ''' DockInfo is built on each read.
        ''' </summary>
        Public Overrides ReadOnly Property DockingInfo() As Docking.DockChild.DockInfo
            Get
                Return New Docking.DockChild.DockInfo(DockStyle.Left, False, True, False, False, Me.Size, Me.Size, Me.Size)
            End Get
        End Property

        ''' <summary>
        ''' Shares the double-click path. That handler does not read its sender or event arguments,
        ''' so passing Nothing is harmless.
        ''' </summary>
        Private Sub cmdExec_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdExec.Click
            tvCmds_DoubleClick(Nothing, Nothing)
        End Sub

        Private PrevCat As String
        Private PrevCmd As String

#Region "DoUnSel"
        ''' <summary>
        ''' Resets both previous-link names to Nothing. Calling it when both are already Nothing has
        ''' no effect.
        ''' </summary>
        Private Sub DoUnSel()
            ' Clean up old link indicators
            If PrevCat Is Nothing = False OrElse PrevCmd Is Nothing = False Then
                PrevCat = Nothing
                PrevCmd = Nothing
            End If

        End Sub
#End Region

#Region "DragAndDrop engine"
        ''' <summary>
        ''' Runs the dragged command when the engine reports a drop. The command is taken from the
        ''' engine's SendData, not from ItemDraggedOn. Without an ExtPanel, OptionalObject must be a
        ''' List or Nothing, since it is cast and passed to RaiseExecuteAfterDragEvent.
        ''' </summary>
        Private Sub MyDragExecuter_SubDragCallBack(ByVal ItemDraggedOn As Object, ByVal OptionalObject As Object) Handles MyDragExecuter.Dropped
            DragItem = CType(MyDragExecuter.SendData, CommandListPlugin.Command)
            If DragItem.ExtPanel Is Nothing = False Then
                If DragItem.OnSelectionChanged() = True Then
                    Dim PotictionedPanel As New Balloon(DragItem.ExtPanel, DragItem.Name)

                    PotictionedPanel.SetPosition(cmdExec.PointToScreen(New Point(cmdExec.Width \ 2, 3)), 80)
                    PotictionedPanel.ShowDialog()
                End If
            Else
                DragItem.RaiseExecuteAfterDragEvent(CType(OptionalObject, Extensions.Collections.List))
            End If
        End Sub

        ''' <summary>
        ''' Drag state. The engine raises Dropped, and WasDown is the every-second-move toggle used
        ''' by tvCmds_MouseMove.
        ''' </summary>
        WithEvents MyDragExecuter As New GUIExtensions.DragDropEngine
        Private LastPos As Point
        Private DragItem As CommandListPlugin.Command
        Private WasDown As Boolean

        ''' <summary>
        ''' Routes button drags through the tree handler; a Button sender makes it use the selected
        ''' node.
        ''' </summary>
        Private Sub cmdExec_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdExec.MouseMove
            tvCmds_MouseMove(sender, e)
        End Sub
#End Region

#Region "Related Tasks"

        ''' <summary>
        ''' Holds every link and picture added for related tasks, so the next refresh can unhook,
        ''' remove and dispose exactly those controls.
        ''' </summary>
        Private ControlsAddedToRelatedTasks As New ArrayList
        ''' <summary>
        ''' Rebuilds the related-task rows. Old rows are first unhooked, removed and disposed. The
        ''' new rows start at y 44 and step by 22: a 16x16 icon at x 8 and a link at x 32 that
        ''' stretches with the panel. With three tasks the rows sit at 44, 66 and 88, and NextY ends
        ''' at 110. With no tasks it stays 44.
        ''' </summary>
        Private Sub CLP_RefreshRelatedTasks() Handles CLP.RefreshRelatedTasks
            For Each C As Control In ControlsAddedToRelatedTasks
                If TypeOf C Is LinkLabel Then
                    RemoveHandler CType(C, LinkLabel).LinkClicked, AddressOf AnyLinkClicked
                    RemoveHandler CType(C, LinkLabel).MouseMove, AddressOf tvCmds_MouseMove
                    C.Tag = Nothing
                End If
                RelatedTasksPanel.Controls.Remove(C)
                ' The picture is the ImageList's own copy, made for this box alone.
                If TypeOf C Is PictureBox Then CType(C, PictureBox).Image.Dispose()
                C.Dispose()
            Next
            ControlsAddedToRelatedTasks.Clear()


            Dim NextY As Integer
            Dim LL As LinkLabel
            Dim PB As PictureBox
            Dim Cmd As CommandListPlugin.Command

            NextY = 44

            For Each Cmd In CLP.RelatedTasks
                LL = New LinkLabel
                LL.Height = 16
                LL.TextAlign = ContentAlignment.MiddleLeft
                LL.Width = RelatedTasksPanel.Width - 40
                LL.Top = NextY
                LL.Left = 32
                LL.Text = Cmd.Name
                LL.Anchor = AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Left
                PB = New PictureBox
                PB.Left = 8
                PB.Top = NextY
                PB.Width = 16
                PB.Height = 16
                PB.Image = IList.Images(Cmd.IconType)

                RelatedTasksPanel.Controls.Add(LL)
                ControlsAddedToRelatedTasks.Add(LL)
                RelatedTasksPanel.Controls.Add(PB)
                ControlsAddedToRelatedTasks.Add(PB)

                LL.Tag = Cmd
                AddHandler LL.LinkClicked, AddressOf AnyLinkClicked
                AddHandler LL.MouseMove, AddressOf tvCmds_MouseMove
                NextY += 22
            Next

            ' A collapsed panel must not be resized directly, so the height is stored for when it
            ' expands.
            If RelatedTasksPanel.PanelState = PanelState.Expanded Then
                RelatedTasksPanel.Height = NextY
            Else
                RelatedTasksPanel.StoredPanelHeight = NextY
            End If

            ' Restores the tree's scroll position after the panel height change, keeping either
            ' the selection or the first root node in view.
            If tvCmds.SelectedNode Is Nothing = False Then
                tvCmds.SelectedNode.EnsureVisible()
            ElseIf tvCmds.Nodes.Count > 0 Then
                Dim Node As TreeNode = tvCmds.Nodes(0)
                Do While Node.Parent Is Nothing = False
                    Node = Node.Parent
                Loop
                Node.EnsureVisible()
            End If
        End Sub

        ''' <summary>
        ''' Handler shared by all related-task links. Resetting Visited keeps the link looking
        ''' unvisited. It runs the command like a double-click, then shows it in the info panel. It
        ''' leaves the help link's enabled state unchanged.
        ''' </summary>
        Private Sub AnyLinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
            e.Link.Visited = False
            Dim Cmd As CommandListPlugin.Command = CType(CType(sender, LinkLabel).Tag, CommandListPlugin.Command)
            If Cmd.ExtPanel Is Nothing = False Then
                If Cmd.OnSelectionChanged() = True Then
                    Dim PotictionedPanel As New Balloon(Cmd.ExtPanel, Cmd.Name)

                    PotictionedPanel.SetPosition(cmdExec.PointToScreen(New Point(cmdExec.Width \ 2, 3)), 80)
                    PotictionedPanel.ShowDialog()
                End If
            Else
                Cmd.RaiseExecEvent()
            End If
            CurSel = Cmd
            InfoPanel.TitleText = CurSel.Name
            txtCmdDesc.Text = CurSel.Description
        End Sub
#End Region

        ''' <summary>
        ''' Shows help for CurSel, or a message when a category or nothing is selected.
        ''' </summary>
        Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
            If CurSel Is Nothing = False Then
                CurSel.DoShowHelp()
            Else
                MsgBox("Sie haben keine Aufgabe ausgewählt.", MsgBoxStyle.Exclamation, "Keine Aufgabe markiert")
            End If
        End Sub

        ''' <summary>
        ''' Enter runs the selected command through the execute button's path. Marking the key
        ''' handled stops the tree from processing it further.
        ''' </summary>
        Private Sub tvCmds_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tvCmds.KeyPress
            If e.KeyChar = ControlChars.Cr Then
                e.Handled = True
                ' Pretend the command was executed
                cmdExec_Click(cmdExec, System.EventArgs.Empty)
            End If
        End Sub

        ''' <summary>
        ''' Numbered from 1, each later member one above the one before.
        ''' </summary>
        Public Enum ExplorerBarColors
            EBP_HEADERBACKGROUND = 1
            EBP_HEADERCLOSE
            EBP_HEADERPIN
            EBP_IEBARMENU
            EBP_NORMALGROUPBACKGROUND
            EBP_NORMALGROUPCOLLAPSE
            EBP_NORMALGROUPEXPAND
            EBP_NORMALGROUPHEAD
            EBP_SPECIALGROUPBACKGROUND
            EBP_SPECIALGROUPCOLLAPSE
            EBP_SPECIALGROUPEXPAND
            EBP_SPECIALGROUPHEAD
        End Enum

        ''' <summary>
        ''' Public sorted list, created empty in the constructor.
        ''' </summary>
        Public CatsList As Collections.SortedList
    End Class
End Namespace
