Namespace RemoteControl.Universal

''' <summary>
''' One change of the screen that ScreenCapture found: an area whose pixels changed, a new mouse
''' pointer shape or a new pointer position.
''' </summary>
Public NotInheritable Class ScreenElement

    Public Enum ScreenElementType
        RegionData
        MouseCursorChanged
        MousePosChanged
    End Enum

    Private _Type As ScreenElementType
    Private _Position As Point
    Private _Region As Region
    Private _CursorHandle As IntPtr

    Public Sub New(ByVal Type As ScreenElementType, ByVal Position As Point, ByVal Region As Region, ByVal CursorHandle As IntPtr)
        _Type = Type
        _Position = Position
        _Region = Region
        _CursorHandle = CursorHandle
    End Sub

    Public ReadOnly Property Type() As ScreenElementType
        Get
            Return _Type
        End Get
    End Property

    ''' <summary>The pointer position (MouseCursorChanged, MousePosChanged).</summary>
    Public ReadOnly Property Position() As Point
        Get
            Return _Position
        End Get
    End Property

    ''' <summary>The changed area in screen coordinates (RegionData).</summary>
    Public ReadOnly Property Region() As Region
        Get
            Return _Region
        End Get
    End Property

    ''' <summary>The pointer's cursor handle (MouseCursorChanged).</summary>
    Public ReadOnly Property CursorHandle() As IntPtr
        Get
            Return _CursorHandle
        End Get
    End Property

End Class

End Namespace
