' Plain exception subclass offering the parameterless and message-only base constructors.
Namespace StandardCommands
Public Class PrivilegeException
    Inherits Exception

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

End Class
End Namespace
