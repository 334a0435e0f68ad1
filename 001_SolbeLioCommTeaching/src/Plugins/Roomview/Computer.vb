Imports Crownwood.Magic.Menus

Namespace Plugins.Roomview
    ''' <summary>
    ''' Eine Computer-Kachel der Raumansicht. Sie trägt den Namen als Titel und hält das Panel des
    ''' aktuellen ComputerScreens; jede Zustandsänderung wird an dessen On...-Methoden gemeldet.
    ''' </summary>
    Public Class Computer
        Inherits Child

        Public Sub New(ByVal Roomview As RoomviewPlugin, ByVal Connection As ConnectionInfo)
            MyBase.New(Roomview, False, True, True)
            _Connection = Connection
            Size = New Size(108, 112)
            AllowDrop = True
        End Sub

        Private _Connection As ConnectionInfo
        Public ReadOnly Property Connection() As ConnectionInfo
            Get
                Return _Connection
            End Get
        End Property

        Private _CurrentScreen As ComputerScreen
        Public Property CurrentScreen() As ComputerScreen
            Get
                Return _CurrentScreen
            End Get
            Set(ByVal Value As ComputerScreen)
                _CurrentScreen = Value
            End Set
        End Property

        Private _ComputerIsOn As Boolean
        ''' <summary>
        ''' Only a real change reaches the screen; a computer going off has no user logged on.
        ''' </summary>
        Public Property ComputerIsOn() As Boolean
            Get
                Return _ComputerIsOn
            End Get
            Set(ByVal Value As Boolean)
                If Value = _ComputerIsOn Then Exit Property
                _ComputerIsOn = Value
                If Not Value Then _UserLoggedOn = False
                If CurrentScreen Is Nothing Then Exit Property
                If Value Then
                    CurrentScreen.OnConnect()
                Else
                    CurrentScreen.OnDisconnect()
                End If
            End Set
        End Property

        Private _UserLoggedOn As Boolean
        ''' <summary>
        ''' Every logon is passed on, since the user name can change between two logons.
        ''' </summary>
        Public Property UserLoggedOn() As Boolean
            Get
                Return _UserLoggedOn
            End Get
            Set(ByVal Value As Boolean)
                _UserLoggedOn = Value
                If CurrentScreen Is Nothing Then Exit Property
                If Value Then
                    Dim Sock As Engine.Networking.CommNetworking.CommSocket = Nothing
                    If Roomview.BasePlug IsNot Nothing Then Sock = Roomview.BasePlug.GetComputer(Name)
                    CurrentScreen.OnUserLoggedOn(If(Sock Is Nothing, "", Sock.UserLoggedOn))
                Else
                    CurrentScreen.OnUserLoggedOff()
                End If
            End Set
        End Property

        Public Sub DoNameChanged()
            Invalidate()
            If CurrentScreen IsNot Nothing Then CurrentScreen.OnNameChanged(Name)
        End Sub

        Public Sub DoHostnameChanged()
            If CurrentScreen IsNot Nothing Then CurrentScreen.OnHostnameChanged(Connection.Host)
        End Sub

        ''' <summary>
        ''' Nimmt den Computer in die Auswahl auf oder aus ihr heraus, wie ein Klick mit Strg.
        ''' </summary>
        Public Sub SelectDeselect()
            If IsSelected Then
                Roomview.SelectedItems.Remove(Me)
            Else
                Roomview.SelectedItems.Add(Me)
            End If
        End Sub

        Private Sub Computer_OnSelect() Handles Me.OnSelect
            Invalidate()
            If CurrentScreen IsNot Nothing Then CurrentScreen.OnSelect()
        End Sub

        Private Sub Computer_OnUnSelect() Handles Me.OnUnSelect
            Invalidate()
            If CurrentScreen IsNot Nothing Then CurrentScreen.OnUnSelect()
        End Sub

        ''' <summary>
        ''' The screen's panel and its controls take drops too, so a task dropped anywhere on the
        ''' tile reaches ChildDragDrop.
        ''' </summary>
        Private Sub Computer_ControlAdded(ByVal sender As Object, ByVal e As ControlEventArgs) Handles Me.ControlAdded
            PassDropsOn(e.Control)
        End Sub

        Private Sub PassDropsOn(ByVal Ctrl As Control)
            Ctrl.AllowDrop = True
            AddHandler Ctrl.DragEnter, AddressOf ChildDragEnter
            AddHandler Ctrl.DragOver, AddressOf ChildDragOver
            AddHandler Ctrl.DragDrop, AddressOf ChildDragDrop
            For Each Inner As Control In Ctrl.Controls
                PassDropsOn(Inner)
            Next
        End Sub

        ''' <summary>
        ''' A right click opens the computer menu for the selection; an unselected tile becomes the
        ''' only selection first.
        ''' </summary>
        Private Sub Computer_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseUp
            If (e.Button And MouseButtons.Right) <> 0 Then ShowMenu(Me, Roomview.ctxSmall, Me, e.Location)
        End Sub

        Friend Shared Sub ShowMenu(ByVal Item As Child, ByVal Commands As IEnumerable, ByVal Ctrl As Control, ByVal Pos As Point)
            If Not Item.IsSelected Then Item.Roomview.SelectedItems.SetSingleSelection(Item)
            Dim ctx As New PopupMenu
            For Each Cmd As MenuCommand In Commands
                ctx.MenuCommands.Add(Cmd)
            Next
            ctx.TrackPopup(Ctrl.PointToScreen(Pos))
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim Back As Color = If(IsSelected, SystemColors.Highlight, SystemColors.Control)
            Dim Fore As Color = If(IsSelected, SystemColors.HighlightText, SystemColors.ControlText)
            Using B As New SolidBrush(Back)
                e.Graphics.FillRectangle(B, ClientRectangle)
            End Using
            e.Graphics.DrawRectangle(SystemPens.ControlDark, 0, 0, Width - 1, Height - 1)
            TextRenderer.DrawText(e.Graphics, Name, New Font(Font, FontStyle.Bold), New Rectangle(4, 4, Width - 8, 24), Fore, _
                                  TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
        End Sub

    End Class
End Namespace
