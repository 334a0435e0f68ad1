' Wraps the keyed base List so that adding, removing, lookup and enumeration are typed as
' ListItem, and callers get ListItem values without casting.
Namespace GUIExtensions
    Public Class ListItemList
        Inherits Extensions.Collections.List

        Public Sub New()
            MyBase.New()
        End Sub

        Public Overloads Sub Add(ByVal key As Object, ByVal value As ListItem)
            MyBase.Add(key, value)
        End Sub

        Public Overloads Sub Remove(ByVal value As ListItem)
            ' Removes by position: it looks up the value's index first, then removes that slot.
            MyBase.RemoveAt(MyBase.IndexOfValue(value))
        End Sub

        Public Overloads Function ContainsValue(ByVal value As ListItem) As Boolean
            Return MyBase.ContainsValue(value)
        End Function

        Public Overloads Function GetByIndex(ByVal index As Integer) As ListItem
            Return MyBase.GetByIndex(index)
        End Function

        Default Public ReadOnly Property Item(ByVal key As Object) As ListItem
            Get
                Return MyBase.Item(key)
            End Get
        End Property

        ''' <summary>
        ''' Enumerates the stored ListItem values rather than key and value pairs.
        ''' </summary>
        Public Overloads Function GetEnumerator() As System.Collections.IEnumerator
            Return MyBase.Values.GetEnumerator
        End Function
    End Class
End Namespace
