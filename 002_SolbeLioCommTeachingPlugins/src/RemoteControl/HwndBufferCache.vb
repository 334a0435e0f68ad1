Imports System.Runtime.InteropServices
Imports SolbeLio.CommTeaching.Plugins.RemoteControl.Universal

Namespace RemoteControl
    ''' <summary>
    ''' The picture of a viewer window: keeps the remote screen as it arrives and draws it, with the
    ''' remote pointer, into the window hWnd (ScreenCapture's viewer functions). Call it on the
    ''' window's thread.
    ''' </summary>
    Public NotInheritable Class HwndBufferCache
        Implements IDisposable

        ''' <summary>The remote pointer moved to (X, Y) in picture coordinates.</summary>
        Public Event MousePositionChanged(ByVal X As Integer, ByVal Y As Integer)

        Private ID As Integer
        Private Size As Size

        Public Sub New(ByVal hWnd As IntPtr, ByVal BitCount As Integer, ByVal Offset As Point, ByVal Size As Size)
            Me.Size = Size
            ID = ScreenCapture.RegisterID()
            ScreenCapture.InitForViewer(ID, hWnd, Offset.X, Offset.Y, BitCount)
        End Sub

        ''' <summary>Puts the pixels of an area (Data from Offset on) into the picture.</summary>
        Friend Sub SetBits(ByVal Data As Byte(), ByVal Offset As Integer, ByVal Area As Rectangle)
            Dim Pin As GCHandle = GCHandle.Alloc(Data, GCHandleType.Pinned)
            ScreenCapture.SetBitsToDevice(ID, Pin.AddrOfPinnedObject, Offset, Area.Left, Area.Top, Area.Right, Area.Bottom)
            Pin.Free()
        End Sub

        ''' <summary>Takes the remote pointer's shape (Data from Offset on).</summary>
        Friend Sub SetCursor(ByVal Data As Byte(), ByVal Offset As Integer)
            Dim Pin As GCHandle = GCHandle.Alloc(Data, GCHandleType.Pinned)
            ScreenCapture.SetRemoteCursor(ID, Pin.AddrOfPinnedObject, Offset)
            Pin.Free()
        End Sub

        Friend Sub MoveCursor(ByVal X As Integer, ByVal Y As Integer)
            ScreenCapture.MoveCursor(ID, X, Y)
            RaiseEvent MousePositionChanged(X, Y)
        End Sub

        Public Sub RefreshWhole()
            ScreenCapture.RefreshRegion(ID, New Rectangle(Point.Empty, Size))
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ScreenCapture.DestroyBuffers(ID)
            ScreenCapture.UnRegisterID(ID)
        End Sub
    End Class
End Namespace
