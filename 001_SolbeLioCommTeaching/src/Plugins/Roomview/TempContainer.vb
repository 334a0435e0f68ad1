' Container whose constructor passes the RoomviewPlugin to the base class and stores a parent
' name, exposed read-only through ParentName.
Namespace Plugins.Roomview
Public Class TempContainer
    Inherits Container

    Private _ParentName As String
    Public ReadOnly Property ParentName() As String
        Get
            Return _ParentName
        End Get
    End Property

    Sub New(ByVal Roomview As RoomviewPlugin, ByVal ParentName As String)
        MyBase.New(Roomview)
        _ParentName = ParentName
    End Sub
End Class
End Namespace
