' Carries drag-and-drop data by dragging the engine object itself. DragData records the payload
' and the allowed effects, clears any earlier result and starts the drag with the engine as its
' data. A drop target that receives the engine can read SendData and report back through OnDrop,
' which stores the received data and raises Dropped.
Option Strict On
Option Explicit On 

Imports System.Windows.Forms

Namespace GUIExtensions
Public NotInheritable Class DragDropEngine
    Public Event Dropped(ByVal Sender As Object, ByVal Data As Object)
    Public ReadOnly Property ReceivedData() As Object
        Get
            Return _ReceivedData
        End Get
    End Property
    Public ReadOnly Property Effects() As DragDropEffects
        Get
            Return _Effects
        End Get
    End Property
    Public ReadOnly Property SendData() As Object
        Get
            Return _SentData
        End Get
    End Property
    Dim _ReceivedData As Object
    Dim _Effects As DragDropEffects
    Dim _SentData As Object
    Public Sub OnDrop(ByVal Sender As Object, ByVal Data As Object)
        _ReceivedData = Data
        RaiseEvent Dropped(Sender, Data)
    End Sub
    Public Sub DragData(ByVal Data As Object, ByVal StdEffect As DragDropEffects, ByVal Control As Control)
        _Effects = StdEffect
        _SentData = Data
        _ReceivedData = Nothing
        Control.DoDragDrop(Me, Effects)
    End Sub
End Class
End Namespace
