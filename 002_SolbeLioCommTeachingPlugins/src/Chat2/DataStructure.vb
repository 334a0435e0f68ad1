' Holds plain data records for chat rooms: ChatInfo carries a room's name, password and history
' text, while ChatWindow and ChatConnection each pair a ChatInfo reference with a ChatEditor or a
' CommSocketList, so a History change is seen through every record holding that same ChatInfo.
Imports SolbeLio.CommTeaching.Plugins.CommBase

Namespace Chat2

    Public Class ChatInfo

        Private _RoomName As String
        Private _Password As String
        Private _History As String

        ''' <summary>
        ''' Arguments are stored as given, with no checks, so any of them may be Nothing.
        ''' </summary>
        Public Sub New(ByVal Name As String, ByVal Password As String, ByVal History As String)

            _History = History
            _Password = Password
            _RoomName = Name

        End Sub

        Public ReadOnly Property RoomName() As String
            Get
                Return _RoomName
            End Get
        End Property

        Public ReadOnly Property Password() As String
            Get
                Return _Password
            End Get
        End Property

        ''' <summary>
        ''' History is the only member writable after construction; RoomName and Password stay as
        ''' the constructor set them.
        ''' </summary>
        Public Property History() As String
            Get
                Return _History
            End Get
            Set(ByVal Value As String)
                _History = Value
            End Set
        End Property

    End Class

    Public Class ChatWindow

        Private _Room As ChatInfo
        Private _Window As ChatEditor

        ''' <summary>
        ''' Keeps the references passed in rather than copies.
        ''' </summary>
        Public Sub New(ByVal Room As ChatInfo, ByVal Window As ChatEditor)

            _Room = Room
            _Window = Window

        End Sub

        Public ReadOnly Property Room() As ChatInfo
            Get
                Return _Room
            End Get
        End Property

        Public ReadOnly Property Window() As ChatEditor
            Get
                Return _Window
            End Get
        End Property
    End Class

    Public Class ChatConnection

        Private _Room As ChatInfo
        Private _ClientList As CommSocketList

        ''' <summary>
        ''' The room and client list are set only here and never replaced.
        ''' </summary>
        Public Sub New(ByVal Room As ChatInfo, ByVal ClientList As CommSocketList)

            _Room = Room
            _ClientList = ClientList

        End Sub

        Public ReadOnly Property Room() As ChatInfo
            Get
                Return _Room
            End Get
        End Property

        Public ReadOnly Property ClientList() As CommSocketList
            Get
                Return _ClientList
            End Get
        End Property

    End Class

End Namespace
