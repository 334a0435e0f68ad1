' GroupList and MemberList are string-keyed collections built on the shared List base class. Each
' narrows Add, Remove, ContainsValue, GetByIndex and the default keyed Item to
' CommGroupPlugin.Group or Group.Member values, and converts the base results back to those types.
Imports SolbeLio.CommTeaching.Extensions.Collections

Namespace CommGroup
    Public Class GroupList
        Inherits SolbeLio.CommTeaching.Extensions.Collections.List

        Public Sub New()
            MyBase.New
        End Sub

        Public Overloads Sub Add(ByVal key As String, ByVal value As CommGroupPlugin.Group)
            MyBase.Add(key, value)
        End Sub

        Public Overloads Sub Remove(ByVal value As CommGroupPlugin.Group)
            ' Removal is by value. The value's position is found with IndexOfValue and then
            ' removed with RemoveAt, so callers need not know its key.
            MyBase.RemoveAt(IndexOfValue(value))
        End Sub

        Public Overloads Function ContainsValue(ByVal value As CommGroupPlugin.Group) As Boolean
            Return MyBase.ContainsValue(value)
        End Function

        Public Overloads Function GetByIndex(ByVal index As Integer) As CommGroupPlugin.Group
            ' The base result is converted to Group on return, so callers get a typed item without
            ' casting.
            Return MyBase.GetByIndex(index)
        End Function

        ''' <summary>
        ''' Being the Default property, it lets callers write list("key") and receive a Group
        ''' directly.
        ''' </summary>
        Default Public Overloads ReadOnly Property Item(ByVal key As String) As CommGroupPlugin.Group
            Get
                Return MyBase.Item(key)
            End Get
        End Property
    End Class

    Public Class MemberList
        Inherits SolbeLio.CommTeaching.Extensions.Collections.List

        Public Sub New()
            MyBase.New
        End Sub

        Public Overloads Sub Add(ByVal key As String, ByVal value As CommGroupPlugin.Group.Member)
            MyBase.Add(key, value)
        End Sub

        Public Overloads Sub Remove(ByVal value As CommGroupPlugin.Group.Member)
            ' Works the same way as GroupList.Remove: it finds the value's index first, then
            ' removes the entry at that position.
            MyBase.RemoveAt(IndexOfValue(value))
        End Sub

        Public Overloads Function ContainsValue(ByVal value As CommGroupPlugin.Group.Member) As Boolean
            Return MyBase.ContainsValue(value)
        End Function

        Public Overloads Function GetByIndex(ByVal index As Integer) As CommGroupPlugin.Group.Member
            Return MyBase.GetByIndex(index)
        End Function

        Default Public Overloads ReadOnly Property Item(ByVal key As String) As CommGroupPlugin.Group.Member
            Get
                Return MyBase.Item(key)
            End Get
        End Property
    End Class
End Namespace
