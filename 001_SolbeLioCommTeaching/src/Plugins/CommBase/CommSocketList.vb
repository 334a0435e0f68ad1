Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking

Namespace Plugins.CommBase
    ''' <summary>
    ''' Keyed collection of CommSocket values, keyed by computer name (the socket's OwnKey).
    ''' </summary>
    Public Class CommSocketList
        Inherits Extensions.Collections.List

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Some callers give the socket first; Add(Key, Socket) is the base method.
        ''' </summary>
        Public Overloads Sub Add(ByVal Socket As CommSocket, ByVal Key As String)
            MyBase.Add(Key, Socket)
        End Sub

        Public Overloads Function GetByIndex(ByVal index As Integer) As CommSocket
            Return MyBase.GetByIndex(index)
        End Function

        Default Public Overloads Property Item(ByVal key As Object) As CommSocket
            Get
                Return MyBase.Item(key)
            End Get
            Set(ByVal Value As CommSocket)
                MyBase.Item(key) = Value
            End Set
        End Property

        Public Overloads Function Clone() As CommSocketList
            Dim tmp As New CommSocketList
            For i As Integer = 0 To Count - 1
                tmp.Add(GetKey(i), MyBase.GetByIndex(i))
            Next
            Return tmp
        End Function

        ''' <summary>
        ''' Enumerates values only, so For Each yields CommSocket entries rather than key/value pairs.
        ''' </summary>
        Public Overloads Function GetEnumerator() As System.Collections.IEnumerator
            Return MyBase.Values.GetEnumerator
        End Function
    End Class
End Namespace
