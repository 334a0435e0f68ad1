' Stand-in for the Crownwood.Magic library (Menus and Collections namespaces): menu commands, the menu bar
' and popup menus, built on the Windows Forms menus.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Crownwood.Magic.Collections
    ''' <summary>An ordered list of menu commands. One command may sit in several lists at once.</summary>
    Public Class MenuCommandCollection
        Inherits CollectionBase

        ''' <summary>Raised after every change, so a menu bar can redraw.</summary>
        Friend Event Changed As EventHandler

        Public Function Add(ByVal value As Crownwood.Magic.Menus.MenuCommand) As Crownwood.Magic.Menus.MenuCommand
            List.Add(value)
            Return value
        End Function

        Public Sub AddRange(ByVal values As Crownwood.Magic.Menus.MenuCommand())
            For Each c As Crownwood.Magic.Menus.MenuCommand In values
                List.Add(c)
            Next
        End Sub

        Public Sub Insert(ByVal index As Integer, ByVal value As Crownwood.Magic.Menus.MenuCommand)
            List.Insert(index, value)
        End Sub

        Public Sub Remove(ByVal value As Crownwood.Magic.Menus.MenuCommand)
            If List.Contains(value) Then List.Remove(value)
        End Sub

        Public Function Contains(ByVal value As Crownwood.Magic.Menus.MenuCommand) As Boolean
            Return List.Contains(value)
        End Function

        Public Function IndexOf(ByVal value As Crownwood.Magic.Menus.MenuCommand) As Integer
            Return List.IndexOf(value)
        End Function

        Default Public ReadOnly Property Item(ByVal index As Integer) As Crownwood.Magic.Menus.MenuCommand
            Get
                Return CType(List(index), Crownwood.Magic.Menus.MenuCommand)
            End Get
        End Property

        ''' <summary>The first command with this text, or Nothing.</summary>
        Default Public ReadOnly Property Item(ByVal text As String) As Crownwood.Magic.Menus.MenuCommand
            Get
                For Each c As Crownwood.Magic.Menus.MenuCommand In List
                    If c.Text = text Then Return c
                Next
                Return Nothing
            End Get
        End Property

        Protected Overrides Sub OnInsertComplete(ByVal index As Integer, ByVal value As Object)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        Protected Overrides Sub OnRemoveComplete(ByVal index As Integer, ByVal value As Object)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        Protected Overrides Sub OnClearComplete()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
    End Class
End Namespace

Namespace Crownwood.Magic.Menus
    ''' <summary>Open animation of a menu. Kept for the designers; menus open at once.</summary>
    Public Enum Animation
        None = 0
        Slide = &H40000
        Blend = &H80000
        System = &H100000
    End Enum

    ''' <summary>
    ''' One entry of a menu. The text "-" makes a separator; sub-commands make a submenu. The same command
    ''' may be listed in several menus, since every menu is built from the commands when it opens.
    ''' </summary>
    Public Class MenuCommand
        Private _Text As String = ""
        Private _Description As String = ""
        Private _Shortcut As Shortcut = Shortcut.None
        Private _Checked As Boolean
        Private _Enabled As Boolean = True
        Private _Visible As Boolean = True
        Private WithEvents _MenuCommands As New Crownwood.Magic.Collections.MenuCommandCollection
        Public Tag As Object

        Public Event Click As EventHandler
        ''' <summary>Raised when a shown property or a sub-command changes.</summary>
        Friend Event Changed As EventHandler

        Public Sub New()
        End Sub
        Public Sub New(ByVal text As String)
            _Text = text
        End Sub
        Public Sub New(ByVal text As String, ByVal clickHandler As EventHandler)
            _Text = text
            AddHandler Click, clickHandler
        End Sub
        Public Sub New(ByVal text As String, ByVal shortcut As Shortcut)
            _Text = text
            _Shortcut = shortcut
        End Sub

        Public Property Text() As String
            Get
                Return _Text
            End Get
            Set(ByVal value As String)
                _Text = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>Status text of the command; kept, not shown.</summary>
        Public Property Description() As String
            Get
                Return _Description
            End Get
            Set(ByVal value As String)
                _Description = value
            End Set
        End Property

        Public Property Shortcut() As Shortcut
            Get
                Return _Shortcut
            End Get
            Set(ByVal value As Shortcut)
                _Shortcut = value
            End Set
        End Property

        Public Property Checked() As Boolean
            Get
                Return _Checked
            End Get
            Set(ByVal value As Boolean)
                _Checked = value
            End Set
        End Property

        Public Property Enabled() As Boolean
            Get
                Return _Enabled
            End Get
            Set(ByVal value As Boolean)
                _Enabled = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Visible() As Boolean
            Get
                Return _Visible
            End Get
            Set(ByVal value As Boolean)
                _Visible = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public ReadOnly Property MenuCommands() As Crownwood.Magic.Collections.MenuCommandCollection
            Get
                Return _MenuCommands
            End Get
        End Property

        Public Overridable Sub OnClick(ByVal e As EventArgs)
            RaiseEvent Click(Me, e)
        End Sub

        Private Sub _MenuCommands_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles _MenuCommands.Changed
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        ''' <summary>The first visible, enabled command in this tree whose shortcut is the key, or Nothing.</summary>
        Friend Shared Function FindShortcut(ByVal commands As Crownwood.Magic.Collections.MenuCommandCollection, ByVal key As Keys) As MenuCommand
            For Each c As MenuCommand In commands
                If Not c.Visible OrElse Not c.Enabled Then Continue For
                If c.MenuCommands.Count > 0 Then
                    Dim found As MenuCommand = FindShortcut(c.MenuCommands, key)
                    If found IsNot Nothing Then Return found
                ElseIf c.Shortcut <> Shortcut.None AndAlso CInt(c.Shortcut) = CInt(key) Then
                    Return c
                End If
            Next
            Return Nothing
        End Function
    End Class

    ''' <summary>A context menu that opens at a screen point and waits for the user's choice.</summary>
    Public Class PopupMenu
        Private _MenuCommands As New Crownwood.Magic.Collections.MenuCommandCollection
        Private Shared HiddenHost As Form

        Public ReadOnly Property MenuCommands() As Crownwood.Magic.Collections.MenuCommandCollection
            Get
                Return _MenuCommands
            End Get
        End Property

        ''' <summary>
        ''' Shows the menu at the screen point and returns when it closes. Returns the chosen command, after
        ''' raising its Click, or Nothing when the menu was closed without a choice.
        ''' </summary>
        Public Function TrackPopup(ByVal screenPos As Point) As MenuCommand
            Return Track(_MenuCommands, screenPos)
        End Function

        ''' <summary>TrackPopup waits until its menu is closed, so no menu is open when a caller gets here.</summary>
        Public Sub Dismiss()
        End Sub

        Friend Shared Function Track(ByVal commands As Crownwood.Magic.Collections.MenuCommandCollection, ByVal screenPos As Point) As MenuCommand
            Dim chosen As MenuCommand = Nothing
            Dim cm As New ContextMenu
            AddItems(cm.MenuItems, commands, Sub(c As MenuCommand) chosen = c)
            If cm.MenuItems.Count = 0 Then Return Nothing
            ' Mono's menu takes the pointer through its host's form, which a modal dialog may have disabled, and the keys
            ' only where a control of that form hosts it: the active form's, else the last enabled form's, focused control.
            Dim host As Form = Form.ActiveForm
            If host Is Nothing OrElse Not host.Enabled Then host = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Enabled)
            If host Is Nothing Then
                If HiddenHost Is Nothing Then HiddenHost = New Form
                host = HiddenHost
            End If
            Dim at As Control = If(host.ActiveControl, host)
            cm.Show(at, at.PointToClient(screenPos))
            ' The item's own Click may arrive after Show returns; let it through before answering.
            Application.DoEvents()
            cm.Dispose()
            If chosen IsNot Nothing Then chosen.OnClick(EventArgs.Empty)
            Return chosen
        End Function

        Private Shared Sub AddItems(ByVal items As Menu.MenuItemCollection, ByVal commands As Crownwood.Magic.Collections.MenuCommandCollection, ByVal choose As Action(Of MenuCommand))
            For Each c As MenuCommand In commands
                If Not c.Visible Then Continue For
                Dim mi As New MenuItem(c.Text)
                mi.Enabled = c.Enabled
                mi.Checked = c.Checked
                If c.Shortcut <> Shortcut.None Then mi.Shortcut = c.Shortcut
                If c.MenuCommands.Count > 0 Then
                    AddItems(mi.MenuItems, c.MenuCommands, choose)
                Else
                    Dim cmd As MenuCommand = c
                    AddHandler mi.Click, Sub(s As Object, e As EventArgs) choose(cmd)
                End If
                items.Add(mi)
            Next
        End Sub
    End Class

    ''' <summary>
    ''' A menu bar: draws the top-level commands in a row. A click opens a command's submenu under it, or
    ''' raises the command's Click when it has none. The shortcuts of all commands work while the form that
    ''' holds the bar is the active window.
    ''' </summary>
    Public Class MenuControl
        Inherits Control
        Implements IMessageFilter

        Private WithEvents _MenuCommands As New Crownwood.Magic.Collections.MenuCommandCollection
        Private HostForm As Form
        Private HotIndex As Integer = -1
        Public AnimateStyle As Animation = Animation.System
        Public AnimateTime As Integer = 100
        Public Direction As Crownwood.Magic.Common.Direction = Crownwood.Magic.Common.Direction.Horizontal
        Public HighlightTextColor As Color = SystemColors.MenuText
        Public Style As Crownwood.Magic.Common.VisualStyle = Crownwood.Magic.Common.VisualStyle.IDE

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
            Dock = DockStyle.Top
            Height = 25
        End Sub

        Public ReadOnly Property MenuCommands() As Crownwood.Magic.Collections.MenuCommandCollection
            Get
                Return _MenuCommands
            End Get
        End Property

        Private Sub _MenuCommands_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles _MenuCommands.Changed
            For Each c As MenuCommand In _MenuCommands
                RemoveHandler c.Changed, AddressOf Command_Changed
                AddHandler c.Changed, AddressOf Command_Changed
            Next
            Invalidate()
        End Sub

        Private Sub Command_Changed(ByVal sender As Object, ByVal e As EventArgs)
            Invalidate()
        End Sub

        ''' <summary>The bounds of each visible top-level command, in order, with the command.</summary>
        Private Function ItemBounds() As ArrayList
            Dim ret As New ArrayList
            Dim x As Integer = 2
            Using g As Graphics = CreateGraphics()
                For Each c As MenuCommand In _MenuCommands
                    If Not c.Visible Then Continue For
                    Dim w As Integer = CInt(g.MeasureString(c.Text.Replace("&", ""), Font).Width) + 14
                    ret.Add(New DictionaryEntry(c, New Rectangle(x, 1, w, Height - 3)))
                    x += w
                Next
            End Using
            Return ret
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            e.Graphics.Clear(BackColor)
            Dim i As Integer
            For Each de As DictionaryEntry In ItemBounds()
                Dim c As MenuCommand = CType(de.Key, MenuCommand)
                Dim r As Rectangle = CType(de.Value, Rectangle)
                If i = HotIndex AndAlso c.Enabled Then
                    e.Graphics.FillRectangle(SystemBrushes.ControlLight, r)
                    e.Graphics.DrawRectangle(SystemPens.ControlDark, r)
                End If
                Dim col As Color = If(c.Enabled, If(i = HotIndex, HighlightTextColor, ForeColor), SystemColors.GrayText)
                TextRenderer.DrawText(e.Graphics, c.Text, Font, r, col, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
                i += 1
            Next
        End Sub

        Private Function HitTest(ByVal p As Point) As Integer
            Dim i As Integer
            For Each de As DictionaryEntry In ItemBounds()
                If CType(de.Value, Rectangle).Contains(p) Then Return i
                i += 1
            Next
            Return -1
        End Function

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim h As Integer = HitTest(e.Location)
            If h <> HotIndex Then
                HotIndex = h
                Invalidate()
            End If
        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
            MyBase.OnMouseLeave(e)
            HotIndex = -1
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Button <> MouseButtons.Left Then Exit Sub
            Dim h As Integer = HitTest(e.Location)
            If h < 0 Then Exit Sub
            Dim de As DictionaryEntry = CType(ItemBounds()(h), DictionaryEntry)
            Dim c As MenuCommand = CType(de.Key, MenuCommand)
            If Not c.Enabled Then Exit Sub
            If c.MenuCommands.Count > 0 Then
                Dim r As Rectangle = CType(de.Value, Rectangle)
                PopupMenu.Track(c.MenuCommands, PointToScreen(New Point(r.Left, r.Bottom)))
            Else
                c.OnClick(EventArgs.Empty)
            End If
            HotIndex = -1
            Invalidate()
        End Sub

        Protected Overrides Sub OnParentChanged(ByVal e As EventArgs)
            MyBase.OnParentChanged(e)
            HostForm = FindForm()
        End Sub

        ' Mono hands a key only to the control with its keyboard focus, which after a closed dialog or a floated
        ' window can be none of the form's, so the shortcuts are taken from the thread's key messages; none while a
        ' dialog has disabled the form, which a window manager that follows the pointer can still make active.
        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            MyBase.OnHandleCreated(e)
            Application.AddMessageFilter(Me)
        End Sub

        Protected Overrides Sub OnHandleDestroyed(ByVal e As EventArgs)
            Application.RemoveMessageFilter(Me)
            MyBase.OnHandleDestroyed(e)
        End Sub

        Private Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
            If m.Msg <> &H100 OrElse Not Visible OrElse HostForm Is Nothing OrElse HostForm.InvokeRequired OrElse Form.ActiveForm IsNot HostForm OrElse Not HostForm.Enabled Then Return False
            Dim c As MenuCommand = MenuCommand.FindShortcut(_MenuCommands, CType(m.WParam.ToInt32(), Keys) Or ModifierKeys)
            If c Is Nothing Then Return False
            c.OnClick(EventArgs.Empty)
            Return True
        End Function
    End Class
End Namespace
