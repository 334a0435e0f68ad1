Namespace Plugins.Roomview
    ''' <summary>
    ''' Liste von Räumen und Computern mit den Suchfunktionen der Raumansicht. Sie sucht nur in
    ''' den eigenen Einträgen, nicht in deren Kindern.
    ''' </summary>
    Public Class ChildCollection
        Inherits CollectionBase

        Public Overridable Function Add(ByVal Item As Child) As Integer
            Return List.Add(Item)
        End Function

        Public Sub Remove(ByVal Item As Child)
            List.Remove(Item)
        End Sub

        Public Function Contains(ByVal Item As Child) As Boolean
            Return List.Contains(Item)
        End Function

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Child
            Get
                Return CType(List(Index), Child)
            End Get
        End Property

        Public Function GetByComputerName(ByVal Name As String) As Computer
            For Each C As Child In List
                If TypeOf C Is Computer AndAlso C.Name = Name Then Return CType(C, Computer)
            Next
            Return Nothing
        End Function

        Public Function GetByContainerName(ByVal Name As String) As Container
            For Each C As Child In List
                If TypeOf C Is Container AndAlso C.Name = Name Then Return CType(C, Container)
            Next
            Return Nothing
        End Function

        Public Function ContainsComputerByName(ByVal Name As String) As Boolean
            Return GetByComputerName(Name) IsNot Nothing
        End Function

        Public Function ContainsContainerByName(ByVal Name As String) As Boolean
            Return GetByContainerName(Name) IsNot Nothing
        End Function

        ''' <summary>
        ''' A computer with the same host and port, or the same known IP and port, is the same
        ''' computer (as in RoomviewPlugin.AddComputer).
        ''' </summary>
        Public Function ContainsComputerByConnection(ByVal Connection As ConnectionInfo) As Boolean
            For Each C As Child In List
                If TypeOf C Is Computer Then
                    Dim CI As ConnectionInfo = CType(C, Computer).Connection
                    If CI.Equals(Connection, True, False) OrElse CI.Equals(Connection, False, True) Then Return True
                End If
            Next
            Return False
        End Function

        Public ReadOnly Property ComputerCount() As Integer
            Get
                Dim Count As Integer
                For Each C As Child In List
                    If TypeOf C Is Computer Then Count += 1
                Next
                Return Count
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Liste von Computern; Hostnamen werden klein geschrieben verglichen.
    ''' </summary>
    Public Class ComputerCollection
        Inherits CollectionBase

        Public Function Add(ByVal Item As Computer) As Integer
            Return List.Add(Item)
        End Function

        Public Sub Remove(ByVal Item As Computer)
            List.Remove(Item)
        End Sub

        Public Function Contains(ByVal Item As Computer) As Boolean
            Return List.Contains(Item)
        End Function

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Computer
            Get
                Return CType(List(Index), Computer)
            End Get
        End Property

        Public Function GetByComputerHost(ByVal Host As String) As Computer
            For Each C As Computer In List
                If C.Connection.Host = Host Then Return C
            Next
            Return Nothing
        End Function

        Public Function ContainsComputerByHost(ByVal Host As String) As Boolean
            Return GetByComputerHost(Host) IsNot Nothing
        End Function
    End Class

    ''' <summary>
    ''' Liste von Verbindungsangaben. Entfernt wird nach Referenz, weil ConnectionInfo.Equals eine
    ''' Angabe ohne IP-Adresse keiner anderen gleichsetzt, nicht einmal sich selbst.
    ''' </summary>
    Public Class ConnectionInfoCollection
        Inherits CollectionBase

        Public Function Add(ByVal Item As ConnectionInfo) As Integer
            Return List.Add(Item)
        End Function

        Public Sub Remove(ByVal Item As ConnectionInfo)
            For I As Integer = 0 To Count - 1
                If List(I) Is Item Then
                    List.RemoveAt(I)
                    Exit Sub
                End If
            Next
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Integer) As ConnectionInfo
            Get
                Return CType(List(Index), ConnectionInfo)
            End Get
        End Property

        Public Function GetByHost(ByVal Host As String) As ConnectionInfo
            For Each CI As ConnectionInfo In List
                If CI.Host = Host Then Return CI
            Next
            Return Nothing
        End Function

        Public Function ContainsHost(ByVal Host As String) As Boolean
            Return GetByHost(Host) IsNot Nothing
        End Function
    End Class
End Namespace
