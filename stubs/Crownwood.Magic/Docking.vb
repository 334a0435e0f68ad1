' Stand-in for the Crownwood.Magic library (Docking namespace): tool windows docked at the sides of a host
' control or floating in their own small forms, with their layout saved as bytes.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports Crownwood.Magic.Menus

Namespace Crownwood.Magic.Docking
    ''' <summary>Where a window is: floating in its own form, or docked at one side.</summary>
    Public Enum State
        Floating
        DockTop
        DockBottom
        DockLeft
        DockRight
    End Enum

    ''' <summary>One control managed by a DockingManager, shown with its Title in a WindowContent.</summary>
    Public Class Content
        Private ReadOnly Manager As DockingManager
        Private ReadOnly _Control As Control
        Private _Title As String
        Friend Window As WindowContent
        Friend Page As Crownwood.Magic.Controls.TabPage
        Friend LastWindow As WindowContent
        Friend LastState As State = State.DockLeft
        Friend LastDockState As State = State.DockLeft
        Friend AutoHideButton As Button
        Public Icon As Icon
        Public HideButton As Boolean = True
        Public CloseButton As Boolean = True
        Public DisplaySize As New Size(150, 150)
        Public FloatingSize As New Size(250, 250)
        Public AutoHideSize As New Size(150, 150)

        Friend Sub New(ByVal manager As DockingManager, ByVal control As Control, ByVal title As String)
            Me.Manager = manager
            _Control = control
            _Title = title
        End Sub

        Public ReadOnly Property Control() As Control
            Get
                Return _Control
            End Get
        End Property

        Public Property Title() As String
            Get
                Return _Title
            End Get
            Set(ByVal value As String)
                _Title = value
                If Page IsNot Nothing Then Page.Title = value
                If Window IsNot Nothing Then Window.Refresh()
            End Set
        End Property

        ''' <summary>The window showing the content; Nothing while it is hidden or auto-hidden.</summary>
        Public ReadOnly Property ParentWindowContent() As WindowContent
            Get
                Return Window
            End Get
        End Property

        Public ReadOnly Property Visible() As Boolean
            Get
                Return Window IsNot Nothing OrElse AutoHidden
            End Get
        End Property

        Public ReadOnly Property AutoHidden() As Boolean
            Get
                Return AutoHideButton IsNot Nothing
            End Get
        End Property

        ''' <summary>Makes this the shown content of its window.</summary>
        Public Sub BringToFront()
            If Window IsNot Nothing Then Window.ShowContent(Me)
        End Sub
    End Class

    ''' <summary>The contents of a DockingManager.</summary>
    Public Class ContentCollection
        Inherits CollectionBase

        Private ReadOnly Manager As DockingManager

        Friend Sub New(ByVal manager As DockingManager)
            Me.Manager = manager
        End Sub

        ''' <summary>Registers a control under a title. It is not shown until it is placed (AddContentWithState...).</summary>
        Public Function Add(ByVal control As Control, ByVal title As String) As Content
            Dim c As New Content(Manager, control, title)
            List.Add(c)
            Return c
        End Function

        ''' <summary>Takes the content off the manager and off the screen, without the hide events.</summary>
        Public Sub Remove(ByVal value As Content)
            If Not List.Contains(value) Then Exit Sub
            Manager.Detach(value)
            Manager.SetAutoHide(value, False)
            List.Remove(value)
        End Sub

        Public Function Contains(ByVal value As Content) As Boolean
            Return List.Contains(value)
        End Function

        Default Public ReadOnly Property Item(ByVal index As Integer) As Content
            Get
                Return CType(List(index), Content)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal title As String) As Content
            Get
                For Each c As Content In List
                    If c.Title = title Then Return c
                Next
                Return Nothing
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A window holding one or more contents, one page each, under a caption bar. The caption's box hides
    ''' the shown content, a right click opens the manager's menu and a double click floats or docks the window.
    ''' </summary>
    Public Class WindowContent
        Inherits Panel

        Private ReadOnly Manager As DockingManager
        Private ReadOnly Caption As New Panel
        Private ReadOnly Tabs As New Crownwood.Magic.Controls.TabControl
        Friend ReadOnly Contents As New ArrayList
        Friend _State As State
        Friend Zone As Zone
        Friend FloatForm As Form

        Friend Sub New(ByVal manager As DockingManager, ByVal state As State)
            Me.Manager = manager
            _State = state
            Caption.Dock = DockStyle.Top
            Caption.Height = SystemInformation.ToolWindowCaptionHeight + 2
            Tabs.Dock = DockStyle.Fill
            Tabs.Appearance = Crownwood.Magic.Controls.TabControl.VisualAppearance.MultiBox
            Tabs.HideTabsMode = Crownwood.Magic.Controls.TabControl.HideTabsModes.HideUsingLogic
            AddHandler Tabs.SelectionChanged, Sub(s As Object, e As EventArgs) Caption.Invalidate()
            AddHandler Caption.Paint, AddressOf Caption_Paint
            AddHandler Caption.MouseUp, AddressOf Caption_MouseUp
            AddHandler Caption.DoubleClick, Sub(s As Object, e As EventArgs) Manager.ToggleFloating(Me)
            Controls.Add(Tabs)
            Controls.Add(Caption)
        End Sub

        Public ReadOnly Property State() As State
            Get
                Return _State
            End Get
        End Property

        ''' <summary>The zone holding the window; Nothing while it floats.</summary>
        Public ReadOnly Property ParentZone() As Zone
            Get
                Return Zone
            End Get
        End Property

        ''' <summary>Docked left or right, the width is the zone's width; otherwise the window's own.</summary>
        Public Shadows Property Width() As Integer
            Get
                Return MyBase.Width
            End Get
            Set(ByVal value As Integer)
                If Zone IsNot Nothing AndAlso (_State = State.DockLeft OrElse _State = State.DockRight) Then Zone.Width = value Else MyBase.Width = value
            End Set
        End Property

        ''' <summary>Docked at the top or bottom, the height is the zone's height; otherwise the window's own.</summary>
        Public Shadows Property Height() As Integer
            Get
                Return MyBase.Height
            End Get
            Set(ByVal value As Integer)
                If Zone IsNot Nothing AndAlso (_State = State.DockTop OrElse _State = State.DockBottom) Then Zone.Height = value Else MyBase.Height = value
            End Set
        End Property

        Friend ReadOnly Property Shown() As Content
            Get
                For Each c As Content In Contents
                    If c.Page Is Tabs.SelectedTab Then Return c
                Next
                Return Nothing
            End Get
        End Property

        Friend Sub AddContent(ByVal c As Content)
            c.Page = New Crownwood.Magic.Controls.TabPage(c.Title, c.Control, c.Icon)
            c.Window = Me
            c.LastWindow = Me
            c.LastState = _State
            If _State <> State.Floating Then c.LastDockState = _State
            Contents.Add(c)
            Tabs.TabPages.Add(c.Page)
            ShowContent(c)
        End Sub

        Friend Sub RemoveContent(ByVal c As Content)
            Contents.Remove(c)
            Tabs.TabPages.Remove(c.Page)
            c.Page.Control = Nothing
            c.Page = Nothing
            c.Window = Nothing
            Caption.Invalidate()
        End Sub

        Friend Sub ShowContent(ByVal c As Content)
            Tabs.SelectedTab = c.Page
            If FloatForm IsNot Nothing Then FloatForm.Text = c.Title
            Caption.Invalidate()
        End Sub

        Private Function CloseBox() As Rectangle
            Return New Rectangle(Caption.Width - 18, (Caption.Height - 12) \ 2, 12, 12)
        End Function

        Private Sub Caption_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.Clear(SystemColors.InactiveCaption)
            Dim c As Content = Shown
            If c Is Nothing Then Exit Sub
            TextRenderer.DrawText(g, c.Title, Caption.Font, New Rectangle(4, 0, Caption.Width - 26, Caption.Height), SystemColors.InactiveCaptionText, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
            If c.HideButton OrElse c.CloseButton Then
                Dim r As Rectangle = CloseBox()
                g.DrawLine(SystemPens.InactiveCaptionText, r.Left + 2, r.Top + 2, r.Right - 2, r.Bottom - 2)
                g.DrawLine(SystemPens.InactiveCaptionText, r.Right - 2, r.Top + 2, r.Left + 2, r.Bottom - 2)
            End If
        End Sub

        Private Sub Caption_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
            Dim c As Content = Shown
            If c Is Nothing Then Exit Sub
            If e.Button = MouseButtons.Left AndAlso (c.HideButton OrElse c.CloseButton) AndAlso CloseBox().Contains(e.Location) Then
                Manager.HideContent(c)
            ElseIf e.Button = MouseButtons.Right Then
                Manager.ShowContextMenu(Caption.PointToScreen(e.Location))
            End If
        End Sub
    End Class

    ''' <summary>The strip along one side of the host that holds the windows docked there, one after another.</summary>
    Public Class Zone
        Inherits Panel

        Friend ReadOnly _State As State
        Friend ReadOnly Splitter As New Splitter
        Private ReadOnly _Windows As New ArrayList

        Friend Sub New(ByVal state As State)
            _State = state
            Select Case state
                Case State.DockLeft : Dock = DockStyle.Left
                Case State.DockRight : Dock = DockStyle.Right
                Case State.DockTop : Dock = DockStyle.Top
                Case Else : Dock = DockStyle.Bottom
            End Select
            Splitter.Dock = Dock
        End Sub

        Public ReadOnly Property State() As State
            Get
                Return _State
            End Get
        End Property

        Public ReadOnly Property Windows() As ArrayList
            Get
                Return _Windows
            End Get
        End Property

        Friend Sub AddWindow(ByVal w As WindowContent, ByVal index As Integer)
            w.Zone = Me
            _Windows.Insert(Math.Min(Math.Max(index, 0), _Windows.Count), w)
            Controls.Add(w)
            Visible = True
            Splitter.Visible = True
            PerformLayout()
        End Sub

        Friend Sub RemoveWindow(ByVal w As WindowContent)
            _Windows.Remove(w)
            Controls.Remove(w)
            w.Zone = Nothing
            Visible = _Windows.Count > 0
            Splitter.Visible = Visible
            PerformLayout()
        End Sub

        ''' <summary>Shares the zone evenly: top to bottom at the sides, left to right at the top and bottom.</summary>
        Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
            MyBase.OnLayout(e)
            Dim n As Integer = _Windows.Count
            If n = 0 Then Exit Sub
            Dim across As Boolean = _State = State.DockTop OrElse _State = State.DockBottom
            Dim total As Integer = If(across, ClientSize.Width, ClientSize.Height)
            For i As Integer = 0 To n - 1
                Dim a As Integer = total * i \ n
                Dim b As Integer = total * (i + 1) \ n
                Dim w As Panel = CType(_Windows(i), Panel)
                w.Bounds = If(across, New Rectangle(a, 0, b - a, ClientSize.Height), New Rectangle(0, a, ClientSize.Width, b - a))
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Places contents around an inner control of the host: docked in zones at its sides (with a resize bar)
    ''' or floating. Hiding asks ContentHiding first; the layout can be saved and loaded as bytes.
    ''' </summary>
    Public Class DockingManager
        Private ReadOnly Host As Control
        Private ReadOnly _Contents As ContentCollection
        Private ReadOnly Zones As New Hashtable
        Private ReadOnly AutoHideBars As New Hashtable
        Private _InnerControl As Control
        Private _BackColor As Color = SystemColors.Control
        Private _ResizeBarColor As Color = SystemColors.Control
        Private _ResizeBarVector As Integer = 4
        Public AutoResize As Boolean = True

        Public Event ContentHiding(ByVal c As Content, ByVal cea As CancelEventArgs)
        Public Event ContentHidden(ByVal c As Content, ByVal e As EventArgs)
        Public Event ContentShown(ByVal c As Content, ByVal e As EventArgs)
        Public Event ContextMenu(ByVal pm As PopupMenu, ByVal cea As CancelEventArgs)

        Public Sub New(ByVal host As Control, ByVal style As Crownwood.Magic.Common.VisualStyle)
            Me.Host = host
            _Contents = New ContentCollection(Me)
        End Sub

        Public ReadOnly Property Contents() As ContentCollection
            Get
                Return _Contents
            End Get
        End Property

        ''' <summary>The control that fills the host between the zones.</summary>
        Public Property InnerControl() As Control
            Get
                Return _InnerControl
            End Get
            Set(ByVal value As Control)
                _InnerControl = value
                If value Is Nothing Then Exit Property
                If value.Parent IsNot Host Then Host.Controls.Add(value)
                value.Dock = DockStyle.Fill
                value.BringToFront()
            End Set
        End Property

        Public Property BackColor() As Color
            Get
                Return _BackColor
            End Get
            Set(ByVal value As Color)
                _BackColor = value
                For Each z As Zone In Zones.Values
                    z.BackColor = value
                Next
            End Set
        End Property

        Public Property ResizeBarColor() As Color
            Get
                Return _ResizeBarColor
            End Get
            Set(ByVal value As Color)
                _ResizeBarColor = value
                For Each z As Zone In Zones.Values
                    z.Splitter.BackColor = value
                Next
            End Set
        End Property

        Public Property ResizeBarVector() As Integer
            Get
                Return _ResizeBarVector
            End Get
            Set(ByVal value As Integer)
                _ResizeBarVector = value
                For Each z As Zone In Zones.Values
                    If z.Dock = DockStyle.Left OrElse z.Dock = DockStyle.Right Then z.Splitter.Width = value Else z.Splitter.Height = value
                Next
            End Set
        End Property

        ''' <summary>The zone of a side, created (empty, hidden) on first use with the content's display size.</summary>
        Private Function GetZone(ByVal side As State, ByVal size As Size) As Zone
            Dim z As Zone = CType(Zones(side), Zone)
            If z IsNot Nothing Then Return z
            z = New Zone(side)
            z.BackColor = _BackColor
            z.Splitter.BackColor = _ResizeBarColor
            If side = State.DockLeft OrElse side = State.DockRight Then
                z.Width = If(size.Width > 0, size.Width, 150)
                z.Splitter.Width = _ResizeBarVector
            Else
                z.Height = If(size.Height > 0, size.Height, 150)
                z.Splitter.Height = _ResizeBarVector
            End If
            ' The zone goes behind its resize bar, and both behind the inner control, so the zone docks first.
            Host.Controls.Add(z.Splitter)
            Host.Controls.Add(z)
            If _InnerControl IsNot Nothing Then _InnerControl.BringToFront()
            Zones(side) = z
            Return z
        End Function

        ''' <summary>Shows the content in a new window of its own, docked at a side or floating.</summary>
        Public Function AddContentWithState(ByVal c As Content, ByVal state As State) As WindowContent
            Detach(c)
            Dim w As New WindowContent(Me, state)
            If state = State.Floating Then
                Dim f As New Form
                f.FormBorderStyle = FormBorderStyle.SizableToolWindow
                f.ShowInTaskbar = False
                f.StartPosition = FormStartPosition.Manual
                f.ClientSize = c.FloatingSize
                Dim hostForm As Form = Host.FindForm()
                If hostForm IsNot Nothing Then
                    f.Owner = hostForm
                    f.Location = hostForm.PointToScreen(New Point(hostForm.ClientSize.Width \ 3, hostForm.ClientSize.Height \ 4))
                End If
                ' The window lies wholly on the screen's working area.
                Dim area As Rectangle = Screen.FromPoint(f.Location).WorkingArea
                f.Size = New Size(Math.Min(f.Width, area.Width), Math.Min(f.Height, area.Height))
                f.Location = New Point(Math.Max(area.Left, Math.Min(f.Left, area.Right - f.Width)), Math.Max(area.Top, Math.Min(f.Top, area.Bottom - f.Height)))
                w.Dock = DockStyle.Fill
                f.Controls.Add(w)
                w.FloatForm = f
                AddHandler f.FormClosing, Sub(s As Object, e As FormClosingEventArgs)
                                              If e.CloseReason <> CloseReason.UserClosing Then Exit Sub
                                              e.Cancel = True
                                              ' Mono's caption button goes on with the form after its click, so the hide, which disposes it, comes after that.
                                              f.BeginInvoke(New MethodInvoker(Sub()
                                                                                  For Each x As Content In w.Contents.ToArray()
                                                                                      HideContent(x)
                                                                                  Next
                                                                              End Sub))
                                          End Sub
                w.AddContent(c)
                f.Show()
            Else
                GetZone(state, c.DisplaySize).AddWindow(w, Integer.MaxValue)
                w.AddContent(c)
            End If
            Return w
        End Function

        ''' <summary>Shows the content as another page of an existing window.</summary>
        Public Sub AddContentToWindowContent(ByVal c As Content, ByVal w As WindowContent)
            Detach(c)
            w.AddContent(c)
        End Sub

        ''' <summary>Shows the content in a new window at the index among the zone's windows.</summary>
        Public Function AddContentToZone(ByVal c As Content, ByVal z As Zone, ByVal index As Integer) As WindowContent
            Detach(c)
            Dim w As New WindowContent(Me, z.State)
            z.AddWindow(w, index)
            w.AddContent(c)
            Return w
        End Function

        ''' <summary>Takes the content out of its window without events; an emptied window goes away.</summary>
        Friend Sub Detach(ByVal c As Content)
            Dim w As WindowContent = c.Window
            If w Is Nothing Then Exit Sub
            w.RemoveContent(c)
            If w.Contents.Count > 0 Then Exit Sub
            If w.Zone IsNot Nothing Then w.Zone.RemoveWindow(w)
            If w.FloatForm IsNot Nothing Then
                w.FloatForm.Hide()
                w.FloatForm.Controls.Remove(w)
                w.FloatForm.Dispose()
                w.FloatForm = Nothing
            End If
        End Sub

        ''' <summary>Hides the content unless a ContentHiding handler cancels; then raises ContentHidden.</summary>
        Public Sub HideContent(ByVal c As Content)
            If Not c.Visible Then Exit Sub
            Dim cea As New CancelEventArgs
            RaiseEvent ContentHiding(c, cea)
            If cea.Cancel Then Exit Sub
            SetAutoHide(c, False)
            Detach(c)
            RaiseEvent ContentHidden(c, EventArgs.Empty)
        End Sub

        ''' <summary>Shows a hidden content where it was last (its old window if that still shows, else the same place), then raises ContentShown.</summary>
        Public Sub ShowContent(ByVal c As Content)
            If c.Visible Then Exit Sub
            Dim w As WindowContent = c.LastWindow
            If w IsNot Nothing AndAlso w.Contents.Count > 0 AndAlso (w.Zone IsNot Nothing OrElse w.FloatForm IsNot Nothing) Then
                AddContentToWindowContent(c, w)
            Else
                AddContentWithState(c, c.LastState)
            End If
            RaiseEvent ContentShown(c, EventArgs.Empty)
        End Sub

        Public Sub ShowAllContents()
            For Each c As Content In _Contents
                ShowContent(c)
            Next
        End Sub

        Public Sub HideAllContents()
            For Each c As Content In _Contents
                HideContent(c)
            Next
        End Sub

        ''' <summary>Floats a docked window, or docks a floating one at the side it had last.</summary>
        Friend Sub ToggleFloating(ByVal w As WindowContent)
            Dim list As Object() = w.Contents.ToArray()
            If list.Length = 0 Then Exit Sub
            Dim target As State = If(w.State = State.Floating, CType(list(0), Content).LastDockState, State.Floating)
            Dim nw As WindowContent = AddContentWithState(CType(list(0), Content), target)
            For i As Integer = 1 To list.Length - 1
                AddContentToWindowContent(CType(list(i), Content), nw)
            Next
        End Sub

        ''' <summary>
        ''' Auto-hide: the content leaves its window and a button with its title waits on the host's edge; the
        ''' button (or BringAutoHideIntoView) shows it again at that side until it loses the focus.
        ''' </summary>
        Public Sub ToggleContentAutoHide(ByVal c As Content)
            SetAutoHide(c, Not c.AutoHidden)
        End Sub

        Friend Sub SetAutoHide(ByVal c As Content, ByVal value As Boolean)
            If value = c.AutoHidden Then Exit Sub
            If value Then
                Dim side As State = If(c.Window IsNot Nothing, c.Window.State, c.LastState)
                If side = State.Floating Then side = c.LastDockState
                Detach(c)
                c.LastState = side
                Dim bar As FlowLayoutPanel = CType(AutoHideBars(side), FlowLayoutPanel)
                If bar Is Nothing Then
                    bar = New FlowLayoutPanel
                    bar.Dock = CType(GetZone(side, c.DisplaySize), Zone).Dock
                    bar.AutoSize = True
                    Host.Controls.Add(bar)
                    AutoHideBars(side) = bar
                End If
                c.AutoHideButton = New Button
                c.AutoHideButton.Text = c.Title
                c.AutoHideButton.AutoSize = True
                AddHandler c.AutoHideButton.Click, Sub(s As Object, e As EventArgs) BringAutoHideIntoView(c)
                bar.Controls.Add(c.AutoHideButton)
            Else
                c.AutoHideButton.Parent.Controls.Remove(c.AutoHideButton)
                c.AutoHideButton.Dispose()
                c.AutoHideButton = Nothing
                If c.Window Is Nothing Then AddContentWithState(c, c.LastState)
            End If
        End Sub

        ''' <summary>Shows an auto-hidden content at its side until the focus leaves it; other contents are left alone.</summary>
        Public Sub BringAutoHideIntoView(ByVal c As Content)
            If Not c.AutoHidden OrElse c.Window IsNot Nothing Then Exit Sub
            Dim w As WindowContent = AddContentWithState(c, c.LastState)
            Dim leave As EventHandler = Nothing
            leave = Sub(s As Object, e As EventArgs)
                        RemoveHandler w.Leave, leave
                        If c.AutoHidden AndAlso c.Window Is w Then Detach(c)
                    End Sub
            AddHandler w.Leave, leave
            c.Control.Focus()
        End Sub

        ''' <summary>The menu of a caption: every content (checked when shown), then Show All and Hide All.</summary>
        Friend Sub ShowContextMenu(ByVal screenPos As Point)
            Dim pm As New PopupMenu
            For Each c As Content In _Contents
                Dim target As Content = c
                Dim mc As New MenuCommand(c.Title, Sub(s As Object, e As EventArgs)
                                                       If target.Visible Then HideContent(target) Else ShowContent(target)
                                                   End Sub)
                mc.Checked = c.Visible
                pm.MenuCommands.Add(mc)
            Next
            pm.MenuCommands.Add(New MenuCommand("-"))
            pm.MenuCommands.Add(New MenuCommand("Show All", Sub(s As Object, e As EventArgs) ShowAllContents()))
            pm.MenuCommands.Add(New MenuCommand("Hide All", Sub(s As Object, e As EventArgs) HideAllContents()))
            Dim cea As New CancelEventArgs
            RaiseEvent ContextMenu(pm, cea)
            If Not cea.Cancel Then pm.TrackPopup(screenPos)
        End Sub

        ''' <summary>
        ''' The layout as XML: each side's size and windows (titles in page order), the floating windows with
        ''' their bounds, and the hidden contents with the side they return to.
        ''' </summary>
        Public Function SaveConfigToArray() As Byte()
            Dim ms As New IO.MemoryStream
            Dim x As New Xml.XmlTextWriter(ms, System.Text.Encoding.UTF8)
            x.WriteStartElement("DockingConfig")
            ' The zones in the host's order, inner first: the order decides which zone spans the others.
            For Each z As Zone In Host.Controls.OfType(Of Zone)()
                x.WriteStartElement("Zone")
                x.WriteAttributeString("State", z.State.ToString())
                x.WriteAttributeString("Size", CStr(If(z.Dock = DockStyle.Left OrElse z.Dock = DockStyle.Right, z.Width, z.Height)))
                For Each w As WindowContent In z.Windows
                    WriteWindow(x, w)
                Next
                x.WriteEndElement()
            Next
            For Each c As Content In _Contents
                If c.Window IsNot Nothing AndAlso c.Window.FloatForm IsNot Nothing AndAlso c.Window.Contents(0) Is c Then
                    Dim b As Rectangle = c.Window.FloatForm.Bounds
                    x.WriteStartElement("Float")
                    x.WriteAttributeString("Bounds", String.Format("{0},{1},{2},{3}", b.X, b.Y, b.Width, b.Height))
                    WriteWindow(x, c.Window)
                    x.WriteEndElement()
                ElseIf Not c.Visible OrElse c.AutoHidden Then
                    x.WriteStartElement(If(c.AutoHidden, "AutoHidden", "Hidden"))
                    x.WriteAttributeString("Title", c.Title)
                    x.WriteAttributeString("State", c.LastState.ToString())
                    x.WriteEndElement()
                End If
            Next
            x.WriteEndElement()
            x.Flush()
            Return ms.ToArray()
        End Function

        Private Shared Sub WriteWindow(ByVal x As Xml.XmlTextWriter, ByVal w As WindowContent)
            x.WriteStartElement("Window")
            For Each c As Content In w.Contents
                x.WriteElementString("Content", c.Title)
            Next
            x.WriteEndElement()
        End Sub

        ''' <summary>Applies a layout from SaveConfigToArray to the contents with the saved titles; others stay where they are.</summary>
        Public Sub LoadConfigFromArray(ByVal data As Byte())
            Dim doc As New Xml.XmlDocument
            doc.Load(New IO.MemoryStream(data))
            For Each e As Xml.XmlElement In doc.DocumentElement.ChildNodes
                Select Case e.Name
                    Case "Hidden", "AutoHidden"
                        Dim c As Content = _Contents(e.GetAttribute("Title"))
                        If c Is Nothing Then Continue For
                        SetAutoHide(c, False)
                        HideContent(c)
                        c.LastState = CType([Enum].Parse(GetType(State), e.GetAttribute("State")), State)
                        If e.Name = "AutoHidden" Then SetAutoHide(c, True)
                    Case "Zone"
                        Dim side As State = CType([Enum].Parse(GetType(State), e.GetAttribute("State")), State)
                        Dim size As Integer = CInt(e.GetAttribute("Size"))
                        For Each we As Xml.XmlElement In e.ChildNodes
                            Dim w As WindowContent = LoadWindow(we, side)
                            If w IsNot Nothing Then
                                If side = State.DockLeft OrElse side = State.DockRight Then w.Width = size Else w.Height = size
                            End If
                        Next
                        ' Windows Forms docks the host's last control first, so the zone saved last goes outermost again.
                        Dim z As Zone = CType(Zones(side), Zone)
                        If z IsNot Nothing Then z.Splitter.SendToBack() : z.SendToBack()
                    Case "Float"
                        Dim w As WindowContent = LoadWindow(CType(e.FirstChild, Xml.XmlElement), State.Floating)
                        Dim b As String() = e.GetAttribute("Bounds").Split(","c)
                        If w IsNot Nothing Then w.FloatForm.Bounds = New Rectangle(CInt(b(0)), CInt(b(1)), CInt(b(2)), CInt(b(3)))
                End Select
            Next
        End Sub

        ''' <summary>Puts the saved window's contents into one new window; Nothing when none of them exists.</summary>
        Private Function LoadWindow(ByVal we As Xml.XmlElement, ByVal side As State) As WindowContent
            Dim w As WindowContent = Nothing
            For Each ce As Xml.XmlElement In we.ChildNodes
                Dim c As Content = _Contents(ce.InnerText)
                If c Is Nothing Then Continue For
                Dim wasShown As Boolean = c.Visible
                SetAutoHide(c, False)
                If w Is Nothing Then w = AddContentWithState(c, side) Else AddContentToWindowContent(c, w)
                If Not wasShown Then RaiseEvent ContentShown(c, EventArgs.Empty)
            Next
            Return w
        End Function
    End Class
End Namespace
