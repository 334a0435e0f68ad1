#Region " Imports "

Imports SolbeLio.CommTeaching.Extensions.Windows
Imports System.ComponentModel
Imports SolbeLio.CommTeaching.Data
Imports System.Globalization
Imports SolbeLio.CommTeaching.Extensions
Imports SolbeLio.CommTeaching.Plugins.CommLearning.Editor.Treeish
Imports SolbeLio.CommTeaching.Plugins.CommLearning.CourseElements
Imports SolbeLio.CommTeaching.Plugins.CommLearning.UnitElements
Imports SolbeLio.CommTeaching.Plugins.CommLearning.LessonElements
Imports SolbeLio.CommTeaching.Plugins.RemoteControl
Imports System.Runtime.InteropServices
Imports System.CodeDom
Imports Microsoft.VisualBasic
Imports System.IO
Imports SolbeLio.CommTeaching.Plugins.RemoteControl.Universal
Imports System.Text.RegularExpressions

#End Region

Namespace CommLearning.Editor.Elements

#Region " Movie stuff... "

    ''' <summary>
    ''' The video controller, which records and plays the videos.
    ''' </summary>
    ''' <remarks></remarks>
    Friend NotInheritable Class VideoController

#Region " Members "

        ''' <summary>
        ''' Holds the whole recording in memory: an 8-byte header with the screen width and height
        ''' as two Int32 values, then one packet per captured change. Breakpoint keys are byte
        ''' positions inside this stream, so anything that rewrites or shifts its bytes moves the
        ''' breakpoints with it.
        ''' </summary>
        Dim MemStream As MemoryStream

        ''' <summary>
        ''' CurWritePos marks the end of valid recorded data, which can be less than the stream's
        ''' capacity. PlayerProc stops once the read position reaches it, GetData copies exactly
        ''' this many bytes, and Record seeks back to it to append.
        ''' </summary>
        Dim CurWritePos, Chunk As Integer

        ''' <summary>
        ''' Recording start time in milliseconds, taken from Date.Now ticks. Each packet stores its
        ''' capture time as an offset from this value.
        ''' </summary>
        Dim Start As Long

        Public ForeColor As Color

        Public BackColor As Color

        ''' <summary>
        ''' Shared between the UI thread and the player thread. It serves both as the lock object
        ''' and as the holder of the pause, slow and fast flags. Each setter and PlayerProc take the
        ''' lock before touching the flags.
        ''' </summary>
        Dim InterInfo As New InterThreadInfo()

        ''' <summary>
        ''' Declared WithEvents so that OnNextScreen receives NextItemCaptured. Record assigns a new
        ''' instance each time, which moves the handler to that instance.
        ''' </summary>
        Private WithEvents ScreenShooter As ScreenController

#End Region

#Region " Recording handling "

        ''' <summary>
        ''' Raised whenever we start recording...
        ''' </summary>
        ''' <remarks></remarks>
        Public Event Recording()

        ''' <summary>
        ''' Starts the recording.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Record()
            ' The flag is set before the Recording event, so handlers of that event already see
            ' IsRecording as True.
            IsRecording = True

            RaiseEvent Recording()

            ' A fresh capturer for every recording session. StopRecording only detaches its change
            ' handler and does not dispose it.
            ScreenShooter = New ScreenController()

            ' Position 0 means the stream is empty or was just replaced (ClearRecording, New).
            ' Only then is the resolution header written. Any other position continues an earlier
            ' recording after its last packet.
            If (MemStream.Position = 0) Then
                'new recording
                MemStream.Write(BitConverter.GetBytes(Screen.PrimaryScreen.Bounds.Width), 0, 4)
                MemStream.Write(BitConverter.GetBytes(Screen.PrimaryScreen.Bounds.Height), 0, 4)
                ' The header is two Int32 values, so 8 bytes. A new recording's first packet
                ' therefore starts at position 8, which is also where PlayerProc begins reading
                ' packets.
                CurWritePos += 8
            Else
                'old recording
                MemStream.Seek(CurWritePos, SeekOrigin.Begin)
            End If

            ' Set first: PollScreen already hands over the whole screen, at offset 0.
            Start = Date.Now.Ticks \ TimeSpan.TicksPerMillisecond

            ' PollScreen runs first so the initial full-screen packet is written before change
            ' notifications start through SetChangeHandler. Reversing the order could let a
            ' partial update land in the stream ahead of the base image.
            ScreenShooter.PollScreen()
            ScreenShooter.SetChangeHandler()
        End Sub

        ''' <summary>
        ''' Appends one packet for each captured region. The 32-byte header holds left, top, width,
        ''' height, the uncompressed length and the compressed length (six Int32 values), then an
        ''' Int64 millisecond offset, followed by the compressed bytes. PlayerProc reads exactly
        ''' this layout, so the field order here and there must stay in step. A width of -1 or -2 is
        ''' used for cursor packets during playback.
        ''' </summary>
        Private Sub OnNextScreen(ByVal Buf() As Byte, ByVal Header As Rectangle, ByVal len As Integer) Handles ScreenShooter.NextItemCaptured
            'left
            MemStream.Write(BitConverter.GetBytes(Header.Left), 0, 4)

            'top
            MemStream.Write(BitConverter.GetBytes(Header.Top), 0, 4)

            'width
            MemStream.Write(BitConverter.GetBytes(Header.Right - Header.Left), 0, 4)

            'height
            MemStream.Write(BitConverter.GetBytes(Header.Bottom - Header.Top), 0, 4)

            'Uncompresed length
            MemStream.Write(BitConverter.GetBytes(len), 0, 4)

            'compress
            CompressByteArray(Buf, 3, 0, len)

            'compressed length
            MemStream.Write(BitConverter.GetBytes(Buf.Length), 0, 4)

            'time offset
            Dim Delay As Long = Date.Now.Ticks \ TimeSpan.TicksPerMillisecond - Start
            ' The offset is written as 8 bytes. Example: Start = 5,000,000 ms and a capture at
            ' 5,000,250 ms gives 250, and PlayerProc sleeps by the difference between consecutive
            ' offsets.
            MemStream.Write(BitConverter.GetBytes(Delay), 0, 8)

            'data
            MemStream.Write(Buf, 0, Buf.Length)

            ' CompressByteArray replaced Buf through ByRef, so Buf.Length is now the compressed
            ' size. With 6000 compressed bytes the write position moves 6032 bytes: 32 for the
            ' header plus the data.
            CurWritePos += Buf.Length + 32

            MemStream.Flush()
        End Sub

        ''' <summary>
        ''' Used for packing images, compress in spare time...
        ''' </summary>
        ''' <param name="Data">buffer</param>
        ''' <param name="CompressionLevel">compression speed</param>
        ''' <param name="Offset">offset in buffer</param>
        ''' <param name="Length">length of the buffer to compress</param>
        ''' <returns>succes, compare with BridgeConstants.zLibConstants.Zok</returns>
        ''' <remarks></remarks>
        Private Shared Function CompressByteArray( _
                                ByRef Data() As Byte, _
                                ByVal CompressionLevel As Short, _
                                ByVal Offset As Integer, _
                                ByVal Length As Integer) As Integer
            'get worst case target buffer size
            Dim outLen As Integer = Length
            ' Output buffer bound is the input length plus 1 percent plus 12 bytes. For 10,000
            ' input bytes that is 10,000 + 100 + 12 = 10,112. VB's Dim outbuf(outLen) then
            ' allocates outLen + 1 elements.
            outLen += CInt(outLen * 0.01) + 12

            'compress
            Dim outbuf(outLen) As Byte
            ' Both arrays are pinned so the garbage collector cannot move them while compress2
            ' works through raw addresses. The source address starts at Offset, so only Length
            ' bytes from there are read.
            Dim Handle As GCHandle
            Handle = GCHandle.Alloc(outbuf, GCHandleType.Pinned)
            Dim DataHandle As GCHandle = GCHandle.Alloc(Data, GCHandleType.Pinned)
            Dim Err As Integer = Compression.compress2( _
                Marshal.UnsafeAddrOfPinnedArrayElement(outbuf, 0), _
                outLen, _
                Marshal.UnsafeAddrOfPinnedArrayElement(Data, Offset), _
                Length, _
                CompressionLevel)
            ' The handles are freed right after the call. The arrays stay reachable as managed
            ' objects, but their addresses may change after this point.
            DataHandle.Free()
            Handle.Free()

            'resize buffer
            ReDim Data(outLen - 1)
            ' Data is replaced by a new array of outLen bytes, the value held after compress2,
            ' which is why the parameter is ByRef and callers read the compressed size from
            ' Data.Length.
            Array.Copy(outbuf, Data, outLen)

            ' The return value is the error code from compress2. OnNextScreen ignores it and
            ' writes whatever Data holds.
            Return Err
        End Function

        ''' <summary>
        ''' The current brakepoint.
        ''' </summary>
        ''' <remarks></remarks>
        Public WithEvents CurrentBrakePoint As BrakePoint

#Region " Brakpoint handling "

        ''' <summary>
        ''' Inserts a brakepoint at this position.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub InsertBrakePoint()
            ' Creates an empty breakpoint at the current read position. When playback is suspended
            ' that position is the start of the next packet header, which is exactly what
            ' PlayerProc compares against.
            Dim B As New BrakePoint()

            ' The list is also read by PlayerProc when a run starts, so changes to it are made
            ' under its SyncRoot.
            SyncLock BrakePoints.SyncRoot
                ' When a breakpoint already exists at this position it is kept. The new empty B is
                ' still made current below, but it is not stored.
                If Not BrakePoints.Contains(MemStream.Position) Then
                    BrakePoints.Add(MemStream.Position, B)
                End If
            End SyncLock

            ' Assigning the WithEvents field moves the forwarded events (SelectionChanged,
            ' ChangeUnit and the others) to the new breakpoint.
            CurrentBrakePoint = B
            B.IsRunning = IsRunning
            ' Asks the player thread to suspend before its next packet. If it is already
            ' suspended, the flag stays set until Play clears it.
            PauseOnNext()
        End Sub

        ''' <summary>
        ''' Sorted by the Long stream position of each breakpoint, with the BrakePoint objects as
        ''' values. GetRestorable writes the entries in this key order.
        ''' </summary>
        Private BrakePoints As New SortedList()

#End Region

#Region " Persistance "

        ''' <summary>
        ''' WriteTo writes the whole MemoryStream contents up to its length, whatever the current
        ''' position is. The output therefore includes the resolution header and every packet.
        ''' </summary>
        Public Sub SaveToStream(ByVal Path As Stream)
            MemStream.WriteTo(Path)
            Path.Flush()
        End Sub

        ''' <summary>
        ''' Loads a recording saved by SaveToStream. The source stream must support Length. The
        ''' current MemStream is replaced, but the breakpoints are left as they are.
        ''' </summary>
        Public Sub FromStream(ByVal Path As Stream)
            Dim B(CInt(Path.Length) - 1) As Byte

            Dim Total As Integer
            ' Read may return fewer bytes than asked for, so reading repeats until the buffer is
            ' full or Read returns 0. For a stream that ends early, Total stays below B.Length.
            Do While Total < B.Length
                Dim Count As Integer = Path.Read(B, Total, B.Length - Total)
                If Count <= 0 Then Exit Do
                Total += Count
            Loop

            ' Only the bytes actually read are copied. CurWritePos is set to that count, so
            ' playback stops at the real end of the data.
            MemStream = New MemoryStream(Total)
            MemStream.Write(B, 0, Total)
            CurWritePos = Total
            ' Rewinding puts Position back to 0. If Record is called next it would treat this as a
            ' new recording and write a header over the loaded one, so SetLast is the way to
            ' append to it.
            MemStream.Seek(0, SeekOrigin.Begin)
        End Sub

        ''' <summary>
        ''' The resolution read from the last buffer passed to SetData, as its first two Int32
        ''' values.
        ''' </summary>
        Public RectSize As Size

        ''' <summary>
        ''' Reads out the resolution and copies the data into the current stream.
        ''' </summary>
        ''' <param name="b">the buffer</param>
        ''' <param name="Offset">the offset</param>
        ''' <remarks></remarks>
        Public Function SetData(ByVal b() As Byte, ByVal Offset As Integer) As Size
            ' A buffer too short to hold the 8-byte header leaves the stream and RectSize
            ' unchanged and reports the primary screen size instead.
            If (b.Length - Offset < 8) Then
                Return New Size(Screen.PrimaryScreen.Bounds.Width, Screen.PrimaryScreen.Bounds.Height)
            End If

            ' Width is at Offset and height at Offset + 4, matching the header that Record writes
            ' at the start of a new recording.
            RectSize = New Size(BitConverter.ToInt32(b, Offset), BitConverter.ToInt32(b, Offset + 4))

            'transfer data into the new stream
            MemStream.Close()
            ' Everything from Offset onward, header included, becomes the new stream. Example: a
            ' 1008-byte buffer with Offset 8 gives a 1000-byte stream and CurWritePos 1000.
            MemStream = New MemoryStream(b.Length - Offset)
            MemStream.Write(b, Offset, b.Length - Offset)
            CurWritePos = b.Length - Offset
            MemStream.Seek(0, SeekOrigin.Begin)

            Return RectSize
        End Function

        ''' <summary>
        ''' Gets the data out of the current stream, does NOT set the current position.
        ''' </summary>
        ''' <remarks></remarks>
        Public Function GetData() As Byte()
            'copy everyting into a new stream...
            Dim B((CurWritePos - 1)) As Byte
            ' The position is saved and restored so that reading the data does not move a paused
            ' player or a later Record append point.
            Dim oldpos As Long = MemStream.Position
            MemStream.Seek(0, SeekOrigin.Begin)
            ' Copies exactly CurWritePos bytes from the start: the header plus every complete
            ' packet. If CurWritePos is 0 the array is empty.
            MemStream.Read(B, 0, CurWritePos)
            MemStream.Position = oldpos

            Return B
        End Function

        ''' <summary>
        ''' Restores a Videocontroller from the data.
        ''' </summary>
        ''' <param name="B">the data</param>
        ''' <returns>a new instance of the controller</returns>
        ''' <remarks></remarks>
        Public Shared Function FromRestorable(ByVal B() As Byte) As VideoController
            ' Convenience overload that treats the whole array as the breakpoint block. The Length
            ' argument is not read by the other overload.
            Return FromRestorable(B, 0, B.Length)
        End Function
        ''' <summary>
        ''' Restores a Videocontroller from the data.
        ''' </summary>
        ''' <param name="B">the data</param>
        ''' <returns>a new instance of the controller</returns>
        ''' <remarks></remarks>
        Public Shared Function FromRestorable( _
                ByVal B() As Byte, _
                ByVal Offset As Integer, _
                ByVal Length As Integer) As VideoController

            ' The new controller gets only the breakpoints. Its stream is the empty one created in
            ' New, so the video bytes must be loaded separately, for example through SetData.
            Dim VC As New VideoController()

            'get address table length
            Dim TotalLen As Integer = BitConverter.ToInt32(B, Offset + 0)

            'extract address table...
            Dim AddressBuffer((TotalLen - 1)) As Byte
            ' The block starts with an Int32 giving the table size in bytes, followed by the table
            ' with 12 bytes per breakpoint: an Int32 data length and an Int64 stream position.
            Array.Copy(B, Offset + 4, AddressBuffer, 0, TotalLen)

            Dim brakelen As Integer, i As Integer, BrakeOffset As Integer
            ' TotalLen \ 12 is the number of breakpoints. Example: TotalLen 24 gives two entries,
            ' whose lengths are at table offsets 0 and 12 and whose positions are at 4 and 16.
            For i = 0 To TotalLen \ 12 - 1
                'extract brakepoint buffer..
                brakelen = BitConverter.ToInt32(AddressBuffer, i * 12)
                Dim BrakeBuffer(brakelen - 1) As Byte
                ' Breakpoint data follows the table back to back, so each entry's bytes start at
                ' Offset + 4 + TotalLen plus the sum of the earlier lengths, kept in BrakeOffset.
                Array.Copy(B, Offset + 4 + TotalLen + BrakeOffset, BrakeBuffer, 0, BrakeBuffer.Length)
                ' The position is read as Int64 and boxed as Long, the same key type that
                ' InsertBrakePoint and PlayerProc use, so lookups by MemStream.Position still
                ' match.
                VC.BrakePoints.Add(BitConverter.ToInt64(AddressBuffer, i * 12 + 4), BrakePoint.FromData(BrakeBuffer))
                BrakeOffset += BrakeBuffer.Length
            Next

            Return VC
        End Function

        ''' <summary>
        ''' Builds the breakpoint block that FromRestorable reads: the Int32 table size, a 12-byte
        ''' entry per breakpoint, then each breakpoint's GetData bytes in the same order.
        ''' </summary>
        Public Function GetRestorable() As Byte()
            Dim VidBuffer() As Byte = GetData()
            ' Twelve bytes per breakpoint: an Int32 length and an Int64 position. With no
            ' breakpoints the array is empty and the block holds only the size field (0).
            Dim Brakes(BrakePoints.Count * 12 - 1) As Byte
            Dim SortedBuffers As New SortedList()
            Dim i As Integer, TotalLen As Integer

            ' The values come out sorted by position. For each one, the position key is looked up
            ' again through IndexOfValue, which matches on the breakpoint object itself.
            For Each B As BrakePoint In BrakePoints.Values
                'get the data for the current brakepoint
                Dim Buf() As Byte = B.GetData()

                'add the buffer to our sorted list
                SortedBuffers.Add(i, Buf)
                ' TotalLen sums all breakpoint buffers so one array can hold them back to back.
                TotalLen += Buf.Length

                'add the address to our address table

                'length of buffer
                BitConverter.GetBytes(Buf.Length).CopyTo(Brakes, i * 12)

                'position
                BitConverter.GetBytes(CLng(BrakePoints.GetKey(BrakePoints.IndexOfValue(B)))).CopyTo(Brakes, i * 12 + 4)
                i += 1
            Next

            'Copy every bytebuffer into a big buffer...
            Dim AllBrakes(TotalLen - 1) As Byte
            i = 0

            ' The integer keys 0, 1, 2 keep the buffers in the same order as the table entries,
            ' which FromRestorable needs because it finds each buffer only by summing the earlier
            ' lengths.
            For Each Buf As Byte() In SortedBuffers.Values
                Buf.CopyTo(AllBrakes, i)
                i += Buf.Length
            Next

            'build a big buffer, having the address table starting it...
            Dim Largebuf((4 + Brakes.Length + AllBrakes.Length)) As Byte
            ' The table size is written in bytes, 12 times the breakpoint count, not as a count.
            BitConverter.GetBytes(Brakes.Length).CopyTo(Largebuf, 0)
            Brakes.CopyTo(Largebuf, 4)
            AllBrakes.CopyTo(Largebuf, 4 + Brakes.Length)

            Return Largebuf
        End Function

#End Region

        ''' <summary>
        ''' Removes the brakepoint at this position.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub RemoveBrakePoint()
            ' Removes the breakpoint at the current read position, if there is one. When playback
            ' is suspended at a breakpoint, this is the one that stopped it.
            SyncLock BrakePoints.SyncRoot
                If BrakePoints.Contains(MemStream.Position) Then
                    BrakePoints.Remove(MemStream.Position)
                End If
            End SyncLock
        End Sub

        ''' <summary>
        ''' Set by Record and cleared by Stop. Stop checks it first, so recording takes priority
        ''' over the play state.
        ''' </summary>
        Public IsRecording As Boolean

#Region " Stop handling "

        ''' <summary>
        ''' True while playback is halted by a pause or a breakpoint. Together with IsPlaying, it
        ''' tells Stop whether the player thread needs aborting.
        ''' </summary>
        Public IsBrakePoint As Boolean

#Region " Play / Pause "

        Public Event Playing()

        Public Event Paused()

#End Region

        ''' <summary>
        ''' True from Play until a pause, a stop or the end of the data. The player thread never
        ''' reads it.
        ''' </summary>
        Public IsPlaying As Boolean

        ''' <summary>
        ''' Runs on the UI thread through ExecInfo just before the player thread suspends itself, so
        ''' Paused is raised while the last frame is already on screen.
        ''' </summary>
        Public Sub PausePlay()
            IsBrakePoint = True
            IsPlaying = False
            RaiseEvent Paused()
        End Sub

        ''' <summary>
        ''' Only sets the shared flag. PlayerProc reads it before each packet and then suspends, and
        ''' the flag stays set until Play clears it.
        ''' </summary>
        Public Sub PauseOnNext()
            SyncLock InterInfo
                InterInfo.PauseOnNext = True
            End SyncLock
        End Sub

        ''' <summary>
        ''' Abort on a suspended thread throws ThreadStateException in the caller, so a thread
        ''' paused at a breakpoint is resumed first. The abort then reaches PlayerProc's catch
        ''' block.
        ''' </summary>
        Private Sub StopPlaying()
            If (U.ThreadState And Threading.ThreadState.Suspended) <> 0 Then
                U.Resume()

            End If

            ' The abort is delivered as ThreadAbortException inside PlayerProc, whose handler
            ' draws the stop state and raises Stopped through the UI thread.
            U.Abort()
        End Sub

        ''' <summary>
        ''' Detaching the change handler ends the flow of NextItemCaptured events, so no further
        ''' packets are appended. The stream and CurWritePos keep the data.
        ''' </summary>
        Private Sub StopRecording()
            ScreenShooter.RemoveChangeHandler()
        End Sub

        ''' <summary>
        ''' Stops everything (play or record).
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub [Stop]()
            ' Recording is checked first. A controller that is both recording and playing only
            ' stops the recording here.
            If IsRecording Then
                StopRecording()

                IsRecording = False
                IsBrakePoint = False

                RaiseEvent Stopped()
            ElseIf IsPlaying Or IsBrakePoint Then
                ' Aborts the player thread, resuming it first if it was suspended. Rewinding
                ' afterwards makes the next Play start from the header.
                StopPlaying()

                'reset position
                MemStream.Seek(0, SeekOrigin.Begin)

                IsPlaying = False
                IsBrakePoint = False

                RaiseEvent Stopped()
            Else
                RaiseEvent Stopped()
            End If
        End Sub

#End Region

#End Region

#Region " Playing Handling "

        Public WithEvents PictureBox1 As SelfPaintedControl

        ''' <summary>
        ''' Moves the read position to the end of the recorded data so that the next Record skips
        ''' its header branch and appends packets after the existing ones.
        ''' </summary>
        Public Sub SetLast()
            MemStream.Seek(CurWritePos, SeekOrigin.Begin)
        End Sub

        ''' <summary>
        ''' Clears the breakpoints and starts an empty stream with a 2,000,000-byte initial
        ''' capacity. With Position 0, the next Record writes a fresh resolution header.
        ''' </summary>
        Public Sub ClearRecording()
            BrakePoints.Clear()
            CurWritePos = 0
            MemStream = New MemoryStream(2000000)
        End Sub


        ''' <summary>
        ''' Viewer handle from ScreenCapture.RegisterID. The value -1 means no viewer is registered,
        ''' and RefreshDestination and Play check for it.
        ''' </summary>
        Dim ID As Integer = -1

        ''' <summary>
        ''' Registers a viewer and binds it to PictureBox1's window handle. PictureBox1 must already
        ''' be set, which Play does before calling this.
        ''' </summary>
        Private Sub InitViewer()
            ID = ScreenCapture.RegisterID()
            ScreenCapture.InitForViewer(ID, PictureBox1.Handle, 0, 0, 24)
        End Sub

        ''' <summary>
        ''' Releases the viewer's buffers and registration and resets ID to -1, so a later Play
        ''' registers a new one.
        ''' </summary>
        Private Sub EndViewer()
            ScreenCapture.DestroyBuffers(ID)

            If ID <> -1 Then
                ScreenCapture.UnRegisterID(ID)
            End If

            ID = -1
        End Sub

        ''' <summary>
        ''' Commands the player thread sends to the UI thread through ExecInfo. ExecInfo's Select
        ''' handles each member except Continue.
        ''' </summary>
        Private Enum ExecInfoConstants
            SetSize
            BitBlit
            SetCursor
            MoveCursor
            Pause
            [Stop]
            [Continue]
            ExitViewer
        End Enum

        ''' <summary>
        ''' Executes some crowbar code in any foreign window, will be called 
        ''' if a new packet is to be drawn.
        ''' </summary>
        ''' <param name="Type">the content identifier of the buffer (buffer is the same for all 
        ''' representations of it)</param>
        ''' <param name="Data">the data to be drawn</param>
        ''' <param name="Rect">the rectangle, only filled in case of a rectanglebuffer</param>
        ''' <remarks></remarks>
        Private Sub ExecInfo( _
                        ByVal Type As ExecInfoConstants, _
                        ByVal Data() As Byte, _
                        ByVal Rect As Rectangle)

            ' Runs on the UI thread, always reached through PictureBox1.Invoke from PlayerProc,
            ' because it changes control sizes, scroll positions and viewer drawing tied to the
            ' control's handle.
            Select Case Type
                Case ExecInfoConstants.SetSize
                    'set the control's size to desired value...
                    PictureBox1.Size = Rect.Size
                Case ExecInfoConstants.ExitViewer
                    EndViewer()
                ' The viewer's current bitmap is kept in PausedPic so the paused frame can be
                ' shown without the viewer.
                Case ExecInfoConstants.Pause
                    'get the viewerapi to retrieve the bitmap 
                    'for the screenbuffering
                    Dim M As Bitmap
                    M = Image.FromHbitmap(ScreenCapture.GetMainBitmap(ID))

                    PausedPic = M

                    PausePlay()
                ' Same as Pause, but it also makes the breakpoint at the current position current,
                ' if one exists, so its graphics and actions become active. At the end of the data
                ' no breakpoint matches and only the picture is kept.
                Case ExecInfoConstants.Stop
                    'get the viewerapi to retrieve the bitmap
                    'for the screenbuffering
                    Dim M As Bitmap
                    M = Image.FromHbitmap(ScreenCapture.GetMainBitmap(ID))

                    If BrakePoints.Contains(MemStream.Position) Then
                        CurrentBrakePoint = DirectCast(BrakePoints(MemStream.Position), BrakePoint)
                        ' The breakpoint inherits the controller's IsRunning flag, which decides
                        ' whether its controls run actions or can be edited.
                        CurrentBrakePoint.IsRunning = IsRunning
                    End If

                    PausedPic = M

                    PausePlay()
                ' Data holds the decompressed pixel bytes of one packet and Rect its region on the
                ' recorded screen. The array is pinned because the viewer reads it through a raw
                ' pointer.
                Case ExecInfoConstants.BitBlit
                    'pin array so no gc can take place...
                    Dim H As Runtime.InteropServices.GCHandle
                    H = GCHandle.Alloc(Data, GCHandleType.Pinned)

                    ScreenCapture.SetBitsToDevice( _
                        ID, _
                        H.AddrOfPinnedObject(), _
                        0, _
                        Rect.Left, _
                        Rect.Top, _
                        Rect.Right, _
                        Rect.Bottom)

                    H.Free()
                ' A cursor packet's data is the cursor image. It is pinned for the native call in
                ' the same way as a bitmap.
                Case ExecInfoConstants.SetCursor
                    'pin array so no gc can take place...
                    Dim H As Runtime.InteropServices.GCHandle
                    H = GCHandle.Alloc(Data, GCHandleType.Pinned)

                    ScreenCapture.SetRemoteCursor(ID, H.AddrOfPinnedObject(), 0)

                    H.Free()
                ' Rect.Left and Rect.Top carry the cursor position. For these packets the width is
                ' -1 or -2, so only the location is meaningful.
                Case ExecInfoConstants.MoveCursor
                    'move cursor in viewer...
                    ScreenCapture.MoveCursor(ID, Rect.Left, Rect.Top)

                    'move scroll position...
                    Dim r As Rectangle = PictureBox1.Parent.ClientRectangle
                    ' DisplayRectangle's X and Y turn negative as the panel scrolls. Subtracting
                    ' them moves r into PictureBox coordinates, giving the visible part of the
                    ' picture.
                    Dim r2 As Rectangle = PictureBox1.Parent.DisplayRectangle
                    ' Example: client area 800x600 scrolled by 400 to the right leaves r2.X =
                    ' -400, so r.X becomes 400 and the visible band covers x = 400 to 1200.
                    r.X += 0 - r2.X
                    r.Y += 0 - r2.Y

                    ' Scrolling happens only when the cursor is within about 12 pixels of a
                    ' visible edge (5 at the top) and the view can still move that way. The r2
                    ' checks treat a view already at its left or top end as unable to scroll
                    ' further in that direction.
                    If Not ((Rect.Left >= r.Left + 12 OrElse r2.X >= -12) AndAlso _
                            (Rect.Left <= r.Right - 12 OrElse r.Right >= PictureBox1.Width) AndAlso _
                            (Rect.Top >= r.Top + 5 OrElse r2.Y >= -12) AndAlso _
                            (Rect.Top <= r.Bottom - 12 OrElse r.Bottom >= PictureBox1.Height)) Then
                        'cursor is near a boundary, so scroll
                        Dim WDiv As Integer = r.Width \ 2
                        ' The view jumps in steps of half the visible size instead of following
                        ' the cursor pixel by pixel.
                        Dim HDiv As Integer = r.Height \ 2

                        ' A zero half-size, from a panel less than 2 pixels wide or high, would
                        ' make the divisions below fail, so scrolling is skipped.
                        If WDiv > 0 AndAlso HDiv > 0 Then
                            ' Snaps the cursor position down to a multiple of the half-size.
                            ' Example: a 800x600 view with the cursor at (1250, 700) gives WDiv
                            ' 400 and HDiv 300, so the scroll position becomes (1200, 600). The
                            ' parent must be a Panel for the cast.
                            Dim LastX As Integer = (Rect.Left \ WDiv) * WDiv
                            Dim LastY As Integer = (Rect.Top \ HDiv) * HDiv

                            'update autoscroll position
                            DirectCast(PictureBox1.Parent, Panel).AutoScrollPosition = New Point(LastX, LastY)
                        End If
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Signature matching ExecInfo, so the player thread can marshal calls to it through
        ''' Control.Invoke.
        ''' </summary>
        Private Delegate Sub ExecInfoDelegate( _
                    ByVal Type As ExecInfoConstants, _
                    ByVal Data() As Byte, _
                    ByVal Rect As Rectangle)

        ''' <summary>
        ''' Snapshot of the viewer bitmap taken at the last pause or breakpoint. A new Bitmap
        ''' replaces it each time.
        ''' </summary>
        Public PausedPic As Bitmap


        ''' <summary>
        ''' The player thread, starts the thread after viewing the 
        ''' timelimit...
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub PlayerProc()
            ' The loop runs on background thread U. Every UI change goes through
            ' PictureBox1.Invoke, which blocks this thread until the UI thread has run ExecInfo.
            Try
                ' Playback always begins at the header, whatever position a previous run or
                ' recording left behind.
                MemStream.Seek(0, SeekOrigin.Begin)

                'size
                Dim InfoBuf(7) As Byte
                ' The first 8 bytes give the recorded resolution. The control is resized to it so
                ' packet rectangles map one to one onto its pixels.
                MemStream.Read(InfoBuf, 0, InfoBuf.Length)
                Dim ScreenWidth As Integer = BitConverter.ToInt32(InfoBuf, 0)
                Dim ScreenHeight As Integer = BitConverter.ToInt32(InfoBuf, 4)
                PictureBox1.Invoke( _
                New ExecInfoDelegate(AddressOf ExecInfo), _
                ExecInfoConstants.SetSize, _
                Nothing, _
                New Rectangle(New Point(), New Size(ScreenWidth, ScreenHeight)))


                ' A snapshot of the breakpoint positions taken under the lock. Breakpoints
                ' inserted or removed during this run are not seen by this loop, but ExecInfo's
                ' Stop case looks them up live.
                Dim CurBreaks As New ArrayList()


                SyncLock BrakePoints.SyncRoot
                    For Each T As Long In BrakePoints.Keys
                        CurBreaks.Add(T)
                    Next
                End SyncLock

                ' StartTicks is the time the previous packet finished. The sleep below subtracts
                ' the time spent since then, so decoding and drawing do not add up as drift.
                Dim StartTicks As Long = Now.Ticks
                Dim LastOffset As Long

                While True
                    ' CurWritePos, not the stream length, marks the end, so spare capacity or
                    ' bytes past the last packet are never read as packets.
                    If CurWritePos <= MemStream.Position Then
                        'End of Stream
                        PictureBox1.Invoke( _
                            New ExecInfoDelegate(AddressOf ExecInfo), _
                            ExecInfoConstants.ExitViewer, _
                            Nothing, _
                            Nothing)

                        DoRaiseStop()

                        Return
                    End If

                    'we are in play mode
                    Dim IsBrakePoint As Boolean

                    ' This local shadows the IsBrakePoint field. The comparison is against packet
                    ' start positions, which is where InsertBrakePoint records them when playback
                    ' is suspended.
                    IsBrakePoint = CurBreaks.Contains(MemStream.Position)


                    ' The flags are copied under the lock so the rest of the iteration works on
                    ' one consistent set, even if the UI thread changes them meanwhile.
                    Dim PauseOnNext As Boolean, PlaySlow As Boolean, PlayFast As Boolean
                    SyncLock InterInfo
                        PauseOnNext = InterInfo.PauseOnNext
                        PlaySlow = InterInfo.PlaySlow
                        PlayFast = InterInfo.PlayFast
                    End SyncLock

                    ' PauseOnNext is never cleared here. Play resets it before resuming, otherwise
                    ' the thread would suspend again at the next packet.
                    If PauseOnNext Then
                        'we have to update our pictureBox to the current position
                        PictureBox1.Invoke( _
                            New ExecInfoDelegate(AddressOf ExecInfo), _
                            ExecInfoConstants.Pause, _
                            Nothing, _
                            Nothing)
                    End If


                    If IsBrakePoint Then
                        'we have to update our pictureBox to the current position
                        PictureBox1.Invoke( _
                            New ExecInfoDelegate(AddressOf ExecInfo), _
                            ExecInfoConstants.Stop, _
                            Nothing, _
                            Nothing)
                    End If

                    ' The thread suspends itself after the UI has shown the frame. Play resumes it
                    ' from exactly this point, and StopPlaying resumes and aborts it.
                    If IsBrakePoint Or PauseOnNext Then
                        'Yes, its one
                        U.Suspend()
                    End If

                    'read infobuffer
                    Dim IBuf(31) As Byte
                    ' Reads one 32-byte packet header as written by OnNextScreen.
                    MemStream.Read(IBuf, 0, 32)

                    'extract information
                    Dim x As Integer, y As Integer, Width As Integer, Height As Integer
                    Dim length As Integer, Compressed As Integer
                    Dim Offset As Long
                    ' x, y, width and height come first. For cursor packets the width is -1 (new
                    ' image) or -2 (move only).
                    x = BitConverter.ToInt32(IBuf, 0)
                    y = BitConverter.ToInt32(IBuf, 4)
                    Width = BitConverter.ToInt32(IBuf, 8)
                    Height = BitConverter.ToInt32(IBuf, 12)
                    ' A header that is all zeros ends playback like a breakpoint stop, keeping the
                    ' last frame, instead of exiting the viewer.
                    If x = 0 AndAlso y = 0 AndAlso Width = 0 AndAlso Height = 0 Then
                        PictureBox1.Invoke( _
                            New ExecInfoDelegate(AddressOf ExecInfo), _
                            ExecInfoConstants.Stop, _
                            Nothing, _
                            Nothing)

                        DoRaiseStop()

                        Exit Sub
                    End If

                    ' The uncompressed length, the stored size and the Int64 time offset follow at
                    ' bytes 16, 20 and 24.
                    length = BitConverter.ToInt32(IBuf, 16)
                    Compressed = BitConverter.ToInt32(IBuf, 20)
                    Offset = BitConverter.ToInt64(IBuf, 24)

                    ' Rejects headers that cannot belong to this recording: negative lengths, data
                    ' running past the stream, or a picture rectangle outside the recorded screen.
                    ' Cursor packets with negative widths skip the bounds test.
                    If length < 0 OrElse Compressed < 0 OrElse _
                       Compressed > MemStream.Length - MemStream.Position OrElse _
                       (Width > -1 AndAlso Not IsInsideScreen(x, y, Width, Height, ScreenWidth, ScreenHeight)) Then
                        'packet does not fit the recording
                        PictureBox1.Invoke( _
                            New ExecInfoDelegate(AddressOf ExecInfo), _
                            ExecInfoConstants.ExitViewer, _
                            Nothing, _
                            Nothing)

                        DoRaiseStop()

                        Return
                    End If


                    'get the data out of our stream
                    Dim B(Compressed - 1) As Byte
                    ' Reads exactly the stored size. The check above made sure that many bytes
                    ' remain in the stream.
                    MemStream.Read(B, 0, Compressed)

                    ' B is expected to come back holding the decompressed bytes, length long,
                    ' since it is passed on as pixel or cursor data.
                    Compression.DecompressByteArray(B, length)

                    Dim Rect As New Rectangle(x, y, Width, Height)
                    'wait for the time to elapse

                    If Not PlayFast Then
                        ' The wait is the gap between the two capture offsets. PlayFast skips the
                        ' wait entirely, drawing packets as fast as decoding allows.
                        Dim Delay As Long = Offset - LastOffset
                        ' Slow play stretches each gap to four times its length: a 250 ms gap
                        ' becomes 1000 ms.
                        If PlaySlow Then
                            Delay *= 4
                        End If
                        ' Example: a 300 ms gap with 50 ms already spent since the last packet
                        ' sleeps 249 ms (250 minus the 1 below). After a suspension, the elapsed
                        ' time includes the pause, so the first packet after it is drawn at once.
                        Delay -= (Now.Ticks - StartTicks) \ TimeSpan.TicksPerMillisecond
                        If Delay > 0 Then
                            Threading.Thread.Sleep(CInt(Delay) - 1)
                        End If
                    End If


                    ' Width 0 or more is picture data. -1 carries a new cursor image, which is
                    ' then placed at the packet's position. -2 only moves the cursor. Other
                    ' negative widths draw nothing.
                    If Rect.Width > -1 Then
                        PictureBox1.Invoke( _
                            New ExecInfoDelegate(AddressOf ExecInfo), _
                            ExecInfoConstants.BitBlit, _
                            B, _
                            Rect)

                    ElseIf Rect.Width = -1 Then
                        'change cursor...
                        PictureBox1.Invoke( _
                            New ExecInfoDelegate(AddressOf ExecInfo), _
                            ExecInfoConstants.SetCursor, _
                            B, _
                            Nothing)

                        PictureBox1.Invoke( _
                            New ExecInfoDelegate(AddressOf ExecInfo), _
                            ExecInfoConstants.MoveCursor, _
                            Nothing, _
                            Rect)

                    ElseIf Rect.Width = -2 Then
                        'moving cursor...
                        PictureBox1.Invoke( _
                            New ExecInfoDelegate(AddressOf ExecInfo), _
                            ExecInfoConstants.MoveCursor, _
                            Nothing, _
                            Rect)
                    End If

                    ' Remembering the offset and the finish time makes the next wait relative to
                    ' this packet, not to the start of the recording.
                    LastOffset = Offset

                    StartTicks = Now.Ticks
                End While
            Catch ex As Threading.ThreadAbortException
                ' Reached when StopPlaying aborts the thread. The last frame is kept and Stopped
                ' is raised on the UI thread.
                PictureBox1.Invoke( _
                    New ExecInfoDelegate(AddressOf ExecInfo), _
                    ExecInfoConstants.Stop, _
                    Nothing, _
                    Nothing)

                DoRaiseStop()
            End Try
        End Sub

        ''' <summary>
        ''' Stopped is raised through Invoke so that subscribers always run on the UI thread, even
        ''' though playback ends on the player thread.
        ''' </summary>
        Private Sub DoRaiseStop()
            PictureBox1.Invoke(New MethodInvoker(AddressOf OnDoRaiseStop))
        End Sub

        ''' <summary>
        ''' Checks that a packet rectangle lies fully inside the recorded resolution. Zero sizes are
        ''' allowed.
        ''' </summary>
        Private Shared Function IsInsideScreen( _
                        ByVal x As Integer, _
                        ByVal y As Integer, _
                        ByVal Width As Integer, _
                        ByVal Height As Integer, _
                        ByVal ScreenWidth As Integer, _
                        ByVal ScreenHeight As Integer) As Boolean
            ' The sums are computed as Long so that huge values in a damaged header cannot wrap
            ' around. Example: x = 2,000,000,000 with width 500,000,000 overflows Int32 but
            ' compares correctly as Long.
            Return x >= 0 AndAlso y >= 0 AndAlso Width >= 0 AndAlso Height >= 0 AndAlso _
                CLng(x) + Width <= ScreenWidth AndAlso _
                CLng(y) + Height <= ScreenHeight
        End Function

        ''' <summary>
        ''' Clears the play flags before raising Stopped, so handlers see the controller as stopped.
        ''' </summary>
        Private Sub OnDoRaiseStop()
            IsPlaying = False
            IsBrakePoint = False

            RaiseEvent Stopped()
        End Sub


        ''' <summary>
        ''' Write-only, because only the player thread consumes the value. It takes effect from the
        ''' next packet's wait.
        ''' </summary>
        Public WriteOnly Property PlayFast() As Boolean
            Set(ByVal value As Boolean)
                SyncLock InterInfo
                    InterInfo.PlayFast = value
                End SyncLock
            End Set
        End Property

        ''' <summary>
        ''' Quadruples each wait from the next packet on. PlayFast takes precedence when both are
        ''' set, since the wait is skipped altogether.
        ''' </summary>
        Public WriteOnly Property PlaySlow() As Boolean
            Set(ByVal value As Boolean)
                SyncLock InterInfo
                    InterInfo.PlaySlow = value
                End SyncLock
            End Set
        End Property

        Public Event Stopped()

        ''' <summary>
        ''' Edit or run mode for breakpoints. It is copied to a breakpoint when it becomes current,
        ''' and changing it later does not update that breakpoint.
        ''' </summary>
        Public IsRunning As Boolean

        ''' <summary>
        ''' Plays a video to this control.
        ''' </summary>
        ''' <param name="Destination">the destination control</param>
        ''' <remarks></remarks>
        Public Sub Play(ByVal Destination As SelfPaintedControl)
            ' The destination is stored even for an empty recording, so later viewer calls and the
            ' Paint handler use this control.
            PictureBox1 = Destination

            ' With no bytes at all there is nothing to play, and no event is raised.
            If MemStream.Length = 0 Then
                'leer...
                Return
            End If

            ' Clears a pending pause so that a resumed or new run does not stop again at once.
            InterInfo.PauseOnNext = False

            ' First run of the thread created with the controller: the viewer is registered, then
            ' the thread starts.
            If (U.ThreadState And Threading.ThreadState.Unstarted) <> 0 Then
                InitViewer()

                'we are not started yet...
                U.Start()

                'reset brakepoint status
                CurrentBrakePoint = Nothing

                RaiseEvent Playing()

                IsPlaying = True
            ElseIf (U.ThreadState And Threading.ThreadState.Suspended) <> 0 Then
                ' Resuming from a pause or breakpoint. The current breakpoint is dropped, which
                ' also detaches its forwarded events.
                IsBrakePoint = False

                'set new...
                CurrentBrakePoint = Nothing


                U.Resume()

                RaiseEvent Playing()

                IsPlaying = True
            ElseIf (U.ThreadState And Threading.ThreadState.Stopped) <> 0 OrElse (U.ThreadState And Threading.ThreadState.Aborted) <> 0 Then
                'recreate thread incase we called abort on it...

                'reset..
                CurrentBrakePoint = Nothing

                ' A thread cannot be restarted once it has ended or been aborted, so a new one is
                ' created with the same settings as in New.
                U = New Threading.Thread(AddressOf PlayerProc)
                U.IsBackground = True
                U.Name = "PlayerProc"

                ' Any viewer left from the previous run is released before a new one is
                ' registered.
                If ID <> -1 Then
                    EndViewer()
                End If

                InitViewer()

                'we are stopped or aborted
                U.Start()

                RaiseEvent Playing()

                IsPlaying = True
            End If
        End Sub

        ''' <summary>
        ''' Paint event for the destination to clear it... in edit mode this always is self
        ''' painted.
        ''' </summary>
        ''' <param name="s"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub RefreshDestination(ByVal s As Object, ByVal e As PaintEventArgs) Handles PictureBox1.Paint
            ' Only refreshes while a viewer is registered. Before the first Play and after
            ' EndViewer, ID is -1 and painting is left to the control.
            If ID <> -1 Then
                ScreenCapture.RefreshRegion(ID, New Rectangle())
            End If
        End Sub

#End Region

#Region " Brakepoint controls "

#Region " Accessable events "

        ''' <summary>
        ''' Declared but not raised anywhere in the code shown here.
        ''' </summary>
        Public Event SetAssistantText(ByVal Text As String)

        ''' <summary>
        ''' Forwarded from the current breakpoint. Cont is ByRef, so a handler supplies the control
        ''' by assigning it, and the value flows back through FindControl.
        ''' </summary>
        Public Event GetControl(ByRef Cont As Control, ByVal Name As String)

        Public Event ChangeUnit(ByVal UnitString As String)

        Public Event ShowBalloon(ByVal G As BrakePoint.GraphicItem, ByVal Text As String)

        Public Event ContinueVideo()


        ''' <summary>
        ''' These handlers forward the current breakpoint's events to the controller's subscribers.
        ''' Because CurrentBrakePoint is WithEvents, they follow whichever breakpoint it holds.
        ''' </summary>
        Private Sub CurrentBrakePoint_SelectionChanged() Handles CurrentBrakePoint.SelectionChanged
            RaiseEvent SelectionChanged()
        End Sub

        Private Sub CurrentBrakePoint_ChangeUnit(ByVal UnitString As String) Handles CurrentBrakePoint.ChangeUnit
            RaiseEvent ChangeUnit(UnitString)
        End Sub

        Private Sub CurrentBrakePoint_ContinueVideo() Handles CurrentBrakePoint.ContinueVideo
            RaiseEvent ContinueVideo()
        End Sub

        Private Sub CurrentBrakePoint_ShowBalloon(ByVal G As BrakePoint.GraphicItem, ByVal Text As String) Handles CurrentBrakePoint.ShowBalloon
            RaiseEvent ShowBalloon(G, Text)
        End Sub

        Private Sub CurrentBrakePoint_GetControl(ByRef cont As Control, ByVal Name As String) Handles CurrentBrakePoint.GetControl
            RaiseEvent GetControl(cont, Name)
        End Sub

#End Region

#Region " Member Items "

        ''' <summary>
        ''' Lock target and flag holder at once. Each reader and writer uses SyncLock on the
        ''' instance, except Play, which clears PauseOnNext directly.
        ''' </summary>
        Private Class InterThreadInfo
            Public PauseOnNext As Boolean
            Public PlaySlow As Boolean
            Public PlayFast As Boolean
        End Class

        ''' <summary>
        ''' Created together with the controller but started only by Play. Play replaces it once it
        ''' has stopped or been aborted.
        ''' </summary>
        Private U As Threading.Thread = New Threading.Thread( _
                            AddressOf PlayerProc)

#End Region

#Region " Functions "

        ''' <summary>
        ''' Initializes the instance.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ' A background thread does not keep the process alive, so an unfinished playback does
            ' not block shutdown.
            U.Name = "PlayerProc"
            U.IsBackground = True
            ForeColor = Color.Black
            BackColor = Color.White
            ' The same 2,000,000-byte initial capacity as ClearRecording. Position starts at 0, so
            ' the first Record writes the header.
            MemStream = New MemoryStream(2000000)
        End Sub

#End Region

#Region " Brakepoint items "

        Public Event SelectionChanged()

        ''' <summary>
        ''' Overlay shown when playback stops at a position: graphic items that are drawn, or hosted
        ''' as real controls, over the video. In run mode these items trigger actions, and in edit
        ''' mode they can be selected and deleted.
        ''' </summary>
        Public NotInheritable Class BrakePoint

            Public Delegate Sub ContinueVideoEventHandler()
            Public Event ContinueVideo As ContinueVideoEventHandler

            Public Delegate Sub ChangeUnitEventHandler(ByVal UnitString As String)
            Public Event ChangeUnit As ChangeUnitEventHandler

            ''' <summary>
            ''' The item chosen by SelectPoint in edit mode. DeletePoint and SelectPoint clear it
            ''' when nothing is hit.
            ''' </summary>
            Public CurrentSelection As BrakePoint.GraphicItem

            ''' <summary>
            ''' Both are fired only when <see cref="IsRunning"/> is False.
            ''' </summary>
            ''' <remarks></remarks>
            Public Event SelectionChanged()
            ''' <param name="cont"></param>
            ''' <param name="Name">the name of the control (the textelementvalue, the fieldname of the questions)</param>
            ''' <remarks></remarks>
            Public Delegate Sub GetControlEventHandler(ByRef cont As Control, ByVal Name As String)
            Public Event GetControl As GetControlEventHandler

            ''' <summary>
            ''' Decides the mode for DoPaint smoothing, SelectPoint and the hosted controls' Click,
            ''' Enter and Leave handlers.
            ''' </summary>
            Public IsRunning As Boolean

            Public ScreenData() As Byte

            Public Delegate Sub ShowBalloonEventHandler(ByVal G As GraphicItem, ByVal Text As String)
            Public Event ShowBalloon As ShowBalloonEventHandler

#Region " Fullscreen-Image "

            ''' <summary>
            ''' Runs one action. Plain actions raise an event or show a message. A Control action
            ''' works through its ControlItems in order, checking a control's state and running the
            ''' true or false action of each.
            ''' </summary>
            Friend Sub PerformAction(ByVal GI As BrakePoint.GraphicItem, ByVal Ac As GraphicItem.Action)
                ' SetWizardText and ShowBalloon both raise ShowBalloon with the same text, so
                ' listeners cannot tell them apart by the event alone.
                Select Case Ac.ActionType
                    Case GraphicItem.Action.ActionTypeEnum.ContinueVideo
                        RaiseEvent ContinueVideo()
                    Case GraphicItem.Action.ActionTypeEnum.SetUnit
                        RaiseEvent ChangeUnit(Ac.UnitToGoTo)
                    Case GraphicItem.Action.ActionTypeEnum.SetWizardText
                        RaiseEvent ShowBalloon(GI, Ac.WizardOrBalloonOrMessageText)
                    Case GraphicItem.Action.ActionTypeEnum.ShowBalloon
                        RaiseEvent ShowBalloon(GI, Ac.WizardOrBalloonOrMessageText)
                    Case GraphicItem.Action.ActionTypeEnum.ShowMessage
                        MsgBox(Ac.WizardOrBalloonOrMessageText, MsgBoxStyle.Information, "")
                    Case GraphicItem.Action.ActionTypeEnum.Control
                        ' The items are tested in order. An unresolvable control ends the whole
                        ' chain, and so do CancelControl and any action that was performed.
                        For Each C As GraphicItem.Action.ControlItem In Ac.ControlStructures
                            'find the control and get the string
                            Dim cont As Control = FindControl(C.ObjectToCheck)
                            ' FindControl gets the control through the GetControl event. Without a
                            ' handler that assigns it, the result is Nothing and evaluation stops
                            ' here.
                            If cont Is Nothing Then
                                Exit For
                            End If

                            Dim GT As GraphicItem.DrawType
                            ' The control type is taken from the text between the first "(" and
                            ' the first ",". Example: "Answer(CheckBox,1)" splits to
                            ' "Answer(CheckBox", then "CheckBox". Enum.Parse throws for a name
                            ' that is not a DrawType member.
                            GT = CType(System.Enum.Parse(GT.GetType(), Split(Split(C.ObjectToCheck, ",")(0), "(")(1)), GraphicItem.DrawType)

                            Dim cA As GraphicItem.Action
                            Select Case GT

                                Case GraphicItem.DrawType.TextBox
                                    ' Text boxes compare the control's text with ValueToCheck:
                                    ' exact match, VB Like pattern, or inequality.
                                    Select Case C.Operator
                                        Case GraphicItem.Action.ControlItem.OperatorConstants.Equals
                                            If cont.Text = C.ValueToCheck Then
                                                cA = C.TrueAction
                                            Else
                                                cA = C.FalseAction
                                            End If

                                        Case GraphicItem.Action.ControlItem.OperatorConstants.EqualsMoreless
                                            ' Like uses VB pattern rules, so ValueToCheck may hold
                                            ' wildcards such as * and ?. Example: text "Hello"
                                            ' matches "H*".
                                            If cont.Text Like C.ValueToCheck Then
                                                cA = C.TrueAction
                                            Else
                                                cA = C.FalseAction
                                            End If

                                        Case GraphicItem.Action.ControlItem.OperatorConstants.InEqual
                                            If cont.Text <> C.ValueToCheck Then
                                                cA = C.TrueAction
                                            Else
                                                cA = C.FalseAction
                                            End If

                                    End Select
                                Case GraphicItem.DrawType.CheckBox
                                    Select Case C.Operator
                                        Case GraphicItem.Action.ControlItem.OperatorConstants.Equals
                                            ' For check boxes, Equals yields the true action when
                                            ' the checked state agrees with whether ValueToCheck
                                            ' equals the literal "Angehakt": checked with that
                                            ' value, or unchecked with any other. Every mixed case
                                            ' gives the false action.
                                            If CType(cont, CheckBox).Checked AndAlso C.ValueToCheck = "Angehakt" Then
                                                cA = C.TrueAction
                                            ElseIf CType(cont, CheckBox).Checked OrElse C.ValueToCheck = "Angehakt" Then
                                                cA = C.FalseAction
                                            Else
                                                cA = C.TrueAction
                                            End If
                                        Case GraphicItem.Action.ControlItem.OperatorConstants.EqualsMoreless
                                            ' EqualsMoreless behaves exactly like Equals for check
                                            ' boxes, since a checked state has no pattern form.
                                            If CType(cont, CheckBox).Checked AndAlso C.ValueToCheck = "Angehakt" Then
                                                cA = C.TrueAction
                                            ElseIf CType(cont, CheckBox).Checked OrElse C.ValueToCheck = "Angehakt" Then
                                                cA = C.FalseAction
                                            Else
                                                cA = C.TrueAction
                                            End If
                                        Case GraphicItem.Action.ControlItem.OperatorConstants.InEqual
                                            ' InEqual turns the test around: the true action comes
                                            ' when checked with a value other than "Angehakt", or
                                            ' unchecked with exactly that value.
                                            If CType(cont, CheckBox).Checked AndAlso C.ValueToCheck <> "Angehakt" Then
                                                cA = C.TrueAction
                                            ElseIf CType(cont, CheckBox).Checked OrElse C.ValueToCheck <> "Angehakt" Then
                                                cA = C.FalseAction
                                            Else
                                                cA = C.TrueAction
                                            End If

                                    End Select
                                Case GraphicItem.DrawType.RadioButton
                                    Select Case C.Operator
                                        Case GraphicItem.Action.ControlItem.OperatorConstants.Equals
                                            ' Radio buttons follow the same rules as check boxes,
                                            ' with the literal "Aktiviert" in place of "Angehakt".
                                            If CType(cont, RadioButton).Checked AndAlso C.ValueToCheck = "Aktiviert" Then
                                                cA = C.TrueAction
                                            ElseIf CType(cont, RadioButton).Checked OrElse C.ValueToCheck = "Aktiviert" Then
                                                cA = C.FalseAction
                                            Else
                                                cA = C.TrueAction
                                            End If
                                        Case GraphicItem.Action.ControlItem.OperatorConstants.EqualsMoreless
                                            If CType(cont, RadioButton).Checked AndAlso C.ValueToCheck = "Aktiviert" Then
                                                cA = C.TrueAction
                                            ElseIf CType(cont, RadioButton).Checked OrElse C.ValueToCheck = "Aktiviert" Then
                                                cA = C.FalseAction
                                            Else
                                                cA = C.TrueAction
                                            End If
                                        Case GraphicItem.Action.ControlItem.OperatorConstants.InEqual
                                            If CType(cont, RadioButton).Checked AndAlso C.ValueToCheck <> "Aktiviert" Then
                                                cA = C.TrueAction
                                            ElseIf CType(cont, RadioButton).Checked OrElse C.ValueToCheck <> "Aktiviert" Then
                                                cA = C.FalseAction
                                            Else
                                                cA = C.TrueAction
                                            End If
                                    End Select
                            End Select
                            ' ContinueControl and Control do nothing and move on to the next
                            ' ControlItem. Every other action type is run through PerformAction,
                            ' and then the chain ends.
                            If Not cA Is Nothing Then
                                Select Case cA.ActionType
                                    ' CancelControl stops the chain without running anything.
                                    Case GraphicItem.Action.ActionTypeEnum.CancelControl
                                        Exit For
                                    Case GraphicItem.Action.ActionTypeEnum.ContinueControl
                                        'weiter machen nach dieser Reihe (keine Aktion)
                                    Case GraphicItem.Action.ActionTypeEnum.ContinueVideo
                                        'wie oben aber weiteraktiviert
                                        PerformAction(GI, cA)
                                        Exit For
                                    Case GraphicItem.Action.ActionTypeEnum.Control
                                        'weiter verschachteln
                                    Case GraphicItem.Action.ActionTypeEnum.SetUnit
                                        PerformAction(GI, cA)
                                        Exit For
                                    Case GraphicItem.Action.ActionTypeEnum.SetWizardText
                                        PerformAction(GI, cA)
                                        Exit For
                                    Case GraphicItem.Action.ActionTypeEnum.ShowBalloon
                                        PerformAction(GI, cA)
                                        Exit For
                                    Case GraphicItem.Action.ActionTypeEnum.ShowMessage
                                        PerformAction(GI, cA)
                                        Exit For
                                End Select
                            End If
                        Next
                End Select
            End Sub

            ''' <summary>
            ''' gets a control by namestring
            ''' </summary>
            ''' <param name="ToCheck">the name of the control</param>
            ''' <returns>the control or null</returns>
            ''' <remarks></remarks>
            Private Function FindControl(ByVal ToCheck As String) As Control
                ' The control is filled in by a GetControl handler through the ByRef argument.
                ' When no handler sets it, the result is Nothing.
                Dim cont As Control
                RaiseEvent GetControl(cont, ToCheck)
                Return cont
            End Function

            ''' <summary>
            ''' Draws all items.
            ''' </summary>
            ''' <param name="G">graphics context, basically smooting mode will be set... </param>
            ''' <param name="Control">a control with which client area all coords will be mapped</param>
            ''' <remarks></remarks>
            Public Sub DoPaint(ByVal G As Graphics, ByVal Control As Control)
                'all items with code and code..

                If IsRunning Then
                    ' Antialiasing in run mode, faster drawing while editing.
                    G.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                Else
                    G.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                End If
                Dim cont As Control
                ' Items are visited in key order, which is insertion order, so later items are
                ' drawn over earlier ones.
                For Each GI As BrakePoint.GraphicItem In GraphicItems.Values
                    'first draw itself and then the bounding rect
                    Select Case GI.GraphType
                        Case BrakePoint.GraphicItem.DrawType.Button
                            ' A hosted control is reused when one of the right type sits at
                            ' exactly the item's bounds. Only its text and font are refreshed,
                            ' which keeps user input such as a typed text or a checked state from
                            ' being lost on every repaint.
                            For Each cont In Control.Controls
                                If cont.Left = GI.Rect.Left AndAlso _
                                cont.Top = GI.Rect.Top AndAlso _
                                cont.Width = GI.Rect.Width AndAlso _
                                cont.Height = GI.Rect.Height AndAlso _
                                TypeOf cont Is VidButton Then
                                    cont.Text = GI.Text
                                    cont.Font = GI.Font
                                    ' Skips the creation code below and goes straight to the
                                    ' selection outline for this item.
                                    GoTo DrawSelection
                                End If
                            Next
                            ' A new control is named after the item's key in GraphicItems, so the
                            ' item must already be in the list. The removal pass at the end relies
                            ' on that name.
                            Dim btn As New VidButton(GI, Me)
                            btn.Left = GI.Rect.Left
                            btn.Top = GI.Rect.Top
                            btn.Width = GI.Rect.Width
                            btn.Height = GI.Rect.Height
                            btn.Text = GI.Text
                            btn.Font = GI.Font
                            btn.BackColor = SystemColors.Control
                            btn.ForeColor = SystemColors.ControlText
                            Control.Controls.Add(btn)
                        Case BrakePoint.GraphicItem.DrawType.CheckBox
                            For Each cont In Control.Controls
                                If cont.Left = GI.Rect.Left AndAlso _
                                cont.Top = GI.Rect.Top AndAlso _
                                cont.Width = GI.Rect.Width AndAlso _
                                cont.Height = GI.Rect.Height AndAlso _
                                TypeOf cont Is VidCheckBox Then
                                    cont.Text = GI.Text
                                    cont.Font = GI.Font
                                    GoTo DrawSelection
                                End If
                            Next
                            Dim chk As New VidCheckBox(GI, Me)
                            chk.Left = GI.Rect.Left
                            chk.Top = GI.Rect.Top
                            chk.Width = GI.Rect.Width
                            chk.Height = GI.Rect.Height
                            chk.Text = GI.Text
                            chk.Font = GI.Font
                            chk.BackColor = SystemColors.Control
                            chk.ForeColor = SystemColors.ControlText
                            Control.Controls.Add(chk)
                        Case BrakePoint.GraphicItem.DrawType.Ellipse
                            ' Fill alpha 150 of 255 keeps the video visible through the shape. The
                            ' outline uses the item's own colour and line width.
                            Using Br As New SolidBrush(Color.FromArgb(150, GI.BackColor)), Pn As New Pen(GI.ForeColor, CSng(GI.LineWidth))
                                G.FillEllipse(Br, GI.Rect)
                                G.DrawEllipse(Pn, GI.Rect)
                            End Using
                        Case BrakePoint.GraphicItem.DrawType.Line
                            Using Pn As New Pen(GI.ForeColor, CSng(GI.LineWidth))
                                ' Lines keep their direction in Rect: Left/Top is the start and
                                ' Right/Bottom the end. This is why AddGraphicItem does not
                                ' normalize them.
                                G.DrawLine(Pn, GI.Rect.Left, GI.Rect.Top, GI.Rect.Right, GI.Rect.Bottom)
                            End Using
                        Case BrakePoint.GraphicItem.DrawType.RadioButton
                            For Each cont In Control.Controls
                                If cont.Left = GI.Rect.Left AndAlso _
                                cont.Top = GI.Rect.Top AndAlso _
                                cont.Width = GI.Rect.Width AndAlso _
                                cont.Height = GI.Rect.Height AndAlso _
                                TypeOf cont Is VidRadioButton Then
                                    cont.Text = GI.Text
                                    cont.Font = GI.Font
                                    GoTo DrawSelection
                                End If
                            Next
                            Dim rbtn As New VidRadioButton(GI, Me)
                            rbtn.Left = GI.Rect.Left
                            rbtn.Top = GI.Rect.Top
                            rbtn.Width = GI.Rect.Width
                            rbtn.Height = GI.Rect.Height
                            rbtn.Text = GI.Text
                            rbtn.Font = GI.Font
                            rbtn.BackColor = SystemColors.Control
                            rbtn.ForeColor = SystemColors.ControlText
                            Control.Controls.Add(rbtn)
                        Case BrakePoint.GraphicItem.DrawType.Rectangle
                            Using Br As New SolidBrush(Color.FromArgb(150, GI.BackColor)), Pn As New Pen(GI.ForeColor, CSng(GI.LineWidth))
                                G.FillRectangle(Br, GI.Rect)
                                G.DrawRectangle(Pn, GI.Rect)
                            End Using
                        Case BrakePoint.GraphicItem.DrawType.ClickArea
                            ' Click areas are drawn as a fixed translucent blue box, whatever the
                            ' item's colours.
                            Using Br As New SolidBrush(Color.FromArgb(70, Color.Blue)), Pn As New Pen(Color.FromArgb(120, Color.DarkBlue))
                                G.FillRectangle(Br, GI.Rect)
                                G.DrawRectangle(Pn, GI.Rect)
                            End Using
                        Case BrakePoint.GraphicItem.DrawType.Text
                            Using Br As New SolidBrush(GI.ForeColor)
                                G.DrawString(GI.Text, GI.Font, Br, New RectangleF(GI.Rect.Left, GI.Rect.Top, GI.Rect.Width, GI.Rect.Height))
                            End Using
                        Case BrakePoint.GraphicItem.DrawType.TextBox
                            For Each cont In Control.Controls
                                If cont.Left = GI.Rect.Left AndAlso _
                                cont.Top = GI.Rect.Top AndAlso _
                                cont.Width = GI.Rect.Width AndAlso _
                                cont.Height = GI.Rect.Height AndAlso _
                                TypeOf cont Is VidTextBox Then
                                    cont.Text = GI.Text
                                    cont.Font = GI.Font
                                    GoTo DrawSelection
                                End If
                            Next
                            Dim Txt As New VidTextBox(GI, Me)
                            Txt.Left = GI.Rect.Left
                            Txt.Top = GI.Rect.Top
                            Txt.Width = GI.Rect.Width
                            Txt.Height = GI.Rect.Height
                            Txt.Text = GI.Text
                            Txt.Font = GI.Font
                            Txt.BackColor = SystemColors.Window
                            Txt.ForeColor = SystemColors.WindowText
                            Control.Controls.Add(Txt)
                    End Select
' Both the reuse path (through GoTo) and the drawing path end here, so selected items of every
' type get the outline.
DrawSelection:
                    If GI.IsSelected Then
                        'draw selection
                        Dim p As New Pen(Color.Red, 1)
                        p.DashStyle = Drawing2D.DashStyle.Dot

                        Dim Rec As Rectangle = GI.Rect

                        ' A line's rectangle may have a negative width or height, and is
                        ' normalized only to draw the outline.
                        If GI.GraphType = GraphicItem.DrawType.Line Then
                            Rec = GetCorrectRect(Rec)
                        End If

                        ' The dotted outline sits one pixel outside the item on every side, so it
                        ' does not cover the item's own border.
                        G.DrawRectangle(p, New Rectangle(Rec.Left - 1, Rec.Top - 1, Rec.Width + 2, Rec.Height + 2))
                        p.Dispose()
                    End If
                Next

                ' Removes hosted controls whose item has been deleted. Every child of Control must
                ' have a name that parses as an integer, since each one is looked up as a key.
                Dim RemoveList As New ArrayList()
                For Each btn As Control In Control.Controls
                    ' Items are collected first and removed in a second loop, because removing
                    ' while iterating Controls would change the collection being enumerated.
                    If Not GraphicItems.Contains(Integer.Parse(btn.Name, NumberFormatInfo.InvariantInfo)) Then
                        'its no actual item which we are in, so remove it...
                        RemoveList.Add(btn)
                    End If
                Next

                For Each btn As Control In RemoveList
                    Control.Controls.Remove(btn)
                Next
            End Sub

            ''' <summary>
            ''' Uses the same nearest-item search as SelectPoint but deletes the winner. Every
            ''' item's selection is cleared along the way, and so is CurrentSelection.
            ''' </summary>
            Public Sub DeletePoint(ByVal X As Integer, ByVal Y As Integer)
                Dim p As New Point(X, Y)
                ' A 10x10 box centred on the click. Only items whose normalized rectangle touches
                ' it are candidates.
                Dim r As New Rectangle(X - 5, Y - 5, 10, 10)
                Dim BestDistance As New Point()
                BestDistance.X = -1
                Dim BestGraphitem As BrakePoint.GraphicItem
                For Each GI As BrakePoint.GraphicItem In GraphicItems.Values
                    GI.IsSelected = False
                    Dim Rec As Rectangle = GetCorrectRect(GI.Rect)
                    ' Normalizing first lets lines with negative width or height be hit-tested
                    ' like any other rectangle.
                    If Rec.IntersectsWith(r) Then
                        Dim Point As New Point(Rec.Left + Rec.Width \ 2, Rec.Top + Rec.Height \ 2)
                        'find minimum distance, but only return something
                        'if it fits, so distance x < 5 AND  distance y < 5
                        If BestDistance.X = -1 Then
                            BestDistance = GetDistance(Point, p)
                            BestGraphitem = GI
                        Else
                            Dim Distance As Point = GetDistance(Point, p)
                            ' A candidate replaces the best only when it is as close or closer on
                            ' both axes. Example: with the best at distance (3, 8), a candidate at
                            ' (2, 9) does not replace it, though one at (3, 8) does, so the later
                            ' of equal items wins.
                            If Distance.X <= BestDistance.X AndAlso _
                            Distance.Y <= BestDistance.Y Then
                                BestDistance = Distance
                                BestGraphitem = GI
                            End If
                        End If
                    End If
                Next
                If Not BestGraphitem Is Nothing Then
                    ' Removal is by value position. The key counter is not reduced, so later items
                    ' still get new keys.
                    GraphicItems.RemoveAt(GraphicItems.IndexOfValue(BestGraphitem))
                End If

                CurrentSelection = Nothing

                RaiseEvent SelectionChanged()
            End Sub

            ''' <summary>
            ''' Finds the item nearest the point. In run mode it fires a click area's action. In
            ''' edit mode it selects the item and raises SelectionChanged.
            ''' </summary>
            Public Sub SelectPoint(ByVal X As Integer, ByVal Y As Integer)
                'search the nearest graphicitem
                'we check for the nearest point in the reactangle
                'and which is the nearest rectangle

                Dim p As New Point(X, Y)
                ' X and Y are in the overlay's coordinates. The hosted controls add their own Left
                ' and Top before calling here.
                Dim r As New Rectangle(X - 5, Y - 5, 10, 10)
                Dim BestDistance As New Point()
                BestDistance.X = -1
                Dim BestGraphitem As BrakePoint.GraphicItem
                For Each GI As BrakePoint.GraphicItem In GraphicItems.Values
                    GI.IsSelected = False
                    Dim Rec As Rectangle = GetCorrectRect(GI.Rect)
                    If Rec.IntersectsWith(r) Then
                        ' Distance is measured from the point to the centre of the rectangle,
                        ' using integer halves.
                        Dim Point As New Point(Rec.Left + Rec.Width \ 2, Rec.Top + Rec.Height \ 2)
                        'find minimum distance, but only return something
                        'if it fits, so distance x < 5 AND  distance y < 5
                        If BestDistance.X = -1 Then
                            BestDistance = GetDistance(Point, p)
                            BestGraphitem = GI
                        Else
                            Dim Distance As Point = GetDistance(Point, p)
                            If Distance.X <= BestDistance.X AndAlso _
                            Distance.Y <= BestDistance.Y Then
                                BestDistance = Distance
                                BestGraphitem = GI
                            End If
                        End If
                    End If
                Next

                ' Only click areas react to a click in run mode. Buttons and other controls run
                ' their ClickEvent through their own Click handlers.
                If IsRunning AndAlso Not BestGraphitem Is Nothing AndAlso BestGraphitem.GraphType = GraphicItem.DrawType.ClickArea AndAlso Not BestGraphitem.ClickEvent Is Nothing Then
                    PerformAction(BestGraphitem, BestGraphitem.ClickEvent)
                End If

                ' In run mode nothing gets selected, though the loop above has already cleared
                ' every item's selection.
                If IsRunning Then
                    Exit Sub
                End If

                ' Exactly one item, or none, ends up selected, since the search cleared every
                ' flag.
                If Not BestGraphitem Is Nothing Then
                    BestGraphitem.IsSelected = True
                    CurrentSelection = BestGraphitem
                Else
                    CurrentSelection = Nothing
                End If

                RaiseEvent SelectionChanged()
            End Sub

            ''' <summary>
            ''' Distance per axis, not Euclidean, so the comparisons in SelectPoint and DeletePoint
            ''' work on X and Y separately.
            ''' </summary>
            Private Function GetDistance(ByVal Point1 As Point, ByVal Point2 As Point) As Point
                Dim Point As New Point( _
                    Math.Abs(Point1.X - Point2.X), _
                    Math.Abs(Point1.Y - Point2.Y))
                Return Point
            End Function

            ''' <summary>
            ''' Turns a rectangle with a negative width or height into the same area with positive
            ''' sizes. Example: a line from (100,50) to (20,80) has X 100, width -80, and becomes X
            ''' 20, Y 50, width 80, height 30.
            ''' </summary>
            Public Function GetCorrectRect(ByVal Input As Rectangle) As Rectangle
                'fix rect
                Dim l As Integer, r As Integer, t As Integer, b As Integer
                If Input.Left <= Input.Right Then
                    l = Input.Left
                    r = Input.Right
                Else
                    l = Input.Right
                    r = Input.Left
                End If
                If Input.Top <= Input.Bottom Then
                    t = Input.Top
                    b = Input.Bottom
                Else
                    t = Input.Bottom
                    b = Input.Top
                End If

                Dim Rec As New Rectangle(l, t, r - l, b - t)
                Return Rec
            End Function

#End Region

            ''' <summary>
            ''' Items keyed by integers from InsertCount. Keys are unique for the breakpoint's
            ''' lifetime and double as the names of the hosted controls.
            ''' </summary>
            Public GraphicItems As New SortedList()

            ''' <summary>
            ''' Only grows, so a deleted item's key is never reused. Example: after keys 0, 1 and 2
            ''' and deleting 1, the next item gets key 3. GetData saves it and FromData restores it.
            ''' </summary>
            Private InsertCount As Integer

            ''' <summary>
            ''' Adds a new item or re-stores an existing one. All shapes except lines are
            ''' normalized, since a line needs its direction.
            ''' </summary>
            Public Sub AddGraphicItem(ByVal GI As BrakePoint.GraphicItem)
                If GI.GraphType <> BrakePoint.GraphicItem.DrawType.Line Then
                    GI.Rect = GetCorrectRect(GI.Rect)
                End If

                ' Identity decides, not content. Adding the same object twice keeps its key and
                ' only writes the value back at its index.
                If Not GraphicItems.ContainsValue(GI) Then
                    GraphicItems.Add(InsertCount, GI)
                    InsertCount += 1
                Else
                    GraphicItems.SetByIndex(GraphicItems.IndexOfValue(GI), GI)
                End If
            End Sub

            ''' <summary>
            ''' Removes the item if present. Items not in the list are ignored.
            ''' </summary>
            Public Sub RemoveGraphicItem(ByVal GI As BrakePoint.GraphicItem)
                If GraphicItems.ContainsValue(GI) Then
                    GraphicItems.RemoveAt(GraphicItems.IndexOfValue(GI))
                End If
            End Sub

            ''' <summary>
            ''' Reads the layout written by GetData. Four leading zero bytes, the empty form, give
            ''' an empty breakpoint.
            ''' </summary>
            Public Shared Function FromData(ByVal Data() As Byte) As BrakePoint
                ' The empty form written by GetData. Any buffer starting with four zero bytes is
                ' treated as empty, and the rest of it is ignored.
                If Data(0) = 0 AndAlso Data(1) = 0 AndAlso Data(2) = 0 AndAlso Data(3) = 0 Then
                    Return New BrakePoint()
                End If


                Dim B As New BrakePoint()
                'read tableinfo..
                Dim len As Integer = BitConverter.ToInt32(Data, 0)
                ' The saved counter is restored so that new items still get keys above all earlier
                ' ones.
                B.InsertCount = BitConverter.ToInt32(Data, 4)
                Dim Offsets(len - 1) As Byte
                Array.Copy(Data, 8, Offsets, 0, len)

                Dim brakelen As Integer, i As Integer, BrakeOffset As Integer
                ' Each table entry is one Int32 length. Items are keyed 0, 1, 2 and so on in
                ' stored order, so keys that had gaps before saving come back renumbered.
                For i = 0 To Offsets.Length \ 4 - 1
                    'extract brakepoint buffer..
                    brakelen = BitConverter.ToInt32(Offsets, i * 4)
                    Dim BrakeBuffer(brakelen - 1) As Byte
                    Array.Copy(Data, 8 + len + BrakeOffset, BrakeBuffer, 0, BrakeBuffer.Length)
                    ' Each item's bytes start after the 8-byte prefix and the table, at the
                    ' running total of earlier lengths.
                    B.GraphicItems.Add(i, GraphicItem.FromBuffer(BrakeBuffer))
                    BrakeOffset += BrakeBuffer.Length
                Next

                Return B
            End Function

            ''' <summary>
            ''' Layout: an Int32 table size in bytes, the Int32 InsertCount, one Int32 length per
            ''' item, then each item's bytes in key order.
            ''' </summary>
            Public Function GetData() As Byte()
                ' Four zero bytes is the form FromData checks for, so an empty breakpoint
                ' round-trips without a table.
                If GraphicItems.Count = 0 Then
                    'an empty buffer...
                    Return New Byte() {0, 0, 0, 0}
                End If

                'set of ALL data...
                Dim Total As Integer
                ' Four bytes per item, the length of its serialized data. Example: three items
                ' give a 12-byte table.
                Dim AddressBuffer(GraphicItems.Count * 4 - 1) As Byte
                Dim BufferArray As New SortedList()
                Dim i As Integer
                For Each GI As GraphicItem In GraphicItems.Values
                    'there are a set of points
                    Dim B() As Byte = GI.GetData()
                    Total += B.Length
                    BufferArray.Add(i, B)
                    'length
                    BitConverter.GetBytes(B.Length).CopyTo(AddressBuffer, i * 4)
                    i += 1
                Next
                'next bufferarray
                Dim Buffer((Total - 1)) As Byte
                i = 0
                For Each Bf() As Byte In BufferArray.Values
                    Bf.CopyTo(Buffer, i)
                    i += Bf.Length
                Next

                'construct main array
                Dim RetArray((8 + AddressBuffer.Length + Buffer.Length - 1)) As Byte
                'length
                BitConverter.GetBytes(AddressBuffer.Length).CopyTo(RetArray, 0)
                'namecounter
                BitConverter.GetBytes(InsertCount).CopyTo(RetArray, 4)
                ' The table starts at byte 8, right after the size and the counter, and the item
                ' data follows the table.
                AddressBuffer.CopyTo(RetArray, 8)
                Buffer.CopyTo(RetArray, AddressBuffer.Length + 8)

                Return RetArray
            End Function

#Region " Subitem BrakePoint.GraphicItem "

            ''' <summary>
            ''' One overlay element: a drawn shape or text, a hosted control, or a click area, with
            ''' optional actions for click, focus and loss of focus.
            ''' </summary>
            Public NotInheritable Class GraphicItem

                ''' <summary>
                ''' Set only by SelectPoint and cleared by both searches. It is not saved by
                ''' GetData.
                ''' </summary>
                Public IsSelected As Boolean

                Public GraphType As DrawType


                ''' <summary>
                ''' For lines the two corners are start and end and may give negative sizes. Every
                ''' other type is stored normalized by AddGraphicItem.
                ''' </summary>
                Public Rect As Rectangle

                Public Const ListItemSeperator As String = "|"

#Region " Controltext (text for Labels/Buttons/Textboxes...) "

                Public Text As String = ""

#End Region

#Region " Circle, Rect (background color) "

                Public ForeColor As Color
                'ALL
                Public BackColor As Color
                'BOTH

#End Region
                'BOTH
                Public LineWidth As Integer

                ''' <summary>
                ''' May be Nothing before loading. FromBuffer always assigns a font, falling back to
                ''' 10 point sans serif when none was saved.
                ''' </summary>
                Public Font As Font
                'Labels,Buttons, Toggleinfo, TextElements

                Public ClickEvent As BrakePoint.GraphicItem.Action
                'Buttons
                Public FocusEvent As BrakePoint.GraphicItem.Action
                'Buttons
                Public UnFocusEvent As BrakePoint.GraphicItem.Action


                ''' <summary>
                ''' Reads the layout described on GetData. The five lengths at bytes 29 to 45 decide
                ''' where each variable part begins, all counted from byte 49.
                ''' </summary>
                Public Shared Function FromBuffer(ByVal Total() As Byte) As BrakePoint.GraphicItem
                    Dim G As New BrakePoint.GraphicItem()

                    ' The type is a single byte, so the order of the DrawType members is part of
                    ' the saved format.
                    G.GraphType = CType(Total(0), BrakePoint.GraphicItem.DrawType)

                    ' Saved as left, top, right and bottom. FromLTRB turns them back into position
                    ' and size, keeping a line's negative width.
                    G.Rect = Rectangle.FromLTRB( _
                        BitConverter.ToInt32(Total, 1), _
                        BitConverter.ToInt32(Total, 5), _
                        BitConverter.ToInt32(Total, 9), _
                        BitConverter.ToInt32(Total, 13))
                    ' Colours are stored as A, R, G, B bytes, the same order as Color.FromArgb's
                    ' four-argument form.
                    G.ForeColor = Color.FromArgb(CInt(Total(17)), CInt(Total(18)), CInt(Total(19)), CInt(Total(20)))

                    G.BackColor = Color.FromArgb(CInt(Total(21)), CInt(Total(22)), CInt(Total(23)), CInt(Total(24)))
                    G.LineWidth = BitConverter.ToInt32(Total, 25)
                    Dim length As Integer = BitConverter.ToInt32(Total, 29)

                    Dim Buf(length - 1) As Byte
                    ' The text is UTF-16 and begins at byte 49, right after the fixed part.
                    Array.Copy(Total, 49, Buf, 0, length)
                    G.Text = System.Text.Encoding.Unicode.GetString(Buf)

                    ' Each optional action is present only when its length is above zero. Its
                    ' bytes follow the text and any earlier action.
                    Dim focusLength As Integer = BitConverter.ToInt32(Total, 33)
                    If focusLength > 0 Then
                        Dim BFocus(focusLength - 1) As Byte
                        Array.Copy(Total, 49 + length, BFocus, 0, focusLength)
                        G.FocusEvent = BrakePoint.GraphicItem.Action.FromBuffer(BFocus)
                    End If

                    Dim unfocusLength As Integer = BitConverter.ToInt32(Total, 37)
                    If unfocusLength > 0 Then
                        Dim BUnfocus(unfocusLength - 1) As Byte
                        Array.Copy(Total, 49 + length + focusLength, BUnfocus, 0, unfocusLength)
                        G.UnFocusEvent = BrakePoint.GraphicItem.Action.FromBuffer(BUnfocus)
                    End If

                    Dim clickLength As Integer = BitConverter.ToInt32(Total, 41)
                    If clickLength > 0 Then
                        Dim BClick(clickLength - 1) As Byte
                        Array.Copy(Total, 49 + length + focusLength + unfocusLength, BClick, 0, clickLength)
                        G.ClickEvent = Action.FromBuffer(BClick)
                    End If

                    ' Font block: a 4-byte Single size in points, a style byte, then the UTF-16
                    ' family name from byte 5.
                    Dim fontLen As Integer = BitConverter.ToInt32(Total, 45)
                    If fontLen > 0 Then
                        Dim bfont(fontLen - 1) As Byte
                        Array.Copy(Total, 49 + length + focusLength + unfocusLength + clickLength, bfont, 0, fontLen)
                        Dim Fam As FontFamily
                        Try
                            ' A family name that is not installed makes the FontFamily constructor
                            ' throw, and the generic sans serif family is used instead.
                            Fam = New FontFamily(System.Text.Encoding.Unicode.GetString(bfont, 5, bfont.Length - 5))
                        Catch ex As Exception
                            Fam = FontFamily.GenericSansSerif
                        End Try

                        G.Font = New Font( _
                                    Fam, _
                                    BitConverter.ToSingle(bfont, 0), _
                                    CType(bfont(4), FontStyle), _
                                    GraphicsUnit.Point)
                    Else
                        ' Items saved without a font get 10 point regular sans serif, so Font is
                        ' never Nothing after loading.
                        G.Font = New Font( _
                                    FontFamily.GenericSansSerif, _
                            10, _
                            FontStyle.Regular)
                    End If

                    Return G
                End Function

                ''' <summary>
                ''' The layout FromBuffer reads: type, rectangle, colours, line width, five lengths,
                ''' then text, focus, unfocus and click actions and the font (size, style, family).
                ''' </summary>
                Public Function GetData() As Byte()
                    ' A Nothing text is stored as zero bytes, and each missing action is stored as
                    ' an empty part, which FromBuffer reads back as Nothing.
                    Dim TextB As Byte() = System.Text.Encoding.Unicode.GetBytes(If(Text, ""))
                    Dim FocusB As Byte() = If(FocusEvent Is Nothing, New Byte() {}, FocusEvent.GetData())
                    Dim UnfocusB As Byte() = If(UnFocusEvent Is Nothing, New Byte() {}, UnFocusEvent.GetData())
                    Dim ClickB As Byte() = If(ClickEvent Is Nothing, New Byte() {}, ClickEvent.GetData())
                    Dim FontB As Byte() = {}
                    If Font IsNot Nothing Then
                        Dim Fam As Byte() = System.Text.Encoding.Unicode.GetBytes(Font.FontFamily.Name)
                        ' Five bytes of size and style ahead of the family name: ReDim to 4 + n
                        ' gives 5 + n elements.
                        ReDim FontB(4 + Fam.Length)
                        BitConverter.GetBytes(Font.SizeInPoints).CopyTo(FontB, 0)
                        FontB(4) = CByte(Font.Style)
                        Fam.CopyTo(FontB, 5)
                    End If
                    ' Dim with upper bound 48 + sum gives 49 + sum bytes: the fixed 49-byte part
                    ' followed by every variable part.
                    Dim Total(48 + TextB.Length + FocusB.Length + UnfocusB.Length + ClickB.Length + FontB.Length) As Byte
                    Total(0) = CByte(GraphType)
                    BitConverter.GetBytes(Rect.Left).CopyTo(Total, 1)
                    BitConverter.GetBytes(Rect.Top).CopyTo(Total, 5)
                    BitConverter.GetBytes(Rect.Right).CopyTo(Total, 9)
                    BitConverter.GetBytes(Rect.Bottom).CopyTo(Total, 13)
                    Total(17) = ForeColor.A : Total(18) = ForeColor.R : Total(19) = ForeColor.G : Total(20) = ForeColor.B
                    Total(21) = BackColor.A : Total(22) = BackColor.R : Total(23) = BackColor.G : Total(24) = BackColor.B
                    BitConverter.GetBytes(LineWidth).CopyTo(Total, 25)
                    Dim Pos As Integer = 49
                    Dim I As Integer = 0
                    ' Writes each part's length into the next length slot (29, 33, 37, 41, 45) and
                    ' its bytes at the running position. This order must match the fixed offsets
                    ' FromBuffer reads.
                    For Each Part As Byte() In New Byte()() {TextB, FocusB, UnfocusB, ClickB, FontB}
                        BitConverter.GetBytes(Part.Length).CopyTo(Total, 29 + I * 4)
                        Part.CopyTo(Total, Pos)
                        Pos += Part.Length
                        I += 1
                    Next
                    Return Total
                End Function

                ''' <summary>
                ''' Represents the Actions
                ''' </summary>
                ''' <remarks>one action, it allows null as Param</remarks>
                Public NotInheritable Class Action
                    ''' <summary>
                    ''' Stored as one byte in the saved data, so reordering these members changes
                    ''' what existing data means.
                    ''' </summary>
                    Public Enum ActionTypeEnum As Byte
                        ContinueControl
                        CancelControl
                        ShowMessage
                        SetUnit
                        SetWizardText
                        Control
                        ShowBalloon
                        ContinueVideo
                    End Enum
                    Public ActionType As ActionTypeEnum
                    ' "the action"

                    Public UnitToGoTo As String = ""

                    'Action.SetUnit

                    Public WizardOrBalloonOrMessageText As String = ""

                    'all
                    Public ControlStructures() As ControlItem

                    'Action.Control


                    Public Function GetData() As Byte()
                        ' Nothing strings are saved as empty, and FromBuffer restores them as
                        ' empty strings.
                        Dim UnitBuffer() As Byte = {}
                        If Not UnitToGoTo Is Nothing Then
                            UnitBuffer = System.Text.Encoding.Unicode.GetBytes(UnitToGoTo)
                        End If
                        Dim WOBMTextBuffer() As Byte = {}
                        If Not WizardOrBalloonOrMessageText Is Nothing Then
                            WOBMTextBuffer = System.Text.Encoding.Unicode.GetBytes(WizardOrBalloonOrMessageText)
                        End If
                        Dim ControlStructureBuffer() As Byte = {}

                        ' ControlItems are saved only for actions of type Control. For other
                        ' types, the array is dropped on save.
                        If ActionType = ActionTypeEnum.Control AndAlso Not ControlStructures Is Nothing Then
                            Dim C As New SortedList()
                            Dim i As Integer
                            Dim total As Integer
                            For Each cItem As ControlItem In ControlStructures
                                Dim ItemData() As Byte = cItem.GetData()

                                ' The items are stored under string keys in a SortedList, and the
                                ' Values loop below writes them in that list's order.
                                C.Add(i.ToString(), ItemData)
                                total += ItemData.Length
                                i += 1
                            Next
                            'yeah, now concat them...
                            ReDim ControlStructureBuffer(total - 1)

                            'addr table
                            Dim AddrTable(i * 4 - 1) As Byte
                            i = 0
                            total = 0
                            For Each addr As Byte() In C.Values
                                BitConverter.GetBytes(addr.Length).CopyTo(AddrTable, i * 4)
                                addr.CopyTo(ControlStructureBuffer, total)
                                total += addr.Length
                                i += 1
                            Next

                            ' Block layout: an Int32 table size, one Int32 length per item, then
                            ' the item bytes. The upper bound of 4 + table + data makes the array
                            ' one byte longer than that content.
                            Dim BigBuf(4 + AddrTable.Length + ControlStructureBuffer.Length) As Byte
                            BitConverter.GetBytes(AddrTable.Length).CopyTo(BigBuf, 0)
                            AddrTable.CopyTo(BigBuf, 4)
                            ControlStructureBuffer.CopyTo(BigBuf, 4 + AddrTable.Length)
                            ControlStructureBuffer = BigBuf
                        End If

                        ' Fixed 13-byte prefix: the type byte and three Int32 lengths, followed by
                        ' the control block, the unit name and the message text in that order.
                        Dim Buf((13 + ControlStructureBuffer.Length + UnitBuffer.Length + WOBMTextBuffer.Length - 1)) As Byte
                        Buf(0) = CByte(ActionType)

                        BitConverter.GetBytes(ControlStructureBuffer.Length).CopyTo(Buf, 1)
                        BitConverter.GetBytes(UnitBuffer.Length).CopyTo(Buf, 5)
                        BitConverter.GetBytes(WOBMTextBuffer.Length).CopyTo(Buf, 9)
                        ControlStructureBuffer.CopyTo(Buf, 13)
                        UnitBuffer.CopyTo(Buf, 13 + ControlStructureBuffer.Length)
                        WOBMTextBuffer.CopyTo(Buf, 13 + ControlStructureBuffer.Length + UnitBuffer.Length)

                        Return Buf
                    End Function

                    ''' <summary>
                    ''' Reads the layout of GetData. Each section is copied out by the length stored
                    ''' for it, so a zero length yields an empty array and an empty string.
                    ''' </summary>
                    Public Shared Function FromBuffer(ByVal Buf() As Byte) As Action
                        Dim A As New Action()

                        A.ActionType = CType(Buf(0), ActionTypeEnum)

                        Dim ControlLength, UnitLength, WOBMTextLength As Integer

                        ControlLength = BitConverter.ToInt32(Buf, 1)
                        UnitLength = BitConverter.ToInt32(Buf, 5)
                        WOBMTextLength = BitConverter.ToInt32(Buf, 9)

                        Dim ControlBuf((ControlLength - 1)) As Byte
                        Dim UnitBuf((UnitLength - 1)) As Byte
                        Dim WOBMTextBuf((WOBMTextLength - 1)) As Byte

                        ' The sections sit back to back after the 13-byte prefix, so each start is
                        ' 13 plus the lengths before it.
                        Array.Copy(Buf, 13, ControlBuf, 0, ControlLength)
                        Array.Copy(Buf, 13 + ControlLength, UnitBuf, 0, UnitLength)
                        Array.Copy(Buf, 13 + ControlLength + UnitLength, WOBMTextBuf, 0, WOBMTextLength)

                        If ControlLength > 0 Then
                            'get it
                            Dim i As Integer
                            Dim Total As Integer

                            ' The control block begins with its own table size, and each item's
                            ' length is read from the table that follows.
                            Dim AddrLen As Integer = BitConverter.ToInt32(ControlBuf, 0)
                            Dim AddrBuf((AddrLen - 1)) As Byte
                            Array.Copy(ControlBuf, 4, AddrBuf, 0, AddrLen)

                            If ControlBuf.Length > 0 Then
                                ReDim A.ControlStructures(AddrBuf.Length \ 4 - 1)
                                For i = 0 To AddrBuf.Length \ 4 - 1
                                    Dim Length As Integer = BitConverter.ToInt32(AddrBuf, i * 4)
                                    Dim Item((Length - 1)) As Byte
                                    ' Items start after the 4-byte size and the table, at the
                                    ' running total of earlier item lengths.
                                    Array.Copy(ControlBuf, Total + AddrBuf.Length + 4, Item, 0, Length)

                                    A.ControlStructures(i) = ControlItem.FromBuffer(Item)
                                    Total += Length
                                Next
                            End If
                        End If

                        ' Empty buffers decode to empty strings, not Nothing.
                        A.UnitToGoTo = System.Text.Encoding.Unicode.GetString(UnitBuf)
                        A.WizardOrBalloonOrMessageText = System.Text.Encoding.Unicode.GetString(WOBMTextBuf)


                        Return A
                    End Function


                    ''' <summary>
                    ''' One test in a Control action: the control named by ObjectToCheck is compared
                    ''' with ValueToCheck using Operator, and either TrueAction or FalseAction is
                    ''' chosen.
                    ''' </summary>
                    Public NotInheritable Class ControlItem
                        'when
                        'Action.Control


                        ''' <summary>
                        ''' name of a Textelementvalue, the value is a property-label of a questionitem etc...
                        ''' </summary>
                        ''' <remarks></remarks>
                        Public ObjectToCheck As String  'the name (text in a textbox or the ComboName,)


                        ''' <summary>
                        ''' case Equals: ValueToCheck must MATCH the current value
                        ''' case is like: ValueToCheck must assume the same value as a textbox
                        ''' </summary>
                        ''' <remarks></remarks>
                        Public Enum OperatorConstants As Byte
                            Equals
                            ''' <summary>
                            ''' Pattern match using VB Like for text boxes. For check boxes and
                            ''' radio buttons it is handled exactly like Equals.
                            ''' </summary>
                            EqualsMoreless
                            InEqual
                        End Enum

                        ''' <summary>
                        ''' Stored as a single byte, so the member order of OperatorConstants is
                        ''' part of the saved format.
                        ''' </summary>
                        Public [Operator] As OperatorConstants
                        '(a,a,=),(x,1,<>),(foo,yea,LIKE)

                        Public ValueToCheck As String  'this value must be asserted


                        ''' <summary>
                        ''' Both actions must be set before GetData is called, since it serializes
                        ''' each of them.
                        ''' </summary>
                        Public TrueAction As Action

                        Public FalseAction As Action


                        ''' <summary>
                        ''' Layout: the operator byte, four Int32 lengths, then the object name, the
                        ''' value and the true and false actions in that order.
                        ''' </summary>
                        Public Shared Function FromBuffer(ByVal Buf() As Byte) As ControlItem
                            Dim CI As New ControlItem()

                            CI.Operator = CType(Buf(0), ControlItem.OperatorConstants)

                            Dim ObjectToCheckLen, ValueToCheckLen, TrueActionLen, FalseActionLen As Integer
                            ObjectToCheckLen = BitConverter.ToInt32(Buf, 1)
                            ValueToCheckLen = BitConverter.ToInt32(Buf, 5)
                            TrueActionLen = BitConverter.ToInt32(Buf, 9)
                            FalseActionLen = BitConverter.ToInt32(Buf, 13)

                            Dim ObjectToCheckBuf((ObjectToCheckLen - 1)) As Byte
                            Dim ValueToCheckBuf((ValueToCheckLen - 1)) As Byte
                            Dim TrueActionBuf((TrueActionLen - 1)) As Byte
                            Dim FalseActionBuf((FalseActionLen - 1)) As Byte

                            ' Each part starts at 17 plus the lengths of the parts before it.
                            Array.Copy(Buf, 17, ObjectToCheckBuf, 0, ObjectToCheckLen)
                            Array.Copy(Buf, 17 + ObjectToCheckLen, ValueToCheckBuf, 0, ValueToCheckLen)
                            Array.Copy(Buf, 17 + ObjectToCheckLen + ValueToCheckLen, TrueActionBuf, 0, TrueActionLen)
                            Array.Copy(Buf, 17 + ObjectToCheckLen + ValueToCheckLen + TrueActionLen, FalseActionBuf, 0, FalseActionLen)

                            CI.ObjectToCheck = System.Text.Encoding.Unicode.GetString(ObjectToCheckBuf)
                            CI.ValueToCheck = System.Text.Encoding.Unicode.GetString(ValueToCheckBuf)

                            ' Both actions are always decoded, since GetData always writes both.
                            CI.TrueAction = Action.FromBuffer(TrueActionBuf)
                            CI.FalseAction = Action.FromBuffer(FalseActionBuf)

                            Return CI
                        End Function

                        ''' <summary>
                        ''' ObjectToCheck and ValueToCheck are encoded directly, so neither may be
                        ''' Nothing when saving.
                        ''' </summary>
                        Public Function GetData() As Byte()
                            Dim OBJBuf() As Byte = System.Text.Encoding.Unicode.GetBytes(Me.ObjectToCheck)
                            Dim ValBuf() As Byte = System.Text.Encoding.Unicode.GetBytes(Me.ValueToCheck)
                            Dim TrueActionBuf() As Byte = Me.TrueAction.GetData()
                            Dim FalseActionBuf() As Byte = Me.FalseAction.GetData()

                            ' The size is 17 for the operator and the four lengths, plus every
                            ' part.
                            Dim Buf(17 + OBJBuf.Length + ValBuf.Length + TrueActionBuf.Length + FalseActionBuf.Length - 1) As Byte
                            Buf(0) = CByte(Me.Operator)
                            BitConverter.GetBytes(OBJBuf.Length).CopyTo(Buf, 1)
                            BitConverter.GetBytes(ValBuf.Length).CopyTo(Buf, 5)
                            BitConverter.GetBytes(TrueActionBuf.Length).CopyTo(Buf, 9)
                            BitConverter.GetBytes(FalseActionBuf.Length).CopyTo(Buf, 13)
                            OBJBuf.CopyTo(Buf, 17)
                            ValBuf.CopyTo(Buf, 17 + OBJBuf.Length)
                            TrueActionBuf.CopyTo(Buf, 17 + OBJBuf.Length + ValBuf.Length)
                            FalseActionBuf.CopyTo(Buf, 17 + OBJBuf.Length + ValBuf.Length + TrueActionBuf.Length)

                            Return Buf
                        End Function

                    End Class
                End Class

                ''' <summary>
                ''' Stored as one byte per item, so these members must keep their order for saved
                ''' breakpoints to load with the right shapes.
                ''' </summary>
                Public Enum DrawType As Byte
                    TextBox
                    'Textbox
                    RadioButton
                    'Toggle
                    CheckBox
                    'Toggle
                    Button
                    'Clickevent
                    Line
                    'Line
                    Text
                    'Text
                    Rectangle
                    'Rect
                    Ellipse
                    'Circle
                    ClickArea
                    ' This Area sends always a click event when clicked (and IsRunning) (Rect (Blue))
                End Enum
            End Class

#End Region

        End Class

#End Region

        ''' <summary>
        ''' A real button hosted over the video for a Button item. In edit mode it passes clicks on
        ''' to selection, and in run mode it runs the item's actions.
        ''' </summary>
        Public NotInheritable Class VidButton
            Inherits Button


            Dim GI As BrakePoint.GraphicItem
            Dim BP As VideoController.BrakePoint

            Public Sub New(ByVal GI As BrakePoint.GraphicItem, ByVal BP As VideoController.BrakePoint)
                ' The name is the item's key in GraphicItems, so DoPaint's cleanup can tell
                ' whether the item still exists. The item must already be stored, since its index
                ' is looked up.
                Me.Name = CType(BP.GraphicItems.GetKey(BP.GraphicItems.IndexOfValue(GI)), Integer).ToString(System.Globalization.NumberFormatInfo.InvariantInfo)
                Me.FlatStyle = FlatStyle.System

                Me.GI = GI
                Me.BP = BP
            End Sub

            ''' <summary>
            ''' Mouse coordinates are relative to the button, so the item's Left and Top are added
            ''' to get the overlay coordinates SelectPoint expects.
            ''' </summary>
            Private Sub VidButton_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
                If Not BP.IsRunning Then
                    BP.SelectPoint(e.X + GI.Rect.Left, e.Y + GI.Rect.Top)
                End If
            End Sub

            ''' <summary>
            ''' Run mode only. In edit mode a click just selects the item through MouseUp.
            ''' </summary>
            Private Sub VidButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
                If BP.IsRunning AndAlso Not GI.ClickEvent Is Nothing Then
                    BP.PerformAction(GI, GI.ClickEvent)
                End If
            End Sub

            ''' <summary>
            ''' Gaining and losing focus run FocusEvent and UnFocusEvent in run mode, just as a
            ''' click runs ClickEvent.
            ''' </summary>
            Private Sub VidButton_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
                If BP.IsRunning AndAlso Not GI.FocusEvent Is Nothing Then
                    BP.PerformAction(GI, GI.FocusEvent)
                End If
            End Sub

            Private Sub VidButton_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
                If BP.IsRunning AndAlso Not GI.UnFocusEvent Is Nothing Then
                    BP.PerformAction(GI, GI.UnFocusEvent)
                End If
            End Sub

        End Class

        ''' <summary>
        ''' Radio button host for RadioButton items. It uses the same naming, selection and action
        ''' wiring as VidButton.
        ''' </summary>
        Public NotInheritable Class VidRadioButton
            Inherits RadioButton
            Dim GI As BrakePoint.GraphicItem
            Dim BP As VideoController.BrakePoint

            Public Sub New(ByVal GI As BrakePoint.GraphicItem, ByVal BP As VideoController.BrakePoint)
                Me.Name = CType(BP.GraphicItems.GetKey(BP.GraphicItems.IndexOfValue(GI)), Integer).ToString(System.Globalization.NumberFormatInfo.InvariantInfo)
                Me.FlatStyle = FlatStyle.System

                Me.GI = GI
                Me.BP = BP
            End Sub

            Private Sub VidButton_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
                If Not BP.IsRunning Then
                    BP.SelectPoint(e.X + GI.Rect.Left, e.Y + GI.Rect.Top)
                End If
            End Sub

            Private Sub VidButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
                If BP.IsRunning AndAlso Not GI.ClickEvent Is Nothing Then
                    BP.PerformAction(GI, GI.ClickEvent)
                End If
            End Sub

            Private Sub VidButton_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
                If BP.IsRunning AndAlso Not GI.FocusEvent Is Nothing Then
                    BP.PerformAction(GI, GI.FocusEvent)
                End If
            End Sub

            Private Sub VidButton_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
                If BP.IsRunning AndAlso Not GI.UnFocusEvent Is Nothing Then
                    BP.PerformAction(GI, GI.UnFocusEvent)
                End If
            End Sub

        End Class

        ''' <summary>
        ''' Check box host for CheckBox items. It uses the same naming, selection and action wiring
        ''' as VidButton.
        ''' </summary>
        Public NotInheritable Class VidCheckBox
            Inherits CheckBox
            Dim GI As BrakePoint.GraphicItem
            Dim BP As VideoController.BrakePoint

            Public Sub New(ByVal GI As BrakePoint.GraphicItem, ByVal BP As VideoController.BrakePoint)
                Me.Name = CType(BP.GraphicItems.GetKey(BP.GraphicItems.IndexOfValue(GI)), Integer).ToString(System.Globalization.NumberFormatInfo.InvariantInfo)
                Me.FlatStyle = FlatStyle.System

                Me.GI = GI
                Me.BP = BP
            End Sub

            Private Sub VidButton_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
                If Not BP.IsRunning Then
                    BP.SelectPoint(e.X + GI.Rect.Left, e.Y + GI.Rect.Top)
                End If
            End Sub

            Private Sub VidButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
                If BP.IsRunning AndAlso Not GI.ClickEvent Is Nothing Then
                    BP.PerformAction(GI, GI.ClickEvent)
                End If
            End Sub

            Private Sub VidButton_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
                If BP.IsRunning AndAlso Not GI.FocusEvent Is Nothing Then
                    BP.PerformAction(GI, GI.FocusEvent)
                End If
            End Sub

            Private Sub VidButton_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
                If BP.IsRunning AndAlso Not GI.UnFocusEvent Is Nothing Then
                    BP.PerformAction(GI, GI.UnFocusEvent)
                End If
            End Sub

        End Class

        ''' <summary>
        ''' Text box host for TextBox items. In edit mode, typed text is written back into the item
        ''' so that it is saved.
        ''' </summary>
        Public NotInheritable Class VidTextBox
            Inherits TextBox
            Dim GI As BrakePoint.GraphicItem
            Dim BP As VideoController.BrakePoint


            Public Sub New(ByVal GI As BrakePoint.GraphicItem, ByVal BP As VideoController.BrakePoint)
                ' Font and back colour come from the item before its height is read below.
                Me.Font = GI.Font
                Me.BackColor = GI.BackColor
                ' The item's stored height is replaced with the text box's own height, so the
                ' saved rectangle matches the control that DoPaint later looks for.
                GI.Rect.Height = Me.Height
                Me.Name = CType(BP.GraphicItems.GetKey(BP.GraphicItems.IndexOfValue(GI)), Integer).ToString(System.Globalization.NumberFormatInfo.InvariantInfo)

                Me.GI = GI
                Me.BP = BP
                ' Turning off AutoSize lets DoPaint's width and height assignments stick.
                Me.AutoSize = False
            End Sub

            Private Sub VidButton_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
                If Not BP.IsRunning Then
                    BP.SelectPoint(e.X + GI.Rect.Left, e.Y + GI.Rect.Top)
                End If
            End Sub

            Private Sub VidButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
                If BP.IsRunning AndAlso Not GI.ClickEvent Is Nothing Then
                    BP.PerformAction(GI, GI.ClickEvent)
                End If
            End Sub

            Private Sub VidButton_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
                If BP.IsRunning AndAlso Not GI.FocusEvent Is Nothing Then
                    BP.PerformAction(GI, GI.FocusEvent)
                End If
            End Sub

            Private Sub VidButton_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
                If BP.IsRunning AndAlso Not GI.UnFocusEvent Is Nothing Then
                    BP.PerformAction(GI, GI.UnFocusEvent)
                End If
            End Sub

            ''' <summary>
            ''' Only in edit mode does the typed text become the item's text. In run mode, entered
            ''' text stays in the control, where PerformAction reads it for text box checks.
            ''' </summary>
            Private Sub VidTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextChanged
                If Not BP.IsRunning Then
                    GI.Text = Text
                End If
            End Sub

        End Class

#End Region

    End Class
#End Region

End Namespace
