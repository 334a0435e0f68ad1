' Wraps DictionaryBase as a string-to-string map whose keys are lowercased on every add, read,
' write and lookup. So "Net" and "net" name the same entry, and adding both throws.
Namespace PermissionManagement
    Public Class UnsortedDictionary
        Inherits DictionaryBase

        Public Sub Add(ByVal Key As String, ByVal Value As String)
            Dictionary.Add(Key.ToLower, Value)
        End Sub

        Default Public Property Item(ByVal Key As String) As String
            Get
                Return Dictionary.Item(Key.ToLower)
            End Get
            Set(ByVal Value As String)
                Dictionary.Item(Key.ToLower) = Value
            End Set
        End Property

        Public Function Contains(ByVal Key As String) As Boolean
            Return Dictionary.Contains(Key.ToLower)
        End Function
    End Class
End Namespace
