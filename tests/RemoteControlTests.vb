Imports System.Drawing
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Windows.Forms
Imports SolbeLio.CommTeaching.PluginIFace
Imports SolbeLio.CommTeaching.Engine.Networking
Imports SolbeLio.CommTeaching.Plugins.CommBase
Imports SolbeLio.CommTeaching.Plugins.RemoteControl
Imports SolbeLio.CommTeaching.Plugins.SoftWare
Imports Xunit

''' <summary>
''' Demonstrations through RemoteControlPlugin on a teacher and a pupil linked on 127.0.0.1 (the
''' same X display shows both sides).
''' </summary>
Public Class RemoteControlTests

    Private Class Host
        Public Iface As New PluginInterface
        Public Base As New BasePlugin
        Public RC As New RemoteControlPlugin
        Public Sub New(ByVal Teacher As Boolean)
            Dim Soft As New SoftPlugin(Teacher, Not Teacher)
            Soft.CurrentUser = "anna"
            Iface.AddPluginByReference(Soft)
            Iface.AddPluginByReference(Base)
            Iface.AddPluginByReference(RC)
        End Sub
    End Class

    Private Shared Function WaitFor(ByVal Condition As Func(Of Boolean)) As Boolean
        For I As Integer = 1 To 150
            If Condition() Then Return True
            Thread.Sleep(100)
        Next
        Return False
    End Function

    Private Shared Function Shot(ByVal Area As Rectangle) As Bitmap
        Dim Picture As New Bitmap(Area.Width, Area.Height)
        Using G As Graphics = Graphics.FromImage(Picture)
            G.CopyFromScreen(Area.Location, Point.Empty, Area.Size)
        End Using
        Return Picture
    End Function

    <Fact>
    Public Sub TeachersDemoShowsTheScreenAndThePointerInThePupilsViewerUntilStopped()
        PortServant.StandardPort = 25311
        PortServant.AuthPort = 25312
        PortServant.DiscoveryGroup = "127.0.0.1"
        PortServant.DemoGroup = "127.0.0.1"
        PortServant.DemoPort = 25320
        ' Four coloured squares at the top left of the screen, the pointer on the red one; both sides on
        ' one loop, and the test's own screen shots on it too, so that only the capture works beside it.
        Dim UI As LoopWindow = LoopWindow.Start(), Pupil As Host = Nothing, Teacher As Host = Nothing, Pattern As Form = Nothing
        UI.Invoke(Sub()
                      Pattern = New Form With {.FormBorderStyle = FormBorderStyle.None, .StartPosition = FormStartPosition.Manual, _
                                               .Bounds = New Rectangle(0, 0, 64, 64), .ShowInTaskbar = False}
                      AddHandler Pattern.Paint, Sub(s As Object, e As PaintEventArgs)
                                                    e.Graphics.FillRectangle(Brushes.Red, 0, 0, 32, 32)
                                                    e.Graphics.FillRectangle(Brushes.Lime, 32, 0, 32, 32)
                                                    e.Graphics.FillRectangle(Brushes.Blue, 0, 32, 32, 32)
                                                    e.Graphics.FillRectangle(Brushes.Yellow, 32, 32, 32, 32)
                                                End Sub
                      Pattern.Show()
                      Cursor.Position = New Point(16, 16)
                      Pupil = New Host(False)
                      Teacher = New Host(True)
                  End Sub)
        Try
            Dim Connected As New ManualResetEvent(False)
            AddHandler Teacher.Base.ConnectionStateChanged, Sub(S, EP, IsConnected) Connected.Set()
            UI.Invoke(Sub() Teacher.Base.AddComputer("pc1", New IPEndPoint(IPAddress.Loopback, 25311), ""))
            Assert.True(Connected.WaitOne(5000), "pc1 did not connect")

            UI.Invoke(Sub() Teacher.RC.StartUniDemo(New ArrayList From {Teacher.Base.GetComputer("pc1")}, Nothing, True, False, False, False, Nothing, False, True, True))
            Dim View As Display = Nothing
            Assert.True(WaitFor(Function()
                                    View = CType(UI.Invoke(Function() Application.OpenForms.OfType(Of Display).FirstOrDefault()), Display)
                                    Return View IsNot Nothing
                                End Function), "no viewer opened")
            ' The viewer moves aside, so the pattern is on the screen again beside its picture.
            Dim PictureOrigin As Point
            UI.Invoke(Sub()
                          View.Location = New Point(200, 200)
                          PictureOrigin = View.MainForm.PointToScreen(Point.Empty)
                      End Sub)
            ' The picture shows the squares, and the arrow of the pointer (hot spot at its tip) in white
            ' over the red one, though the viewer opened after the capture had started.
            Dim Seen As Color() = Nothing
            Dim Expected As Color() = {Color.Red, Color.Lime, Color.Blue, Color.Yellow, Color.White}
            Assert.True(WaitFor(Function()
                                    Seen = CType(UI.Invoke(Function()
                                                               Using Picture As Bitmap = Shot(New Rectangle(PictureOrigin, New Size(64, 64)))
                                                                   Return {Picture.GetPixel(8, 8), Picture.GetPixel(40, 8), Picture.GetPixel(8, 40), _
                                                                           Picture.GetPixel(40, 40), Picture.GetPixel(18, 24)}
                                                               End Using
                                                           End Function), Color())
                                    Return Enumerable.Range(0, 5).All(Function(I) Seen(I).ToArgb = Expected(I).ToArgb)
                                End Function), String.Join(", ", Seen))

            UI.Invoke(Sub() Teacher.RC.StopUniDemo(New SessionInfo() {Nothing}))
            Assert.False(Teacher.RC.LocalServing)
            Assert.True(WaitFor(Function() CBool(UI.Invoke(Function() View.IsDisposed))), "the viewer stayed open")
        Finally
            UI.Invoke(Sub()
                          Teacher.Iface.Destroy()
                          Pupil.Iface.Destroy()
                          Pattern.Close()
                      End Sub)
            UI.Quit()
        End Try
    End Sub

    <Fact>
    Public Sub KeysTypedInADockedViewerReachThePupilAndTheViewFollowsItsPointer()
        PortServant.StandardPort = 25331
        PortServant.AuthPort = 25332
        PortServant.DiscoveryGroup = "127.0.0.1"
        PortServant.DemoGroup = "127.0.0.1"
        PortServant.DemoPort = 25340
        ' The teacher's main window, with another control that Tab and the arrows could move the focus to.
        Dim Dock As LoopWindow = LoopWindow.Start(), DockShown As New ManualResetEvent(False)
        ' Both sides on the window's loop, as in the programs: a second loop takes the X event a scroll waits for.
        Dim Pupil As Host = Nothing, Teacher As Host = Nothing, View As Display = Nothing
        Dock.Invoke(Sub()
                        Dock.Controls.Add(New TextBox)
                        AddHandler Dock.Shown, Sub() DockShown.Set()
                        Dock.Show()
                        Pupil = New Host(False)
                        Teacher = New Host(True)
                    End Sub)
        ' The pupil has agreed to be controlled before, and the teacher has seen the full-screen tip.
        AddHandler CType(Pupil.Iface.GetPlugin(SoftPlugin.DefaultName), SoftPlugin).OnDoLoadFromConfig, _
            Sub(ByRef Data As Byte(), Name As String, Key As String) If Key = "AcceptRC" Then Data = New Byte() {1}
        Dim TeacherSoft As SoftPlugin = CType(Teacher.Iface.GetPlugin(SoftPlugin.DefaultName), SoftPlugin)
        AddHandler TeacherSoft.OnDoLoadFromConfig, _
            Sub(ByRef Data As Byte(), Name As String, Key As String) If Key = "Fernsteuerung im Vollbildmodus" Then Data = New Byte() {1}
        ' Docked, the viewer fills the window, as in the main window's tab.
        AddHandler TeacherSoft.OnDoAddContent, _
            Sub(T As SoftPlugin.ContentTypeEnum, Content As Object)
                View = CType(Content, Display)
                View.MainForm.Dock = DockStyle.Fill
                Dock.Controls.Add(View.MainForm)
            End Sub
        Dim Typed As New IO.StringWriter, Before As IO.TextWriter = Console.Out
        Console.SetOut(Typed)
        Try
            Dim Connected As New ManualResetEvent(False)
            AddHandler Teacher.Base.ConnectionStateChanged, Sub(S, EP, IsConnected) Connected.Set()
            Dock.Invoke(Sub() Teacher.Base.AddComputer("pc1", New IPEndPoint(IPAddress.Loopback, 25331), ""))
            Assert.True(Connected.WaitOne(5000) AndAlso DockShown.WaitOne(5000), "pc1 did not connect or the window did not show")

            Dock.Invoke(Sub() Teacher.RC.StartUniDemo(New ArrayList, Teacher.Base.GetComputer("pc1"), False, False, True, False, Nothing, False, True, True))
            Assert.True(WaitFor(Function() View IsNot Nothing))
            ' A click into the picture, then keys pressed and released on it, as the message loop hands them on.
            Dim Scrolled, ScrolledBack As Point
            Dock.Invoke(Sub()
                            ' The start panel had the keyboard; closed, it leaves the window without focus.
                            Using Panel As New Form
                                Panel.Show()
                            End Using
                            For Each Key As Keys In New Keys() {Keys.LButton, Keys.A, Keys.Up, Keys.Tab}
                                For Each Msg As Integer In If(Key = Keys.LButton, New Integer() {&H201, &H202}, New Integer() {&H100, &H101})
                                    Dim M As Message = Message.Create(View.PictureBox1.Handle, Msg, New IntPtr(Key), IntPtr.Zero)
                                    If View.PictureBox1.PreProcessControlMessage(M) <> PreProcessControlState.MessageProcessed Then View.PictureBox1.WindowTarget.OnMessage(M)
                                Next
                            Next
                            ' Strg + Alt twice: full screen and back into the dock.
                            View.SetFullScreen()
                            View.SetWindow()
                            ' The pupil's pointer 5 pixels inside the scroll bars at the right and bottom.
                            View.BitSetter.MoveCursor(View.MainForm.ClientSize.Width - SystemInformation.VerticalScrollBarWidth - 5, _
                                                      View.MainForm.ClientSize.Height - SystemInformation.HorizontalScrollBarHeight - 5)
                            Scrolled = View.MainForm.AutoScrollPosition
                            ' Then 5 and 3 pixels inside the left and top of what is seen now.
                            View.BitSetter.MoveCursor(5 - Scrolled.X, 3 - Scrolled.Y)
                            ScrolledBack = View.MainForm.AutoScrollPosition
                        End Sub)
            For Each Key As String In New String() {"A", "Up", "Tab"}
                Assert.True(WaitFor(Function() Typed.ToString.Contains("Taste " & Key & " gedrückt") AndAlso Typed.ToString.Contains("Taste " & Key & " losgelassen")), Typed.ToString)
            Next
            ' The picture is the pupil's screen (on this same display), and the view follows its pointer.
            Assert.Equal(Screen.PrimaryScreen.Bounds.Size, View.PictureBox1.Size)
            Assert.True(Scrolled.X < 0 AndAlso Scrolled.Y < 0, Scrolled.ToString)
            Assert.Equal(Point.Empty, ScrolledBack)
        Finally
            Console.SetOut(Before)
            Dock.Invoke(Sub()
                            Teacher.Iface.Destroy()
                            Pupil.Iface.Destroy()
                        End Sub)
            Dock.Quit()
        End Try
    End Sub

    <Fact>
    Public Sub ViewerDrawsThePointerShapeOverThePicture()
        ' A green picture in a viewer window, a pointer shape of a black square on magenta (transparent) over it.
        Dim UI As LoopWindow = LoopWindow.Start(), Viewer As Form = Nothing, ViewerShown As New ManualResetEvent(False), ID As Integer
        UI.Invoke(Sub()
                      Viewer = New Form With {.FormBorderStyle = FormBorderStyle.None, .StartPosition = FormStartPosition.Manual, _
                                              .Bounds = New Rectangle(300, 0, 64, 64), .ShowInTaskbar = False}
                      AddHandler Viewer.Paint, Sub() Universal.ScreenCapture.RefreshRegion(ID, Rectangle.Empty)
                      AddHandler Viewer.Shown, Sub() ViewerShown.Set()
                      Viewer.Show()
                  End Sub)
        Try
            Assert.True(ViewerShown.WaitOne(5000), "the viewer window did not show")
            Dim Picture(64 * 64 * 3 - 1) As Byte, Shape(Universal.ScreenCapture.CursorDataLength - 1) As Byte
            For I As Integer = 0 To 64 * 64 - 1
                Picture(I * 3 + 1) = 255
            Next
            For I As Integer = 0 To 32 * 32 - 1
                If I Mod 32 >= 8 OrElse I >= 8 * 32 Then Shape(8 + I * 3) = 255 : Shape(8 + I * 3 + 2) = 255
            Next
            UI.Invoke(Sub()
                          ID = Universal.ScreenCapture.RegisterID()
                          Universal.ScreenCapture.InitForViewer(ID, Viewer.Handle, 0, 0, 24)
                          Dim Pins As GCHandle() = {GCHandle.Alloc(Picture, GCHandleType.Pinned), GCHandle.Alloc(Shape, GCHandleType.Pinned)}
                          Universal.ScreenCapture.SetBitsToDevice(ID, Pins(0).AddrOfPinnedObject, 0, 0, 0, 64, 64)
                          Universal.ScreenCapture.SetRemoteCursor(ID, Pins(1).AddrOfPinnedObject, 0)
                          Universal.ScreenCapture.MoveCursor(ID, 16, 16)
                          Pins(0).Free() : Pins(1).Free()
                      End Sub)
            Assert.True(WaitFor(Function()
                                    Return CBool(UI.Invoke(Function()
                                                               Using Screen As Bitmap = Shot(New Rectangle(300, 0, 64, 64))
                                                                   Return Screen.GetPixel(20, 20).ToArgb = Color.Black.ToArgb AndAlso Screen.GetPixel(40, 40).ToArgb = Color.Lime.ToArgb
                                                               End Using
                                                           End Function))
                                End Function))
        Finally
            UI.Invoke(Sub()
                          Viewer.Close()
                      End Sub)
            UI.Quit()
            Universal.ScreenCapture.UnRegisterID(ID)
        End Try
    End Sub

End Class
