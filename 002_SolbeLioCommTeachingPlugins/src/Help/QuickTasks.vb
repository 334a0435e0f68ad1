' A typed list of QuickTask entries kept in CollectionBase's inner list, plus the QuickTask type.
' A QuickTask links a category, subcategory and display name to a HelpContent target and a
' priority. Comparing two QuickTasks uses only their priorities, so sorting a list of them orders
' the entries from the lowest priority number up.
Namespace Help
Public Class QuickTaskCollection
    Inherits CollectionBase

    Public Function Add(ByVal QuickTask As QuickTask) As Integer
        ' Returns the index the entry got in the inner list; duplicates are accepted.
        Return MyBase.InnerList.Add(QuickTask)
    End Function

    Public Sub Remove(ByVal QuickTask As QuickTask)
        ' Removes only the first matching occurrence; an entry not in the list leaves it
        ' unchanged.
        MyBase.InnerList.Remove(QuickTask)
    End Sub

#Region " Indexer "
    Default Public Property Item(ByVal Index As Integer) As QuickTask
        Get
            Return MyBase.InnerList(Index)
        End Get
        Set(ByVal Value As QuickTask)
            ' Writing through InnerList skips CollectionBase's OnSet and OnValidate hooks.
            MyBase.InnerList(Index) = Value
        End Set
    End Property
#End Region

End Class

Public Class QuickTask
    Implements IComparable

    ''' <summary>
    ''' Priorities of the permission management's tasks: setting up comes first, the daily tasks later.
    ''' </summary>
    Public Enum TopicIDConstants
        SecureComputer = 4
        CreateRightsSet = 5
        GiveRightsSetToComputers = 6
        GiveRightstToUsers = 7
        EnableInternetSharing = 110
        CreateSharedFolder = 111
        ShareFolder = 112
        StartProgramCentrally = 113
        WorkWithPrograms = 114
    End Enum

    Private _Category As String     'Ordner
    Private _SubCategory As String  'Kategorie
    Private _Name As String         'Angezeigter Name
    Private _Target As HelpContent  'Seite zu der extern verlinkt werden soll
    Private _Priority As Integer    'Priorität

    Public Sub New(ByVal Category As String, ByVal SubCategory As String, ByVal Name As String, ByVal Target As HelpContent, ByVal Priority As Integer)
        'Maximale länge von Category: 19 Zeichen
        'Maximale Länge von SubCategory: 20 Zeichen

        _Category = Category
        _Name = Name
        _SubCategory = SubCategory
        _Target = Target
        _Priority = Priority
    End Sub

#Region " Eigenschaften "
    ReadOnly Property Category() As String
        Get
            Return _Category
        End Get
    End Property
    ReadOnly Property SubCategory() As String
        Get
            Return _SubCategory
        End Get
    End Property
    ReadOnly Property Name() As String
        Get
            Return _Name
        End Get
    End Property
    ReadOnly Property Target() As HelpContent
        Get
            Return _Target
        End Get
    End Property
    ReadOnly Property Priority() As Integer
        Get
            Return _Priority
        End Get
    End Property
#End Region

#Region " IComparable "
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        ' Subtracts priorities: 3 against 7 gives -4, so this entry sorts first. Any other object,
        ' Nothing included, makes the function return its default 0, i.e. equal.
        If TypeOf obj Is QuickTask Then Return Me.Priority - CType(obj, QuickTask).Priority
    End Function
#End Region

End Class
End Namespace
