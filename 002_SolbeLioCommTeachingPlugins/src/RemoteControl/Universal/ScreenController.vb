Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports SolbeLio.CommTeaching.Plugins.RemoteControl.Universal.ScreenCapture

Namespace RemoteControl.Universal

''' <summary>
''' Summary of ScreenController.
''' </summary>
Public NotInheritable Class ScreenController
    Inherits ScreenCapture


#Region "Public Members"
    Public Event NextItemCaptured As NextItemCapturedEventHandler
    Public Delegate Sub NextItemCapturedEventHandler(ByVal Buffer As Byte(), ByVal Region As Rectangle, ByVal len As Integer)
#End Region

#Region "Private Members"
    Private MainHandle As GCHandle
    Private MainBuffer As Byte()

    Private Len As Integer
#End Region

    Private Delegate Sub OnNextItemCapturedDel(ByVal Buffer As Byte(), ByVal Region As Rectangle, ByVal len As Integer)

    Private Sub OnNextItemCaptured(ByVal Buffer As Byte(), ByVal Region As Rectangle, ByVal len As Integer)
        RaiseEvent NextItemCaptured(Buffer, Region, len)
    End Sub

    'Exec PrelinkAll to prevent delay while linking external methods
    Public Sub New()
        Marshal.PrelinkAll(GetType(ScreenController))
    End Sub


    Friend Overrides Function InitBuffers() As Boolean


        'Standard: 3 Bytes per Pixel
        Len = (Screen.Right - Screen.Left) * (Screen.Bottom - Screen.Top) * 24 \ 8

        Dim LRESULT As Integer

        If MainHandle.IsAllocated Then MainHandle.Free()
        ReDim MainBuffer(Len - 1)
        ' Pinned so the native side gets a fixed address that the garbage collector will not move.
        MainHandle = GCHandle.Alloc(MainBuffer, GCHandleType.Pinned)

        LRESULT = InitForBuffer(ID, _
            MainHandle.AddrOfPinnedObject, _
            24)


        Return (LRESULT <> 0)

    End Function

    Public Sub CaptureOneScreen()
        Dim th As Thread

        ' Events are raised on this worker thread, not the UI thread.
        th = New Thread(New ThreadStart(AddressOf CaptureOneScreenProc))
        th.Priority = ThreadPriority.BelowNormal
        th.Start()
    End Sub

    Public Sub CaptureOneScreenProc()
        'Switch to Current Desktop

        Dim Elem As ScreenElement

        SelectDesktop()

        ' Screen must be set before InitBuffers, because the buffer size derives from it.
        GetWindowRect(GetDesktopWindow, Screen)

        ID = RegisterID()

        If Not InitBuffers() Then
            UnRegisterID(ID)
            Exit Sub
        End If

        Try
            Elem = New ScreenElement(ScreenElement.ScreenElementType.RegionData, _
                                Point.Empty, _
                                New Region(Screen), _
                                IntPtr.Zero)


            SendNextItem(Elem)
            Application.DoEvents()

        Catch
            'Nothing
        End Try

        UnRegisterID(ID)
    End Sub

    Protected Overrides Function SendNextItem(ByVal Element As ScreenElement) As Boolean
        Dim Region As RectangleF
        Dim Top As Integer, Right As Integer, Bottom As Integer, Left As Integer
        Dim RectLen As Integer
        Dim ATR As Rectangle

        If Element.Type = ScreenElement.ScreenElementType.RegionData Then
            'Set Subregions to Padding 
            For Each Region In Element.Region.GetRegionScans(New Matrix)
                ' Left is rounded down and Right rounded up to multiples of 4, so each area only
                ' grows: X=5, Right=10 gives Left=4, Right=12.
                Left = CInt(Region.X) And &HFFFFFFFC
                Top = Region.Y
                Right = CInt(Region.Right) + 3 And &HFFFFFFFC
                Bottom = Region.Bottom

                ' Clamping comes after padding, so a widened area never leaves the screen bounds
                ' that sized MainBuffer.
                If Left < Screen.Left Then Left = Screen.Left
                If Top < Screen.Top Then Top = Screen.Top
                If Right > Screen.Right Then Right = Screen.Right
                If Bottom > Screen.Bottom Then Bottom = Screen.Bottom

                ATR = Rectangle.FromLTRB(Left, Top, Right, Bottom)

                ' Areas left empty after clamping raise no event.
                If ATR.Height > 0 AndAlso ATR.Width > 0 Then
                    'Trigger Capture
                    RectLen = (ATR.Right - ATR.Left) * (ATR.Bottom - ATR.Top) * 24 \ 8
                    TriggerRect(ID, ATR.Left, ATR.Top, ATR.Right, ATR.Bottom)

                    RaiseEvent NextItemCaptured(MainBuffer, _
                        ATR, _
                        RectLen)

                       
                End If

            Next
            ' The region is disposed here, so callers must not use it afterwards.
            Element.Region.Dispose()

        ElseIf Element.Type = ScreenElement.ScreenElementType.MouseCursorChanged Then
            RectLen = 3080

            TriggerCursor(ID, Element.Position.X, Element.Position.Y, Element.CursorHandle)

            ' A size of -1,-1 marks a cursor change rather than a screen area.
            RaiseEvent NextItemCaptured(MainBuffer, _
                New Rectangle(Element.Position, New Size(-1, -1)), _
                RectLen)


        ElseIf Element.Type = ScreenElement.ScreenElementType.MousePosChanged Then
            ' A size of -2,-2 with length 0 marks a mouse move only.
            RaiseEvent NextItemCaptured(MainBuffer, _
                New Rectangle(Element.Position, New Size(-2, -2)), _
                0)

        End If

        Return True

    End Function

End Class

End Namespace
