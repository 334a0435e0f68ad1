Imports System.Net
Imports SolbeLio.CommTeaching.Engine.Networking
Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking
Imports SolbeLio.CommTeaching.Plugins.SoftWare

Namespace RemoteControl
    ''' <summary>
    ''' One viewer of a session: receives the presenter's screen (DemoService's packets on
    ''' BasePort + 7) and shows it in a Display, docked in the admin software, else as a window of
    ''' its own. The viewer that controls sends its mouse and keys on to the presenter (Master)
    ''' through the plugin. Strg + Alt switches between full screen and window, Strg + Alt + Einfg
    ''' sends Strg + Alt + Entf.
    ''' </summary>
    Public NotInheritable Class Viewer

        Private _Connection As RemoteControlPlugin
        Private _Master As IPEndPoint
        Private _MasterName As String
        Private _CanControl As Boolean
        Private _CanExit As Boolean
        Private _CanChangeAppearance As Boolean
        Private WithEvents View As Display
        Private WithEvents Receiver As SingleConnectionMultiCastWinsock
        Private ControlFocused As Boolean
        Private MouseOffset As Point
        Private OtherKeyPressed As Boolean
        Private Ended As Boolean

        Friend Sub New(ByVal Connection As RemoteControlPlugin, ByVal Master As IPEndPoint, ByVal MasterName As String, ByVal BasePort As Integer, ByVal Resolution As Size, _
                       ByVal CanControl As Boolean, ByVal FullScreen As Boolean, ByVal CanExit As Boolean, ByVal CanChangeAppearance As Boolean)
            _Connection = Connection
            _Master = Master
            _MasterName = MasterName
            _CanControl = CanControl
            _CanExit = CanExit
            _CanChangeAppearance = CanChangeAppearance

            View = New Display(Me)
            View.SetResolution(Resolution.Width, Resolution.Height)
            View.KeyPreview = True
            ' Docked, the picture sits in the main window, so it hands on its keys itself.
            AddHandler View.PictureBox1.KeyDown, AddressOf View_KeyDown
            AddHandler View.PictureBox1.KeyUp, AddressOf View_KeyUp
            ' Tab and the arrows are the remote computer's too; the main window would move the focus with them.
            AddHandler View.PictureBox1.PreviewKeyDown, Sub(s As Object, e As PreviewKeyDownEventArgs) e.IsInputKey = e.KeyCode = Keys.Tab OrElse e.KeyCode >= Keys.Left AndAlso e.KeyCode <= Keys.Down
            AddHandler View.PictureBox1.MouseMove, Sub(s As Object, e As MouseEventArgs) SendInput("Move", "")
            AddHandler View.PictureBox1.MouseDown, Sub(s As Object, e As MouseEventArgs)
                                                       ' Mono moves the keyboard to a clicked control only while its form holds the
                                                       ' focus, which the closed start panel leaves elsewhere.
                                                       View.PictureBox1.Focus()
                                                       SendInput("Down", e.Button.ToString)
                                                   End Sub
            AddHandler View.PictureBox1.MouseUp, Sub(s As Object, e As MouseEventArgs) SendInput("Up", e.Button.ToString)

            Receiver = New SingleConnectionMultiCastWinsock(IPAddress.Parse(PortServant.DemoGroup), BasePort + 7)
            Receiver.InitializeReceiver()

            If Not ShowInMDI Then View.MainForm.Dock = DockStyle.Fill
            If FullScreen Then
                If Not ShowInMDI Then View.Show()
                View.SetFullScreen()
            Else
                If ShowInMDI Then Connection.SoftPlug.AddContent(SoftPlugin.ContentTypeEnum.Dock, View) Else View.Show()
                View.SetWindow()
            End If
        End Sub

        Public ReadOnly Property Connection() As RemoteControlPlugin
            Get
                Return _Connection
            End Get
        End Property

        ''' <summary>Where this viewer's input goes: the presenter, or for a pupil's viewer the teacher.</summary>
        Friend ReadOnly Property Master() As IPEndPoint
            Get
                Return _Master
            End Get
        End Property

        Public ReadOnly Property MasterName() As String
            Get
                Return _MasterName
            End Get
        End Property

        Public ReadOnly Property CanControl() As Boolean
            Get
                Return _CanControl
            End Get
        End Property

        Public ReadOnly Property CanExit() As Boolean
            Get
                Return _CanExit
            End Get
        End Property

        Public ReadOnly Property CanChangeAppearance() As Boolean
            Get
                Return _CanChangeAppearance
            End Get
        End Property

        ''' <summary>The admin software docks the window; elsewhere it is a window of its own.</summary>
        Public ReadOnly Property ShowInMDI() As Boolean
            Get
                Return _Connection.SoftPlug.IsAdminSoftware
            End Get
        End Property

        Public ReadOnly Property BitCount() As Integer
            Get
                Return 24
            End Get
        End Property

        Public Sub ControlWindowFocused()
            ControlFocused = True
        End Sub

        Public Sub ControlWindowUnFocused()
            ControlFocused = False
        End Sub

        ''' <summary>The screen position of the picture's top left corner.</summary>
        Public Sub SetMouseOffset(ByVal X As Short, ByVal Y As Short)
            MouseOffset = New Point(X, Y)
        End Sub

        Public Sub [Exit]()
            [Exit](True)
        End Sub

        ''' <summary>
        ''' Leaves the session. CloseWindow is False when the docked window is being hidden anyway.
        ''' </summary>
        Public Sub [Exit](ByVal CloseWindow As Boolean)
            If Ended Then Return
            Ended = True
            Receiver.Close()
            If CanControl Then System.Windows.Forms.Cursor.Clip = Rectangle.Empty
            If CloseWindow AndAlso ShowInMDI AndAlso Not View.IsFullScreen Then
                _Connection.SoftPlug.RemoveContent(SoftPlugin.ContentTypeEnum.Dock, View)
            End If
            ' Exit is called from the window's own handlers, so it is disposed after them.
            If View.IsHandleCreated Then View.BeginInvoke(New MethodInvoker(AddressOf View.Dispose)) Else View.Dispose()
            _Connection.ViewerEnded(Me)
        End Sub

        Private Sub Receiver_DataArrival(ByVal Sender As IPEndPoint, ByVal Data() As Byte, ByVal DataEncoding As WinsockDataType) Handles Receiver.DataArrival
            ' Through the picture: docked, the form itself never gets a window.
            Try
                View.PictureBox1.BeginInvoke(New Action(Of Byte())(AddressOf Apply), Data)
            Catch ex As InvalidOperationException
                'the picture has no window (yet or any more)
            End Try
        End Sub

        Private Sub Apply(ByVal Packet As Byte())
            Dim Cache As HwndBufferCache = View.BitSetter
            If Ended OrElse Cache Is Nothing OrElse Packet.Length < DemoService.HeaderLength Then Return
            Dim Area As New Rectangle(BitConverter.ToInt32(Packet, 0), BitConverter.ToInt32(Packet, 4), _
                                      BitConverter.ToInt32(Packet, 8), BitConverter.ToInt32(Packet, 12))
            Select Case Area.Width
                Case -1
                    If Packet.Length >= DemoService.HeaderLength + Universal.ScreenCapture.CursorDataLength Then Cache.SetCursor(Packet, DemoService.HeaderLength)
                    ' A shape comes with the pointer's position, as the recorder's player takes it.
                    Cache.MoveCursor(Area.X, Area.Y)
                Case -2
                    Cache.MoveCursor(Area.X, Area.Y)
                Case Else
                    If Area.Height > 0 AndAlso Packet.Length >= DemoService.HeaderLength + Area.Width * Area.Height * 3 Then
                        Cache.SetBits(Packet, DemoService.HeaderLength, Area)
                    End If
            End Select
        End Sub

        Private Sub View_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles View.KeyDown
            ' Handled: in full screen the form sees the key first, and the picture does not send it again.
            e.Handled = True
            If e.KeyCode = Keys.ControlKey AndAlso Not e.Alt OrElse e.KeyCode = Keys.Menu AndAlso Not e.Control Then
                OtherKeyPressed = False
            ElseIf e.KeyCode <> Keys.ControlKey AndAlso e.KeyCode <> Keys.Menu Then
                OtherKeyPressed = True
            End If
            If e.Control AndAlso e.Alt AndAlso e.KeyCode = Keys.Insert Then
                SendInput("CtrlAltDel", "")
            Else
                SendInput("KeyDown", e.KeyCode.ToString)
            End If
        End Sub

        Private Sub View_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles View.KeyUp
            e.Handled = True
            ' Strg + Alt alone, released: full screen or window.
            If (e.KeyCode = Keys.ControlKey AndAlso e.Alt OrElse e.KeyCode = Keys.Menu AndAlso e.Control) AndAlso Not OtherKeyPressed Then
                OtherKeyPressed = True
                ' Both keys went down on the remote computer; the window may change before the other is released.
                SendInput("KeyUp", Keys.ControlKey.ToString)
                SendInput("KeyUp", Keys.Menu.ToString)
                If CanChangeAppearance OrElse _Connection.SoftPlug.IsAdminSoftware Then
                    If View.IsFullScreen Then View.SetWindow() Else View.SetFullScreen()
                End If
            Else
                SendInput("KeyUp", e.KeyCode.ToString)
            End If
        End Sub

        ''' <summary>Sends the mouse position (picture coordinates) and a button or key while this viewer controls.</summary>
        Private Sub SendInput(ByVal Kind As String, ByVal Key As String)
            If Ended OrElse Not CanControl OrElse Not ControlFocused Then Return
            Dim Position As Point = Control.MousePosition
            _Connection.SendSomething(Command.FromData("Input", _Connection.Name, _
                                                       New Argument("Kind", Kind), New Argument("Key", Key), _
                                                       New Argument("X", CStr(Position.X - MouseOffset.X)), _
                                                       New Argument("Y", CStr(Position.Y - MouseOffset.Y))), _Master)
        End Sub
    End Class
End Namespace
