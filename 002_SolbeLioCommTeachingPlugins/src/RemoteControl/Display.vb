' Shows a remote screen in a form that runs windowed, docked into the host's MDI area, or
' borderless full screen. The user can exit, toggle full screen, and toggle scrolling that follows
' the remote pointer. An HwndBufferCache bound to the picture box's window handle paints the
' remote image: it is built when that handle is created, disposed when the handle is destroyed,
' and asked to redraw everything on each Paint. Every move or resize reports the picture's screen
' origin to the Viewer as the mouse offset. IgnoreHiding is raised around docking transitions so
' that hiding or closing the form then does not end the session.
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary
Imports SolbeLio.CommTeaching.RemoteControl
Imports SolbeLio.CommTeaching.Plugins.SoftWare
Imports SolbeLio.CommTeaching.Plugins.SoftWare.GUI
Imports SolbeLio.CommTeaching.LobbyService

Namespace RemoteControl
Partial Public NotInheritable Class Display
    ''' <summary>
    ''' Viewer session that supplies the permissions (CanControl, CanExit, ShowInMDI), receives
    ''' focus and offset notices, and is told to exit.
    ''' </summary>
    Private Connection As Viewer

    Private ExitDemoHMENU As IntPtr

    Private CenterMouseHMENU As IntPtr

    Private DemoFullScreenHMENU As IntPtr

    ''' <summary>
    ''' The IDM values are appended as system menu item IDs in OnHandleCreated and matched against
    ''' WM_SYSCOMMAND's wParam in WndProc, so both places depend on the same numbers.
    ''' </summary>
    Private Const MF_CHECKED As Integer = &H8
    Private Const MF_UNCHECKED As Integer = &H0
    Private Const WM_SYSCOMMAND As Integer = &H112
    Private Const MF_SEPARATOR As Integer = &H800
    Private Const MF_STRING As Integer = &H0
    Private Const IDM_ExitDemo As Integer = &H1000
    Private Const IDM_CenterMouse As Integer = &H2000
    Private Const IDM_DemoFullScreen As Integer = &H4000

    ''' <summary>
    ''' Set only outside MDI mode, in OnHandleCreated.
    ''' </summary>
    Private sysMenuHandle As IntPtr
    Friend Resolution As Size
    ''' <summary>
    ''' Remote screen size in pixels, used by SetFullScreen and SetWindow to size the client area
    ''' and the cursor clip.
    ''' </summary>
    Private RealX As Integer
    Private RealY As Integer

    Private Called As Boolean
    ''' <summary>
    ''' Raised while docking or undocking so that the Closing and Hiding handlers let the form go
    ''' without cancelling or ending the session.
    ''' </summary>
    Private IgnoreHiding As Boolean

    Public Sub New(ByVal Connection As Viewer)
        MyBase.New()
        Me.Connection = Connection

        InitializeComponent()
        ' The picture is the remote screen in pixels; at the first Show Mono would scale it to its font.
        AutoScale = False
    End Sub

    ''' <summary>
    ''' Its MousePositionChanged event drives pointer-following scrolling below; it is Nothing
    ''' whenever the picture box has no handle.
    ''' </summary>
    Private WithEvents _BitSetter As HwndBufferCache
    Public ReadOnly Property BitSetter() As HwndBufferCache
        Get
            Return _BitSetter
        End Get
    End Property
    ''' <summary>
    ''' Base processing runs first. For the three custom system menu commands, the matching click
    ''' handler runs and Result is set to 1.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)
        If m.Msg <> WM_SYSCOMMAND Then Return

        Select Case (m.WParam.ToInt32())
            Case IDM_CenterMouse
                MenuItem3_Click(Nothing, Nothing)
                m.Result = New IntPtr(1)
            Case IDM_DemoFullScreen
                MenuItem5_Click(Nothing, Nothing)
                m.Result = New IntPtr(1)
            Case IDM_ExitDemo
                MenuItem4_Click(Nothing, Nothing)
                m.Result = New IntPtr(1)
            ' Command code 17 also ends the Viewer session.
            Case 17
                m.Result = New IntPtr(1)
                Connection.Exit()
        End Select
    End Sub

    ''' <summary>
    ''' Sizes the picture and client area to the remote screen, then pins MaximumSize to the
    ''' resulting outer size so the window can't grow past the image. Resolution should be set
    ''' before the picture box handle exists, because the buffer cache takes it at creation.
    ''' </summary>
    Public Sub SetResolution(ByVal X As Integer, ByVal Y As Integer)
        RealX = X
        RealY = Y
        Resolution = New Size(X, Y)
        PictureBox1.Size = Resolution
        Me.ClientSize = Resolution

        Me.MaximumSize = Me.Size 'Größenänderung sperren
    End Sub

    ''' <summary>
    ''' Toggles only when the Viewer allows appearance changes or in admin software; otherwise the
    ''' check mark stays as it is.
    ''' </summary>
    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        If (Connection.CanChangeAppearance _
           OrElse Connection.Connection.SoftPlug.IsAdminSoftware) Then
            MenuItem5.Checked = Not MenuItem5.Checked
            If MenuItem5.Checked Then
                SetFullScreen()
            Else
                SetWindow()
            End If
        End If

    End Sub

    Dim _IsFullScreen As Boolean
    Public ReadOnly Property IsFullScreen() As Boolean
        Get
            Return _IsFullScreen
        End Get
    End Property
    ''' <summary>
    ''' In MDI mode the form first leaves the dock and takes MainForm into itself. In both modes it
    ''' then turns borderless and topmost at screen position 0,0, so client and screen coordinates
    ''' coincide for the cursor clip.
    ''' </summary>
    Public Sub SetFullScreen()
        If Connection.ShowInMDI Then
            If Not Me.IsFullScreen Then
                If Connection.CanControl Then
                    Connection.Connection.SoftPlug.ShowTipBalloon( _
                                    "Fernsteuerung im Vollbildmodus", New RCWarning(True), IconConstants.None, False)
                Else
                    Connection.Connection.SoftPlug.ShowTipBalloon( _
                                    "Demonstration im Vollbildmodus", New DemoWarning(), IconConstants.None, True)
                End If

                ' Removing the dock content and showing the form would otherwise run the Hiding
                ' and Closing handlers and end the session.
                IgnoreHiding = True

                Connection.Connection.SoftPlug.RemoveContent(SoftPlugin.ContentTypeEnum.Dock, Me)

                Me.MainForm.Dock = DockStyle.Fill
                Me.Controls.Add(Me.MainForm)
                Me.Show()
                Me.MainForm.Show()

                IgnoreHiding = False
            End If
        End If

        CheckText()
        Me.MaximumSize = New Size(0, 0)
        Me.TopMost = True
        Me.ControlBox = False
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        Me.WindowState = FormWindowState.Normal

        Me.SetDesktopLocation(0, 0)

        MenuItem5.Checked = True

        Dim BigBar As Rectangle
        BigBar = Screen.FromControl(Me).Bounds

        ' The clip is in screen coordinates. A remote screen that fits is clipped to its own size,
        ' so 1024x768 on a 1920x1080 screen clips to 1024x768; otherwise the clip is the whole
        ' screen.
        If RealX <= BigBar.Width AndAlso RealY <= BigBar.Height Then

            Me.ClientSize = New Size(RealX, RealY)

            If Connection.CanControl Then
                System.Windows.Forms.Cursor.Clip = New Rectangle(0, 0, RealX, RealY)
                Me.Cursor = System.Windows.Forms.Cursors.Cross
                MainForm.Cursor = System.Windows.Forms.Cursors.Cross
            Else
                Me.Cursor = System.Windows.Forms.Cursors.Default
                MainForm.Cursor = System.Windows.Forms.Cursors.Default
            End If
        Else

            If Connection.CanControl Then
                System.Windows.Forms.Cursor.Clip = New Rectangle(0, 0, BigBar.Width, BigBar.Height)
                Me.Cursor = System.Windows.Forms.Cursors.Cross
                MainForm.Cursor = System.Windows.Forms.Cursors.Cross
            Else
                Me.Cursor = System.Windows.Forms.Cursors.Default
                MainForm.Cursor = System.Windows.Forms.Cursors.Default
            End If
        End If

        ' Whichever branch ran, the client area ends up the full screen size.
        Me.ClientSize = New Size(BigBar.Width, BigBar.Height)

        RefreshPic()
        _IsFullScreen = True
    End Sub

    ''' <summary>
    ''' Reverses SetFullScreen: in MDI mode the form is hidden and returned to the dock, then it
    ''' becomes a sizable, non-topmost window centred on the screen.
    ''' </summary>
    Public Sub SetWindow()
        If Connection.ShowInMDI Then
            If IsFullScreen Then
                IgnoreHiding = True
                Me.Hide()
                Me.MainForm.Dock = DockStyle.None
                Connection.Connection.SoftPlug.AddContent(SoftPlugin.ContentTypeEnum.Dock, Me)
                IgnoreHiding = False
            End If
        End If

        CheckText()

        Me.TopMost = False
        Me.FormBorderStyle = FormBorderStyle.Sizable
        Me.ControlBox = True
        Me.MinimumSize = New Size(100, 100)
        Me.WindowState = FormWindowState.Normal

        Dim BigBar As Rectangle
        BigBar = Screen.FromControl(Me).Bounds

        If Connection.CanControl Then
            System.Windows.Forms.Cursor.Clip = New Rectangle(0, 0, BigBar.Width, BigBar.Height)
            Me.Cursor = System.Windows.Forms.Cursors.Cross
            MainForm.Cursor = System.Windows.Forms.Cursors.Cross
        Else
            Me.Cursor = System.Windows.Forms.Cursors.Default
            MainForm.Cursor = System.Windows.Forms.Cursors.Default
        End If


        ' MaximumSize is cleared first, because a limit left by full screen or SetResolution would
        ' stop ClientSize from taking the remote size; it is pinned again afterwards.
        Me.MaximumSize = New Size(0, 0) 'Größenänderung freigeben

        Me.ClientSize = New Size(RealX, RealY)

        Me.MaximumSize = Me.Size 'Größenänderung sperren

        Dim X As Integer
        Dim Y As Integer
        ' Centres on the screen, clamped at 0 so an oversized window keeps its top-left corner on
        ' screen. A 1040-wide window on a 1920-wide screen gets X = 960 - 520 = 440.
        X = BigBar.Width \ 2 - (Me.Width \ 2)
        Y = BigBar.Height \ 2 - (Me.Height \ 2)

        If X < 0 Then X = 0
        If Y < 0 Then Y = 0

        Me.Left = X
        Me.Top = Y

        ' Reports the new picture origin to the Viewer after repositioning.
        frmDisplay_Move(Nothing, Nothing)
        RefreshPic()
        _IsFullScreen = False
    End Sub

    ''' <summary>
    ''' Title and icon follow CanControl, with icons read from embedded resources. The title is
    ''' prefixed with the master's name when one is known and copied to the dock page when docked.
    ''' </summary>
    Friend Sub CheckText()
        Dim Executing As String

        If Connection.CanControl Then
            Executing = "Fernsteuerung"
            Using IconStream As System.IO.Stream = Me.GetType.Assembly.GetManifestResourceStream( _
                               "SolbeLio.CommTeaching.Mouse.ico")
                Me.Icon = New Icon(IconStream)
            End Using
        Else
            Executing = "Demonstration"
            Using IconStream As System.IO.Stream = Me.GetType.Assembly.GetManifestResourceStream( _
                               "SolbeLio.CommTeaching.Eye.ico")
                Me.Icon = New Icon(IconStream)
            End Using
        End If

        If Connection.MasterName <> "" Then
            Me.Text = Connection.MasterName & " (" & Executing & ")"
        Else
            Me.Text = Executing
        End If

        If DockPage IsNot Nothing Then
            DockPage.Title = Me.Text
        End If
    End Sub

    ''' <summary>
    ''' Does nothing without admin software or CanExit. While docked in MDI mode it only removes the
    ''' dock page; in every other case it ends the Viewer session.
    ''' </summary>
    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        If Connection.Connection.SoftPlug.IsAdminSoftware OrElse _
           Connection.CanExit Then
            If Connection.ShowInMDI AndAlso Not Me.IsFullScreen Then
                Connection.Connection.SoftPlug.RemoveContent(SoftPlugin.ContentTypeEnum.Dock, Me)
            Else
                Connection.Exit()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Redraws the whole buffered image. Any exception from the cache is dropped, so a failing
    ''' repaint never leaves the Paint handler.
    ''' </summary>
    Private Sub RefreshPic()
        Try
            If BitSetter IsNot Nothing Then
                BitSetter.RefreshWhole()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Focus changes of the picture, like mouse enter and leave below, tell the Viewer when the
    ''' remote screen has the user's attention.
    ''' </summary>
    Private Sub frmDisplay_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.GotFocus
        Connection.ControlWindowFocused()
    End Sub

    Private Sub frmDisplay_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Leave
        Connection.ControlWindowUnFocused()
    End Sub

    ''' <summary>
    ''' Closing is always cancelled unless IgnoreHiding is set. Outside MDI a permitted close ends
    ''' the session instead; inside MDI the form simply stays.
    ''' </summary>
    Private Sub frmDisplay_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If IgnoreHiding Then Return
        e.Cancel = True
        If Connection.CanExit AndAlso Not Connection.ShowInMDI Then
            Connection.Exit()
        End If
    End Sub

    ''' <summary>
    ''' In MDI mode, hiding the form outside a docking transition ends the session through
    ''' Exit(False).
    ''' </summary>
    Private Sub _Hiding(ByRef Cancel As Boolean) Handles MyBase.Hiding
        If IgnoreHiding Then Return
        If (Connection.ShowInMDI) Then
            Connection.Exit(False)
        End If
    End Sub

    Private Sub frmDisplay_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainForm.Click
        If Not Me.Focused Then
            Me.Focus()
            Me.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' Each paint redraws the whole image from the cache, not only the invalidated region.
    ''' </summary>
    Private Sub PictureBox1_DoBlit(ByVal s As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        RefreshPic()
    End Sub

    ''' <summary>
    ''' Keeps the system menu check mark in step with MenuItem3.
    ''' </summary>
    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        MenuItem3.Checked = Not MenuItem3.Checked
        If MenuItem3.Checked Then
            CheckMenuItem(sysMenuHandle, IDM_CenterMouse, MF_CHECKED)
        Else
            CheckMenuItem(sysMenuHandle, IDM_CenterMouse, MF_UNCHECKED)
        End If
    End Sub

    Private Sub frmDisplay_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseLeave
        Connection.ControlWindowUnFocused()
    End Sub

    Private Sub frmDisplay_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter
        Connection.ControlWindowFocused()
    End Sub

    ''' <summary>
    ''' The offset is MainForm's screen origin plus the picture's position inside it, which is
    ''' negative when scrolled. For example, MainForm at screen X 300 with the picture scrolled to
    ''' Left -200 gives 100. CShort throws OverflowException outside -32768 to 32767.
    ''' </summary>
    Private Sub frmDisplay_Move(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Move, PictureBox1.Resize, MainForm.Move, MainForm.Resize, MyBase.Move, MyBase.Activated
        If PictureBox1 Is Nothing OrElse PictureBox1.IsDisposed Then Return
        Dim loc As Point = Me.MainForm.PointToScreen(New Point(0, 0))
        Connection.SetMouseOffset( _
                                  CShort(loc.X - (0 - PictureBox1.Left)), _
                                  CShort(loc.Y - (0 - PictureBox1.Top)))
    End Sub

    ''' <summary>
    ''' A Viewer without control gets a popup with the three commands at the point where any mouse
    ''' button is released.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        If Not Connection.CanControl Then
            Dim pop As New Crownwood.Magic.Menus.PopupMenu
            pop.MenuCommands.Add(MenuItem4)
            pop.MenuCommands.Add(MenuItem5)
            pop.MenuCommands.Add(MenuItem3)
            pop.TrackPopup(PictureBox1.PointToScreen(New Point(e.X, e.Y)))
        End If
    End Sub

    ''' <summary>
    ''' Acts only while centring is checked; X and Y are compared in the picture's coordinates.
    ''' </summary>
    Private Sub _BitSetter_MousePositionChanged(ByVal X As Integer, ByVal Y As Integer) Handles _BitSetter.MousePositionChanged

        If Not MenuItem3.Checked Then Return

        ' Shifting by DisplayRectangle's negative scroll offset turns the client rectangle into
        ' the visible part of the picture, in picture coordinates.
        Dim Client As Rectangle = MainForm.ClientRectangle
        Dim WholeClient As Rectangle = MainForm.DisplayRectangle
        Client.X -= WholeClient.X
        Client.Y -= WholeClient.Y
        ' Mono's scroll bars lie inside ClientRectangle, and the pointer never gets under them.
        If MainForm.VerticalScroll.Visible Then Client.Width -= SystemInformation.VerticalScrollBarWidth
        If MainForm.HorizontalScroll.Visible Then Client.Height -= SystemInformation.HorizontalScrollBarHeight
        ' Scrolls only when the pointer is within a margin of a visible edge (12 pixels, 5 at the
        ' top) and the picture extends beyond that edge.
        If X < Client.Left + 12 AndAlso WholeClient.X < -12 _
           OrElse X > Client.Right - 12 AndAlso Client.Right < WholeClient.Width _
           OrElse Y < Client.Top + 5 AndAlso WholeClient.Y < -12 _
           OrElse Y > Client.Bottom - 12 AndAlso Client.Bottom < WholeClient.Height Then

            Dim iX2 As Integer = Client.Width \ 2
            Dim iY2 As Integer = Client.Height \ 2

            ' Guards against division by zero when scroll bars leave a visible area under 2 pixels
            ' wide or high.
            If iX2 > 0 AndAlso iY2 > 0 Then
                ' Scrolls in steps of half the visible area, to the step that brings the pointer
                ' nearest the middle; with 400 pixels visible, X = 650 gives 400. (Truncated to
                ' 600, a view at 600 never went back left for X = 605.)
                Dim truncX As Integer = ((X + iX2 \ 2) \ iX2 - 1) * iX2
                Dim truncY As Integer = ((Y + iY2 \ 2) \ iY2 - 1) * iY2

                MainForm.AutoScrollPosition = New Point(truncX, truncY)
            End If

            Return
        End If
    End Sub

    Private Sub PictureBox1_HandleCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.HandleCreated
        ' The cache is bound to this handle with the Resolution known at that moment; a recreated
        ' handle gets a fresh cache.
        _BitSetter = New HwndBufferCache(PictureBox1.Handle, Connection.BitCount, New Point(0, 0), Resolution)
    End Sub

    Private Sub PictureBox1_HandleDestroyed(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.HandleDestroyed
        ' Cleared after disposal so that RefreshPic skips painting until a new handle exists.
        If _BitSetter IsNot Nothing Then
            _BitSetter.Dispose()
        End If
        _BitSetter = Nothing
    End Sub

    ''' <summary>
    ''' Win32 menu calls that add the custom commands to the window's own system menu.
    ''' </summary>
    Private Declare Function GetSystemMenu Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal bRevert As Boolean) As IntPtr
    Private Declare Auto Function AppendMenu Lib "user32.dll" (ByVal hMenu As IntPtr, ByVal wFlags As Integer, ByVal wIDNewItem As Integer, ByVal lpNewItem As String) As Boolean
    Private Declare Function CheckMenuItem Lib "user32.dll" (ByVal hmenu As IntPtr, ByVal uIDCheckItem As Integer, ByVal uCheck As Integer) As Long

    ''' <summary>
    ''' In MDI mode no system menu items are added. Otherwise a separator and the three commands are
    ''' appended, centring starts checked, and the Viewer is told the window is focused.
    ''' </summary>
    Protected Overrides Sub OnHandleCreated(ByVal e As System.EventArgs)
        If Connection.ShowInMDI Then
            MyBase.OnHandleCreated(e)
            Return
        End If

        'Die Variable sysmenuhandle enthällt ab jetzt das
        'Handle des SystemMenüs.
        sysMenuHandle = GetSystemMenu(Me.Handle, False)

        'Jetzt fügen wir Buttons für das Sysmenu hinzu.-----------------------------
        'Einen Zwischenstrich
        AppendMenu(sysMenuHandle, MF_SEPARATOR, 0, String.Empty)

        AppendMenu(sysMenuHandle, MF_STRING, IDM_ExitDemo, "Aus Demo aussteigen")
        AppendMenu(sysMenuHandle, MF_STRING, IDM_DemoFullScreen, "Demo im Vollbild anzeigen")
        AppendMenu(sysMenuHandle, MF_STRING, IDM_CenterMouse, "Maus zentrieren")
        CheckMenuItem(sysMenuHandle, IDM_CenterMouse, MF_CHECKED)
        Connection.ControlWindowFocused()

        MyBase.OnHandleCreated(e)
    End Sub
End Class
End Namespace
