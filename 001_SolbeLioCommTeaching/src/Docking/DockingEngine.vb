' Wraps a Crownwood Magic DockingManager and keeps a SortedList of DockChild forms keyed by an
' increasing DockKey. AddForm places a form as docked content according to its DockingInfo.
' AddMDIForm puts a form as a tab page in a TabbedGroups control, which only the second
' constructor creates and makes the manager's inner control; the Remove methods undo either
' placement. Manager and tab events are mapped back to the owning DockChild to raise its Hiding,
' Hidden and Shown events, and a True Hiding result cancels the hide or close. SaveToArray and
' LoadFromArray store both layouts in one byte array, with IgnoreEvents muting the manager
' handlers during a load.
Imports Crownwood.Magic.Docking
Imports Crownwood.Magic.Common
Imports Crownwood.Magic.Controls
Imports Crownwood.Magic.Menus
Imports System.ComponentModel
Namespace Docking
    Public Class DockingEngine

        'Zugriffe:
        '1. Added DockChild to DockingManager (.DockManager)
        '2. Added DockChild to MyForms (.MyForms())
        '3. Set DockKey of DockChild to Lastindex of MyForms (.DockKey)
        '4. Set the DockContent to DockingManager.Contents.Add object (.DockContent)

        Public WithEvents MyManager As DockingManager
        Private WithEvents SuperTabbing As TabbedGroups
        Private Tabbing As TabGroupLeaf
        ''' <summary>
        ''' Keys start at 1 and only grow, so a removed form's key is never reused; adding the form
        ''' again issues a new key.
        ''' </summary>
        Private LastIndex As Integer
        Private Function GetNextIndex() As Integer
            LastIndex += 1
            Return LastIndex
        End Function
        ''' <summary>
        ''' Holds both docked and tabbed forms by DockKey; a form counts as added exactly when its
        ''' current DockKey is a key here.
        ''' </summary>
        Private MyForms As New SortedList
        ''' <summary>
        ''' Set only while LoadFromArray restores a layout, so the manager's hide and show handlers
        ''' don't reach DockChild forms during the restore.
        ''' </summary>
        Private IgnoreEvents As Boolean
        Public Sub New(ByVal Container As Control, ByVal InnerControl As Control, ByVal DockingBack As Color, ByVal SplitterColor As Color)
            'Fügt das InnerControl dem Container bei
            'Erstellt ein Docking-Manager Objekt und macht dem Container zum Parent
            'Setzt die InnerControl des Manager auf das als Parameter weitergegebende Objekt

            Container.Controls.Add(InnerControl)
            MyManager = New DockingManager(Container, VisualStyle.IDE)
            With MyManager
                .ResizeBarColor = SplitterColor
                .BackColor = DockingBack
                .AutoResize = False
                .InnerControl = InnerControl
                .ResizeBarVector = 4
            End With

        End Sub
        Public Sub New(ByVal Container As Control, ByVal DockingBack As Color, ByVal SplitterColor As Color)

            SuperTabbing = New TabbedGroups(VisualStyle.IDE)

            With SuperTabbing
                .Name = "SuperTabbing"
                .SaveControls = False
                .Dock = DockStyle.Fill
                .TabIndex = 0
                .CloseMenuText = "Schließen"
                .ProminentMenuText = "Maximieren"
                .RebalanceMenuText = "Optimale Breite/Höhe"
                .NewVerticalMenuText = "Neue vertikale Gruppe"
                .NewHorizontalMenuText = "Neue horizontale Gruppe"
                .MoveNextMenuText = "Zur nächsten Gruppe bewegen"
                .MovePreviousMenuText = "Zur vorherigen Gruppe bewegen"
                .ResizeBarColor = SplitterColor
                .ResizeBarVector = 4
            End With
            ' A freshly created TabbedGroups has a single leaf; its tab control gets 4-pixel inner
            ' offsets, and TabControlCreated gives tab controls created later the same offsets.
            Tabbing = SuperTabbing.LastLeaf
            CType(Tabbing.GroupControl, Crownwood.Magic.Controls.TabControl).ControlLeftOffset = 4
            CType(Tabbing.GroupControl, Crownwood.Magic.Controls.TabControl).ControlRightOffset = 4
            CType(Tabbing.GroupControl, Crownwood.Magic.Controls.TabControl).ControlBottomOffset = 4
            CType(Tabbing.GroupControl, Crownwood.Magic.Controls.TabControl).ControlTopOffset = 4
            SuperTabbing.CloseShortcut = Shortcut.CtrlF4
            ' SuperTabbing joins Container before the DockingManager is created, then becomes the
            ' manager's inner control so docked windows surround the tab area.
            Container.Controls.Add(SuperTabbing)
            MyManager = New DockingManager(Container, VisualStyle.IDE)
            With MyManager
                .ResizeBarColor = SplitterColor
                .BackColor = DockingBack
                .InnerControl = SuperTabbing
                .AutoResize = False
                .ResizeBarVector = 4
            End With

        End Sub

        Public Sub RemoveForm(ByVal Form As Crownwood.Magic.Docking.Content)
            'Schließt das Form
            If MyManager.Contents.Contains(Form) Then
                MyManager.Contents.Remove(Form)
            End If
        End Sub
        ''' <summary>
        ''' Does nothing for a form that was never docked. Otherwise it drops the content and list
        ''' entry if present and clears DockContent and DockManager, so a later AddForm builds fresh
        ''' content under a new key.
        ''' </summary>
        Public Sub RemoveForm(ByVal Form As DockChild)
            If Form.DockContent Is Nothing Then Exit Sub
            If MyManager.Contents.Contains(Form.DockContent) Then
                MyManager.Contents.Remove(Form.DockContent)
            End If
            If MyForms.Contains(Form.DockKey) Then
                MyForms.Remove(Form.DockKey)
            End If
            Form.DockContent = Nothing
            Form.DockManager = Nothing
        End Sub
        Public Sub AddForm(ByVal Content As DockChild)
            ' A known key only re-shows the existing content and pulls it out of auto-hide view;
            ' no second content is created.
            If MyForms.Contains(Content.DockKey) Then
                MyManager.ShowContent(Content.DockContent)
                MyManager.BringAutoHideIntoView(Content.DockContent)
            Else
                Dim I As DockChild.DockInfo = Content.DockingInfo

                'Ermittelung der Coordination des Fensters
                Dim Coordination As State
                ' Fill and None both become Floating; the other styles map to the matching docked
                ' edge.
                Select Case I.Dockposition
                    Case DockStyle.Bottom
                        Coordination = State.DockBottom
                    Case DockStyle.Fill
                        Coordination = State.Floating
                    Case DockStyle.Left
                        Coordination = State.DockLeft
                    Case DockStyle.None
                        Coordination = State.Floating
                    Case DockStyle.Right
                        Coordination = State.DockRight
                    Case DockStyle.Top
                        Coordination = State.DockTop
                End Select

                'Und zur Liste hinzufügen:
                Dim C As Crownwood.Magic.Docking.Content = MyManager.Contents.Add(Content.MainForm, Content.Text)
                C.Icon = Content.Icon
                Content.DockContent = C
                Content.DockManager = MyManager
                Dim NewK As Integer = GetNextIndex()
                Content.DockKey = NewK
                MyForms.Add(NewK, Content)
                With C
                    .HideButton = Not (I.DisableHide)
                    .CloseButton = Not (I.DisableClose)
                End With

                Dim wc As Crownwood.Magic.Docking.Content
                Dim wct As WindowContent
                Dim zn As Zone
                ' There is no Exit For, so wct and zn end up as the window and zone of the last
                ' listed content whose window state equals Coordination, or Nothing if none
                ' matches.
                For Each wc In MyManager.Contents
                    If Not (wc.ParentWindowContent Is Nothing) Then
                        If wc.ParentWindowContent.State = Coordination Then
                            wct = wc.ParentWindowContent
                            zn = wct.ParentZone
                        End If
                    End If
                Next

                C.FloatingSize = I.FloatingSize
                C.AutoHideSize = I.AutoHideSize
                C.DisplaySize = I.DisplaySize

                ' There are three outcomes. With AttachInRowOrColumn alone, C joins the matched
                ' window as another tab. With both flags, C becomes a new window appended to the
                ' matched zone. With no match, or without AttachInRowOrColumn, control falls to
                ' DoNormal.
                If I.AttachInRowOrColumn Then
                    If Not I.PlaceinNextColumnOrRow Then
                        If Not (wct Is Nothing) Then
                            'Breite/Höhe korrigieren
                            If Not (zn Is Nothing) Then
                                If Coordination = State.DockLeft OrElse Coordination = State.DockRight Then
                                    If zn.Width < I.DisplaySize.Width Then zn.Width = I.DisplaySize.Width
                                End If
                            End If
                            If Not (zn Is Nothing) Then
                                If Coordination = State.DockTop OrElse Coordination = State.DockBottom Then
                                    If zn.Height < I.DisplaySize.Height Then zn.Height = I.DisplaySize.Height
                                End If
                            End If
                            MyManager.AddContentToWindowContent(C, wct)
                        Else
                            GoTo DoNormal
                        End If
                    ElseIf Not (zn Is Nothing) Then
                        'Breite/Höhe korrigieren
                        If Not (zn Is Nothing) Then
                            If Coordination = State.DockLeft OrElse Coordination = State.DockRight Then
                                If zn.Width < I.DisplaySize.Width Then zn.Width = I.DisplaySize.Width
                            End If
                        End If
                        If Not (zn Is Nothing) Then
                            If Coordination = State.DockTop OrElse Coordination = State.DockBottom Then
                                If zn.Height < I.DisplaySize.Height Then zn.Height = I.DisplaySize.Height
                            End If
                        End If
                        ' Passing zn.Windows.Count as the index puts the new window after all
                        ' existing windows in that zone.
                        MyManager.AddContentToZone(C, zn, zn.Windows.Count)
                    Else
                        GoTo DoNormal
                    End If

                    C.BringToFront()
                    ' This skips DoNormal but still reaches the auto-hide step at ExitFunct.
                    GoTo ExitFunct
                End If

DoNormal:

                ' This creates a new window in the computed state and sets only the dimension
                ' across the docking edge; Floating gets neither, leaving the FloatingSize
                ' assigned above.
                Dim W As WindowContent = MyManager.AddContentWithState(C, Coordination)
                If Coordination = State.DockLeft OrElse Coordination = State.DockRight Then W.Width = I.DisplaySize.Width
                If Coordination = State.DockTop OrElse Coordination = State.DockBottom Then W.Height = I.DisplaySize.Height
                W.Visible = True
ExitFunct:
                ' Every path that adds a new form reaches this line, whether it attached to an
                ' existing window or not.
                If I.InitiallyAutoHidden Then MyManager.ToggleContentAutoHide(C)

            End If
        End Sub
        Public Sub DoRebalance()
            ' Uses SuperTabbing, so this needs the second constructor.
            SuperTabbing.Rebalance(True)
        End Sub
        Public Sub AddMDIForm(ByVal Form As DockChild)
            ' A known key only reselects its tab page.
            If MyForms.Contains(Form.DockKey) Then
                If Not (Form.DockPage Is Nothing) Then Form.DockPage.Selected = True
            Else
                Dim TP As New Crownwood.Magic.Controls.TabPage(Form.Text, Form.MainForm, Form.Icon)
                ' The Tag carries the DockChild so SuperTabbing_PageCloseRequest can find the form
                ' when its tab is closed.
                TP.Tag = Form
                Dim NK As Integer = GetNextIndex()
                MyForms.Add(NK, Form)
                Form.DockKey = NK

                ' New pages always go to the first entry of the root sequence, not the current or
                ' last leaf; that entry is cast to a leaf, so it must be one.
                Tabbing = SuperTabbing.RootSequence(0)
                Dim DI As Crownwood.Magic.Controls.TabPage = Tabbing.TabPages.Add(TP)
                DI.Selected = True
                Form.DockPage = DI


            End If
        End Sub
        Public Sub RemoveMDIForm(ByVal Form As DockChild)
            If Form Is Nothing Then Exit Sub
            If Form.DockPage Is Nothing Then Exit Sub
            If MyForms.Contains(Form.DockKey) Then
                ' The Hiding result is ignored here, so this removal cannot be vetoed.
                Form.OnHiding()
                Try
                    ' Leaves are walked from FirstLeaf via NextLeaf because the user may have
                    ' moved the page into any group.
                    Dim Leaf As TabGroupLeaf = SuperTabbing.FirstLeaf
                    Do While Not (Leaf Is Nothing)
                        If Leaf.TabPages.Contains(Form.DockPage) Then
                            Leaf.TabPages.Remove(Form.DockPage)
                            Exit Do
                        End If
                        Leaf = SuperTabbing.NextLeaf(Leaf)
                    Loop

                    ' Detaching MainForm from the page before clearing DockPage lets AddMDIForm
                    ' host it in a new page later.
                    Form.DockPage.Control = Nothing
                    Form.DockPage = Nothing
                    MyForms.Remove(Form.DockKey)
                    Form.OnHidden()
                Catch
                End Try
            End If

        End Sub
        Public Sub ShowAll()
            MyManager.ShowAllContents()
        End Sub
        Private Sub MyManager_ContextMenu(ByVal pm As Crownwood.Magic.Menus.PopupMenu, ByVal cea As System.ComponentModel.CancelEventArgs) Handles MyManager.ContextMenu
            If IgnoreEvents Then Exit Sub
            Try
                ' Built-in items are looked up by their command text; if a lookup fails, the
                ' remaining changes are skipped and the menu still opens.
                pm.MenuCommands("Show All").Text = "Alle anzeigen"
                pm.MenuCommands("Hide All").Text = "Alle verbergen"
                pm.MenuCommands("Hide All").Visible = False
            Catch
            End Try
        End Sub

        Public Function SaveToArray() As Byte()
            Dim ar1 As Byte() = MyManager.SaveConfigToArray
            Dim ar2 As Byte() = SuperTabbing.SaveConfigToArray
            Dim ar1l As Integer = ar1.Length
            Dim ar2l As Integer = ar2.Length
            ' The layout is bytes 0-3 for the manager config length, bytes 4-7 for the tab config
            ' length (BitConverter, machine byte order), then both configs back to back. The upper
            ' bound 3+4+ar1l+ar2l gives 8+ar1l+ar2l elements; e.g. lengths 100 and 50 give 158
            ' bytes, with the tab config starting at 108.
            Dim ret(0 To 3 + 4 + ar1l + ar2l) As Byte
            System.BitConverter.GetBytes(ar1l).CopyTo(ret, 0)
            System.BitConverter.GetBytes(ar2l).CopyTo(ret, 4)
            ar1.CopyTo(ret, 8)
            ar2.CopyTo(ret, 8 + ar1.Length)
            Return ret
        End Function

        ''' <summary>
        ''' Reads the layout SaveToArray writes. Any exception, such as an array too short for its
        ''' stored lengths, returns False and resets IgnoreEvents. A stored length of 0 yields an
        ''' empty array.
        ''' </summary>
        Public Function LoadFromArray(ByVal Array As Byte()) As Boolean
            Try
                Dim ar1l As Integer = BitConverter.ToInt32(Array, 0)
                Dim ar2l As Integer = BitConverter.ToInt32(Array, 4)
                Dim ar1(0 To ar1l - 1) As Byte
                Dim ar2(0 To ar2l - 1) As Byte
                System.Array.Copy(Array, 8, ar1, 0, ar1l)
                System.Array.Copy(Array, 8 + ar1l, ar2, 0, ar2l)
                IgnoreEvents = True
                MyManager.LoadConfigFromArray(ar1)
                SuperTabbing.LoadConfigFromArray(ar2)
                IgnoreEvents = False
                Return True
            Catch
                IgnoreEvents = False
                Return False
            End Try
        End Function

        Private Sub MyManager_ContentHiding(ByVal c As Crownwood.Magic.Docking.Content, ByVal cea As System.ComponentModel.CancelEventArgs) Handles MyManager.ContentHiding
            If IgnoreEvents Then Exit Sub
            Dim DC As DockChild
            Dim ec As Boolean = False
            ' The owner is found by comparing each form's DockContent to c by reference; contents
            ' without an owner in MyForms keep the manager's default.
            For Each DC In MyForms.Values
                If DC.DockContent Is c Then
                    ec = True
                    Exit For
                End If
            Next
            If ec Then
                ' The form's OnHiding result becomes cea.Cancel, so True vetoes the hide.
                If Not DC.OnHiding Then
                    cea.Cancel = False
                Else
                    cea.Cancel = True
                End If
            End If
        End Sub

        Private Sub MyManager_ContentHidden(ByVal c As Crownwood.Magic.Docking.Content, ByVal cea As System.EventArgs) Handles MyManager.ContentHidden
            If IgnoreEvents Then Exit Sub
            Dim DC As DockChild
            Dim ec As Boolean = False
            For Each DC In MyForms.Values
                If DC.DockContent Is c Then
                    ec = True
                    Exit For
                End If
            Next
            If ec Then
                ' The form stays in MyForms with its DockContent kept, so a later AddForm just
                ' shows it again.
                DC.OnHidden()
            End If
        End Sub

        Private Sub MyManager_ContentShown(ByVal c As Crownwood.Magic.Docking.Content, ByVal cea As System.EventArgs) Handles MyManager.ContentShown
            If IgnoreEvents Then Exit Sub
            Dim DC As DockChild
            ' There is no Exit For, so every form whose DockContent is c raises Shown.
            For Each DC In MyForms.Values
                If DC.DockContent Is c Then DC.OnShown()
            Next
        End Sub

        Private Sub SuperTabbing_PageCloseRequest(ByVal tg As Crownwood.Magic.Controls.TabbedGroups, ByVal e As Crownwood.Magic.Controls.TGCloseRequestEventArgs) Handles SuperTabbing.PageCloseRequest
            ' Tag holds the DockChild stored by AddMDIForm. Unlike the manager handlers, this one
            ' does not check IgnoreEvents.
            Dim DC As DockChild = CType(e.TabPage.Tag, DockChild)
            If Not DC.OnHiding Then
                ' When not vetoed, the key is dropped and DockPage cleared, so a later AddMDIForm
                ' creates a new page under a new key.
                MyForms.Remove(DC.DockKey)
                DC.OnHidden()
                DC.DockPage = Nothing
                e.Cancel = False
            Else
                e.Cancel = True
            End If
        End Sub
        Private Sub SuperTabbing_TabControlCreated(ByVal tg As TabbedGroups, ByVal tc As Crownwood.Magic.Controls.TabControl) Handles SuperTabbing.TabControlCreated
            ' Groups created later, e.g. by the new-group menu commands, get the same 4-pixel
            ' offsets the constructor gave the first leaf.
            tc.ControlLeftOffset = 4
            tc.ControlRightOffset = 4
            tc.ControlBottomOffset = 4
            tc.ControlTopOffset = 4
        End Sub
    End Class

End Namespace
