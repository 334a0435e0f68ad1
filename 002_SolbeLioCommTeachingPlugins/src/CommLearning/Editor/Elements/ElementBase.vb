Namespace CommLearning.Editor.Elements
Public MustInherit Class ElementBase

#Region "Variables"

    ''' <summary>
    ''' Created lazily by the BinData getter. In the base class, reading the property therefore
    ''' never yields Nothing, even after Nothing has been assigned.
    ''' </summary>
    Private _BinData As SortedList
    Private _Unit As Unit
    Private _Visible As Boolean = True

    Private _Connection As ICLConnection
    Private _Player As ICLConnection

#End Region

#Region "Properties"

    ''' <summary>
    ''' Stored as the element's type marker in the .cl file. LoadPage compares it with the tags of
    ''' the prototypes in TagList.
    ''' </summary>
    Public MustOverride ReadOnly Property Tag() As String

    Public MustOverride Property Name() As String

    Public Overridable Property BinData() As SortedList
        Get
            If _BinData Is Nothing Then _BinData = New SortedList
            Return _BinData
        End Get
        Set(ByVal Value As SortedList)
            _BinData = Value
        End Set
    End Property

    Public Overridable ReadOnly Property MustBeAloneOnPage() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overridable ReadOnly Property MustBeFirstOnPage() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overridable ReadOnly Property MustBeLastOnPage() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overridable ReadOnly Property Highlander() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Property CurrentUnit() As Unit
        Get
            Return _Unit
        End Get
        Set(ByVal Value As Unit)
            _Unit = Value
        End Set
    End Property

    Public Overridable ReadOnly Property Description() As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' By default no settings are kept. GetPageData writes this as an empty block, and values
    ''' assigned by LoadPage are discarded unless a subclass overrides the property.
    ''' </summary>
    Public Overridable Property Settings() As Byte()
        Get
            Return Nothing
        End Get
        Set(ByVal value As Byte())
        End Set
    End Property


#End Region

#Region "Virtuals"

    Public MustOverride Function GetCreateForm() As SolbeLio.CommTeaching.Docking.DockChild

    Public MustOverride Function GetTag(ByVal IsPreview As Boolean, ByVal IsWBT As Boolean) As String

    ''' <summary>
    ''' LoadPage calls this on a prototype from TagList to get a new element, which it then fills
    ''' from the file.
    ''' </summary>
    Public MustOverride Function CreateInstance() As ElementBase

#End Region

#Region "Events"

    Public Event DrawStat(ByVal Group As CommGroup.CommGroupPlugin.Group, ByVal Member As CommGroup.CommGroupPlugin.Group.Member, ByVal IsGroup As Boolean, ByVal Units() As Unit, ByRef CurPagePos As Single, ByVal Page As System.Drawing.Printing.PrintPageEventArgs)

    Public Overridable Sub ClosingCreateForm()

    End Sub


    ''' <summary>
    ''' CurPagePos is passed ByRef, so handlers can move the print position forward and the caller
    ''' sees the new value.
    ''' </summary>
    Public Sub OnDrawStat(ByVal Group As CommGroup.CommGroupPlugin.Group, ByVal Member As CommGroup.CommGroupPlugin.Group.Member, ByVal IsGroup As Boolean, ByVal Units() As Unit, ByRef CurPagePos As Single, ByVal Page As System.Drawing.Printing.PrintPageEventArgs)
        RaiseEvent DrawStat(Group, Member, IsGroup, Units, CurPagePos, Page)
    End Sub

#End Region

#Region "Visible"

    Public Overridable Property Visible() As Boolean
        Get
            Return _Visible
        End Get
        Set(ByVal Value As Boolean)
            _Visible = Value
        End Set
    End Property

#End Region

#Region "Siteswitching"

    Public Event SiteNavigation(ByVal URL As String, ByVal PostData As Object, ByRef Cancel As Boolean)

    ''' <summary>
    ''' Any exception thrown by a handler is swallowed. Cancel keeps whatever value a handler set
    ''' before the error.
    ''' </summary>
    Public Sub OnSiteNavigation(ByVal URL As String, ByVal PostData As Object, ByRef Cancel As Boolean)

        Try

            RaiseEvent SiteNavigation(URL, PostData, Cancel)

        Catch x As Exception
        End Try

    End Sub

#End Region


#Region "Connection"

    Public Property Connection() As ICLConnection
        Get
            Return _Connection
        End Get
        Set(ByVal Value As ICLConnection)
            _Connection = Value
        End Set
    End Property

    Public Property Player() As ICLConnection
        Get
            Return _Player
        End Get
        Set(ByVal Value As ICLConnection)
            _Player = Value
        End Set
    End Property

#End Region


#Region "Changedstatus"

    ''' <summary>
    ''' Always True unless a subclass overrides it.
    ''' </summary>
    Public Overridable ReadOnly Property HasChanged() As Boolean
        Get
            Return True
        End Get
    End Property

#End Region

End Class
End Namespace
