Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking

Namespace PermissionManagement
    ''' <summary>
    ''' Room view screen "Berechtigungen": the right set each computer reports.
    ''' </summary>
    Friend NotInheritable Class RoomviewPropPanel
        Inherits Roomview.ComputerScreen

        Private ReadOnly Myc As PermissionManagementPlugin
        Private PCName As String
        Private ReadOnly Info As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}

        Public Sub New(ByVal Mycs As PermissionManagementPlugin)
            MyBase.New()
            Myc = Mycs
            pnlScreen.Controls.Add(Info)
        End Sub

        Public Overrides ReadOnly Property ScreenName() As String
            Get
                Return "Berechtigungen"
            End Get
        End Property

        Public Overrides Function GetInstanceOfMySelf() As Roomview.ComputerScreen
            Return New RoomviewPropPanel(Myc)
        End Function

        Public Overrides Sub OnShow(ByVal PCName As String, ByVal Connected As Boolean)
            Me.PCName = PCName
            Dim Current As RightSet = Nothing
            For Each R As RightSet In Myc.RightSets
                If R.ComputersLoadedOn.ContainsKey(PCName) Then Current = R
            Next
            If Myc.DefaultUser.ComputersLoadedOn.ContainsKey(PCName) Then Current = Myc.DefaultUser
            Changed(Nothing, Current)
            AddHandler Myc.RightSetChanged, AddressOf Changed
        End Sub

        Private Sub Changed(ByVal Socket As CommSocket, ByVal R As RightSet)
            If Socket IsNot Nothing AndAlso Socket.OwnKey <> PCName Then Exit Sub
            Info.Text = "Berechtigung:" & ControlChars.CrLf & If(R Is Nothing, "(unbekannt)", R.Name)
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            RemoveHandler Myc.RightSetChanged, AddressOf Changed
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>
    ''' Room view screen "Programmstarter": the program the program starter runs on each computer.
    ''' </summary>
    Friend NotInheritable Class ProgStarterPanel
        Inherits Roomview.ComputerScreen

        Private ReadOnly Myc As PermissionManagementPlugin
        Private PCName As String
        Private ReadOnly Info As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}

        Public Sub New(ByVal Mycs As PermissionManagementPlugin)
            MyBase.New()
            Myc = Mycs
            pnlScreen.Controls.Add(Info)
        End Sub

        Public Overrides ReadOnly Property ScreenName() As String
            Get
                Return "Programmstarter"
            End Get
        End Property

        Public Overrides Function GetInstanceOfMySelf() As Roomview.ComputerScreen
            Return New ProgStarterPanel(Myc)
        End Function

        Public Overrides Sub OnShow(ByVal PCName As String, ByVal Connected As Boolean)
            Me.PCName = PCName
            Changed(Nothing, CStr(Myc.LaunchedPrograms(PCName)))
            AddHandler Myc.ProgramChanged, AddressOf Changed
        End Sub

        Private Sub Changed(ByVal Socket As CommSocket, ByVal ProgName As String)
            If Socket IsNot Nothing AndAlso Socket.OwnKey <> PCName Then Exit Sub
            Info.Text = "Programm:" & ControlChars.CrLf & If(ProgName = "", "(keines)", ProgName)
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            RemoveHandler Myc.ProgramChanged, AddressOf Changed
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Namespace
