Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Threading

Namespace RemoteControl.Universal

''' <summary>
''' Screen capture and its viewer, on Graphics.CopyFromScreen.
''' <para>Capturing: a derived class sets Screen, takes an ID (RegisterID) and hands its buffer over in
''' InitBuffers (InitForBuffer). PollScreen sends the whole screen, SetChangeHandler then looks at the
''' screen every PollInterval milliseconds and sends what changed, in tiles of TileSize pixels, and the
''' pointer's moves. Each change reaches SendNextItem as a ScreenElement; TriggerRect and TriggerCursor
''' fill the buffer with that item's data.</para>
''' <para>Viewing: InitForViewer keeps a picture for an ID and draws it into a window (hWnd);
''' SetBitsToDevice, SetRemoteCursor and MoveCursor change it.</para>
''' <para>Pixel data is 24 bits a pixel (blue, green, red), rows from the top and without padding.
''' A pointer shape is CursorDataLength bytes: its hot spot (X, Y as Int32) and 32 x 32 pixels, where
''' magenta is transparent.</para>
''' </summary>
Public MustInherit Class ScreenCapture

    Public Const CursorDataLength As Integer = 8 + 32 * 32 * 3
    Private Const TileSize As Integer = 32
    Private Const PollInterval As Integer = 100

    ''' <summary>The captured screen area.</summary>
    Protected Screen As Rectangle
    ''' <summary>The ID of this capture, 0 while none is registered.</summary>
    Protected ID As Integer

    Private Watching As Boolean

    ''' <summary>Sets up the buffer of this capture (InitForBuffer); False if that failed.</summary>
    Friend MustOverride Function InitBuffers() As Boolean

    Protected MustOverride Function SendNextItem(ByVal Element As ScreenElement) As Boolean

    ''' <summary>
    ''' On Windows the capture thread had to be switched to the desktop that takes the input (logon
    ''' or locked screen); an X display has one screen only, so there is nothing to select.
    ''' </summary>
    Protected Sub SelectDesktop()
    End Sub

    ''' <summary>
    ''' Sends the whole screen, taking an ID and buffers first if this capture has none; while changes are
    ''' sent, the pointer's shape follows, for viewers that joined after the first.
    ''' </summary>
    Public Sub PollScreen()
        SyncLock Me
            If ID = 0 Then
                SelectDesktop()
                GetWindowRect(GetDesktopWindow, Screen)
                ID = RegisterID()
                If Not InitBuffers() Then Return
            Else
                Poll(ID)
            End If
            SendNextItem(New ScreenElement(ScreenElement.ScreenElementType.RegionData, Point.Empty, New Region(Screen), IntPtr.Zero))
            If Watching Then SendNextItem(New ScreenElement(ScreenElement.ScreenElementType.MouseCursorChanged, System.Windows.Forms.Cursor.Position, Nothing, Cursors.Default.Handle))
        End SyncLock
    End Sub

    ''' <summary>Starts sending the changes (after PollScreen); they are raised on a worker thread.</summary>
    Public Sub SetChangeHandler()
        If Watching Then Return
        Watching = True
        Dim Watcher As New Thread(AddressOf Watch)
        Watcher.IsBackground = True
        Watcher.Priority = ThreadPriority.BelowNormal
        Watcher.Start()
    End Sub

    ''' <summary>Stops sending changes; no item follows once this returns.</summary>
    Public Sub RemoveChangeHandler()
        SyncLock Me
            Watching = False
        End SyncLock
    End Sub

    Private Sub Watch()
        Dim Position As Point = System.Windows.Forms.Cursor.Position
        SyncLock Me
            If Watching Then SendNextItem(New ScreenElement(ScreenElement.ScreenElementType.MouseCursorChanged, Position, Nothing, Cursors.Default.Handle))
        End SyncLock
        Do
            Thread.Sleep(PollInterval)
            SyncLock Me
                If Not Watching Then Exit Do
                Dim Changed As Region = Poll(ID)
                If Changed IsNot Nothing Then
                    SendNextItem(New ScreenElement(ScreenElement.ScreenElementType.RegionData, Point.Empty, Changed, IntPtr.Zero))
                End If
                If System.Windows.Forms.Cursor.Position <> Position Then
                    Position = System.Windows.Forms.Cursor.Position
                    SendNextItem(New ScreenElement(ScreenElement.ScreenElementType.MousePosChanged, Position, Nothing, IntPtr.Zero))
                End If
            End SyncLock
        Loop
        SyncLock Me
            If Not Watching Then
                UnRegisterID(ID)
                ID = 0
            End If
        End SyncLock
    End Sub

#Region " IDs and the desktop "

    ''' <summary>What an ID holds: the capture's buffer and last screen, or a viewer's window and picture.</summary>
    Private NotInheritable Class Target
        Public Buffer As IntPtr
        Public Bounds As Rectangle
        Public Frame As Byte()
        Public Window As IntPtr
        Public Origin As Point
        Public Picture As Bitmap
        Public Pointer As Bitmap
        Public HotSpot As Point
        Public PointerPosition As Point
    End Class

    Private Shared Targets As New Dictionary(Of Integer, Target)
    Private Shared LastID As Integer

    Public Shared Function RegisterID() As Integer
        SyncLock Targets
            LastID += 1
            Targets(LastID) = New Target
            Return LastID
        End SyncLock
    End Function

    Public Shared Sub UnRegisterID(ByVal ID As Integer)
        SyncLock Targets
            Targets.Remove(ID)
        End SyncLock
    End Sub

    Private Shared Function GetTarget(ByVal ID As Integer) As Target
        SyncLock Targets
            If Targets.ContainsKey(ID) Then Return Targets(ID)
            Return Nothing
        End SyncLock
    End Function

    ''' <summary>The handle standing for the whole screen.</summary>
    Public Shared Function GetDesktopWindow() As IntPtr
        Return IntPtr.Zero
    End Function

    ''' <summary>The screen area of a window, or of the primary screen for GetDesktopWindow.</summary>
    Public Shared Function GetWindowRect(ByVal hWnd As IntPtr, ByRef Rect As Rectangle) As Boolean
        If hWnd = GetDesktopWindow() Then
            Rect = Global.System.Windows.Forms.Screen.PrimaryScreen.Bounds
            Return True
        End If
        Dim Window As Control = Control.FromHandle(hWnd)
        If Window Is Nothing Then Return False
        Rect = Window.RectangleToScreen(Window.ClientRectangle)
        Return True
    End Function

#End Region

#Region " Capturing "

    ''' <summary>
    ''' Hands over the buffer that TriggerRect and TriggerCursor fill (it must hold the whole screen)
    ''' and takes the first picture of the screen. Returns 0 if that cannot be done.
    ''' </summary>
    Public Shared Function InitForBuffer(ByVal ID As Integer, ByVal Buffer As IntPtr, ByVal BitCount As Integer) As Integer
        Dim T As Target = GetTarget(ID)
        If T Is Nothing OrElse BitCount <> 24 Then Return 0
        T.Buffer = Buffer
        GetWindowRect(GetDesktopWindow, T.Bounds)
        Poll(ID)
        Return 1
    End Function

    ''' <summary>Puts the pixels of the area (screen coordinates) as they were last seen into the buffer.</summary>
    Public Shared Sub TriggerRect(ByVal ID As Integer, ByVal Left As Integer, ByVal Top As Integer, ByVal Right As Integer, ByVal Bottom As Integer)
        Dim T As Target = GetTarget(ID)
        If T Is Nothing OrElse T.Frame Is Nothing Then Return
        Dim Area As Rectangle = Rectangle.Intersect(Rectangle.FromLTRB(Left, Top, Right, Bottom), T.Bounds)
        Dim RowLength As Integer = Area.Width * 3
        For Row As Integer = 0 To Area.Height - 1
            Marshal.Copy(T.Frame, ((Area.Y - T.Bounds.Y + Row) * T.Bounds.Width + Area.X - T.Bounds.X) * 3, _
                         IntPtr.Add(T.Buffer, Row * RowLength), RowLength)
        Next
    End Sub

    ''' <summary>Puts the shape of the pointer (hCursor) into the buffer.</summary>
    Public Shared Sub TriggerCursor(ByVal ID As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal hCursor As IntPtr)
        Dim T As Target = GetTarget(ID)
        If T Is Nothing Then Return
        Dim Shape As New Cursor(hCursor)
        Dim HotSpot As Point = Shape.HotSpot
        Using Picture As New Bitmap(32, 32, PixelFormat.Format24bppRgb)
            Using G As Graphics = Graphics.FromImage(Picture)
                G.Clear(Color.Magenta)
                If Shape.Size.IsEmpty Then
                    ' The X display does not hand out the pointer's picture: a plain arrow.
                    Dim Arrow As Point() = {New Point(0, 0), New Point(0, 16), New Point(4, 12), New Point(8, 20), New Point(10, 19), New Point(7, 11), New Point(12, 11)}
                    G.FillPolygon(Brushes.White, Arrow)
                    G.DrawPolygon(Pens.Black, Arrow)
                    HotSpot = Point.Empty
                Else
                    Shape.Draw(G, New Rectangle(0, 0, 32, 32))
                End If
            End Using
            Marshal.WriteInt32(T.Buffer, 0, HotSpot.X)
            Marshal.WriteInt32(T.Buffer, 4, HotSpot.Y)
            CopyPixels(Picture, New Rectangle(0, 0, 32, 32), IntPtr.Add(T.Buffer, 8), False)
        End Using
    End Sub

    ''' <summary>
    ''' Takes a new picture of the screen for the ID and returns the tiles that differ from the last
    ''' one, Nothing if none does.
    ''' </summary>
    Private Shared Function Poll(ByVal ID As Integer) As Region
        Dim T As Target = GetTarget(ID)
        If T Is Nothing Then Return Nothing
        Dim Bounds As Rectangle = T.Bounds
        Dim Frame(Bounds.Width * Bounds.Height * 3 - 1) As Byte
        Using Shot As New Bitmap(Bounds.Width, Bounds.Height, PixelFormat.Format24bppRgb)
            Using G As Graphics = Graphics.FromImage(Shot)
                G.CopyFromScreen(Bounds.Location, Point.Empty, Bounds.Size)
            End Using
            Dim Pin As GCHandle = GCHandle.Alloc(Frame, GCHandleType.Pinned)
            CopyPixels(Shot, New Rectangle(Point.Empty, Bounds.Size), Pin.AddrOfPinnedObject, False)
            Pin.Free()
        End Using
        Dim Old As Byte() = T.Frame
        T.Frame = Frame
        If Old Is Nothing Then Return Nothing

        ' Changed tiles next to each other in a row of tiles make one rectangle.
        Dim Changed As Region = Nothing
        For TileY As Integer = 0 To Bounds.Height - 1 Step TileSize
            Dim RunStart As Integer = -1
            ' One step past the last tile ends a run that reaches the right edge.
            For TileX As Integer = 0 To Bounds.Width + TileSize - 1 Step TileSize
                Dim Differs As Boolean = TileX < Bounds.Width AndAlso TileDiffers(Old, Frame, Bounds.Size, TileX, TileY)
                If Differs AndAlso RunStart < 0 Then RunStart = TileX
                If Not Differs AndAlso RunStart >= 0 Then
                    Dim Run As Rectangle = Rectangle.FromLTRB(Bounds.X + RunStart, Bounds.Y + TileY, _
                                                              Bounds.X + Math.Min(TileX, Bounds.Width), Bounds.Y + Math.Min(TileY + TileSize, Bounds.Height))
                    If Changed Is Nothing Then Changed = New Region(Run) Else Changed.Union(Run)
                    RunStart = -1
                End If
            Next
        Next
        Return Changed
    End Function

    Private Shared Function TileDiffers(ByVal Old As Byte(), ByVal Frame As Byte(), ByVal Size As Size, ByVal TileX As Integer, ByVal TileY As Integer) As Boolean
        Dim Length As Integer = Math.Min(TileSize, Size.Width - TileX) * 3
        For Row As Integer = TileY To Math.Min(TileY + TileSize, Size.Height) - 1
            Dim Start As Integer = (Row * Size.Width + TileX) * 3
            For I As Integer = Start To Start + Length - 1
                If Old(I) <> Frame(I) Then Return True
            Next
        Next
        Return False
    End Function

    ''' <summary>Copies an area of a picture to packed pixel data at Pixels, or the other way round.</summary>
    Private Shared Sub CopyPixels(ByVal Picture As Bitmap, ByVal Area As Rectangle, ByVal Pixels As IntPtr, ByVal IntoPicture As Boolean)
        Dim Data As BitmapData = Picture.LockBits(Area, If(IntoPicture, ImageLockMode.WriteOnly, ImageLockMode.ReadOnly), PixelFormat.Format24bppRgb)
        Dim Row(Area.Width * 3 - 1) As Byte
        For Y As Integer = 0 To Area.Height - 1
            Dim Line As IntPtr = IntPtr.Add(Data.Scan0, Y * Data.Stride)
            Dim Packed As IntPtr = IntPtr.Add(Pixels, Y * Row.Length)
            If IntoPicture Then
                Marshal.Copy(Packed, Row, 0, Row.Length)
                Marshal.Copy(Row, 0, Line, Row.Length)
            Else
                Marshal.Copy(Line, Row, 0, Row.Length)
                Marshal.Copy(Row, 0, Packed, Row.Length)
            End If
        Next
        Picture.UnlockBits(Data)
    End Sub

#End Region

#Region " Viewing "

    ''' <summary>Keeps a picture for the ID, drawn into the window hWnd at (X, Y); 0 if that cannot be done.</summary>
    Public Shared Function InitForViewer(ByVal ID As Integer, ByVal hWnd As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal BitCount As Integer) As Integer
        Dim T As Target = GetTarget(ID)
        Dim Window As Control = Control.FromHandle(hWnd)
        If T Is Nothing OrElse Window Is Nothing OrElse BitCount <> 24 Then Return 0
        SyncLock T
            T.Window = hWnd
            T.Origin = New Point(X, Y)
            T.Picture = New Bitmap(Math.Max(1, Window.ClientSize.Width), Math.Max(1, Window.ClientSize.Height), PixelFormat.Format24bppRgb)
        End SyncLock
        Return 1
    End Function

    ''' <summary>Puts pixel data (from Offset on) into the picture's area and draws it.</summary>
    Public Shared Sub SetBitsToDevice(ByVal ID As Integer, ByVal Bits As IntPtr, ByVal Offset As Integer, ByVal Left As Integer, ByVal Top As Integer, ByVal Right As Integer, ByVal Bottom As Integer)
        Dim T As Target = GetTarget(ID)
        If T Is Nothing OrElse T.Picture Is Nothing Then Return
        Dim Area As Rectangle = Rectangle.FromLTRB(Left, Top, Right, Bottom)
        If Area.Width <= 0 OrElse Area.Height <= 0 OrElse Area.X < 0 OrElse Area.Y < 0 Then Return
        SyncLock T
            If Area.Right > T.Picture.Width OrElse Area.Bottom > T.Picture.Height Then
                ' The picture grows to take the area.
                Dim Larger As New Bitmap(Math.Max(Area.Right, T.Picture.Width), Math.Max(Area.Bottom, T.Picture.Height), PixelFormat.Format24bppRgb)
                Using G As Graphics = Graphics.FromImage(Larger)
                    G.DrawImageUnscaled(T.Picture, 0, 0)
                End Using
                T.Picture.Dispose()
                T.Picture = Larger
            End If
            CopyPixels(T.Picture, Area, IntPtr.Add(Bits, Offset), True)
        End SyncLock
        Draw(T, Area)
    End Sub

    ''' <summary>Takes a pointer shape (from Offset on) and draws the pointer with it.</summary>
    Public Shared Sub SetRemoteCursor(ByVal ID As Integer, ByVal Bits As IntPtr, ByVal Offset As Integer)
        Dim T As Target = GetTarget(ID)
        If T Is Nothing Then Return
        ' Mono's MakeTransparent turns the magenta into opaque white, so the other pixels go onto a clear picture.
        Dim Pointer As New Bitmap(32, 32, PixelFormat.Format32bppArgb)
        Using Shape As New Bitmap(32, 32, PixelFormat.Format24bppRgb)
            CopyPixels(Shape, New Rectangle(0, 0, 32, 32), IntPtr.Add(Bits, Offset + 8), True)
            For X As Integer = 0 To 31
                For Y As Integer = 0 To 31
                    Dim Pixel As Color = Shape.GetPixel(X, Y)
                    If Pixel.ToArgb <> Color.Magenta.ToArgb Then Pointer.SetPixel(X, Y, Pixel)
                Next
            Next
        End Using
        SyncLock T
            T.Pointer = Pointer
            T.HotSpot = New Point(Marshal.ReadInt32(Bits, Offset), Marshal.ReadInt32(Bits, Offset + 4))
        End SyncLock
        Draw(T, PointerArea(T))
    End Sub

    ''' <summary>Moves the pointer drawn in the picture.</summary>
    Public Shared Sub MoveCursor(ByVal ID As Integer, ByVal X As Integer, ByVal Y As Integer)
        Dim T As Target = GetTarget(ID)
        If T Is Nothing Then Return
        Dim Before As Rectangle = PointerArea(T)
        T.PointerPosition = New Point(X, Y)
        Draw(T, Before)
        Draw(T, PointerArea(T))
    End Sub

    ''' <summary>Draws an area of the picture again; an empty area draws all of it.</summary>
    Public Shared Sub RefreshRegion(ByVal ID As Integer, ByVal Area As Rectangle)
        Dim T As Target = GetTarget(ID)
        If T Is Nothing OrElse T.Picture Is Nothing Then Return
        If Area.IsEmpty Then Area = New Rectangle(Point.Empty, T.Picture.Size)
        Draw(T, Area)
    End Sub

    ''' <summary>A GDI bitmap handle of a copy of the picture (Image.FromHbitmap reads it).</summary>
    Public Shared Function GetMainBitmap(ByVal ID As Integer) As IntPtr
        Dim T As Target = GetTarget(ID)
        If T Is Nothing OrElse T.Picture Is Nothing Then Return IntPtr.Zero
        SyncLock T
            Return T.Picture.GetHbitmap()
        End SyncLock
    End Function

    Public Shared Sub DestroyBuffers(ByVal ID As Integer)
        Dim T As Target = GetTarget(ID)
        If T Is Nothing Then Return
        SyncLock T
            If T.Picture IsNot Nothing Then T.Picture.Dispose()
            T.Picture = Nothing
            T.Window = IntPtr.Zero
        End SyncLock
    End Sub

    Private Shared Function PointerArea(ByVal T As Target) As Rectangle
        Return New Rectangle(T.PointerPosition.X - T.HotSpot.X, T.PointerPosition.Y - T.HotSpot.Y, 32, 32)
    End Function

    ''' <summary>Draws an area of the picture, with the pointer over it, into the window (on the window's thread).</summary>
    Private Shared Sub Draw(ByVal T As Target, ByVal Area As Rectangle)
        Dim Window As Control = Control.FromHandle(T.Window)
        If Window Is Nothing OrElse Window.IsDisposed Then Return
        If Window.InvokeRequired Then
            Window.BeginInvoke(New Action(Of Target, Rectangle)(AddressOf Draw), T, Area)
            Return
        End If
        SyncLock T
            If T.Picture Is Nothing Then Return
            Using G As Graphics = Graphics.FromHwnd(T.Window)
                G.TranslateTransform(T.Origin.X, T.Origin.Y)
                G.SetClip(Area)
                G.DrawImage(T.Picture, Area, Area, GraphicsUnit.Pixel)
                If T.Pointer IsNot Nothing Then G.DrawImageUnscaled(T.Pointer, PointerArea(T).Location)
            End Using
        End SyncLock
    End Sub

#End Region

End Class

End Namespace
