Imports SolbeLio.CommTeaching.Plugins.Roomview

Namespace CommGroup.GUI.GroupPanel
    ''' <summary>
    ''' The room view's tile of a computer in a course: it shows the member logged on there and a
    ''' link that starts the course on this computer or ends it (ShowLogonBalloon/ShowLogoffBalloon).
    ''' </summary>
    Public Class GroupPanel
        Inherits ComputerScreen

        Private WithEvents Connection As CommGroupPlugin
        Private lblMember As New Label
        Private WithEvents lnkLogon As New LinkLabel
        Private PCName As String

        Public Sub New(ByVal Connection As CommGroupPlugin)
            MyBase.New()
            Me.Connection = Connection
            lblMember.SetBounds(0, 0, 96, 48)
            lnkLogon.SetBounds(0, 52, 96, 16)
            pnlScreen.Controls.Add(lblMember)
            pnlScreen.Controls.Add(lnkLogon)
        End Sub

        Public Overrides Function GetInstanceOfMySelf() As ComputerScreen
            Return New GroupPanel(Connection)
        End Function

        Public Overrides ReadOnly Property ScreenName() As String
            Get
                Return "Gruppenansicht"
            End Get
        End Property

        Public Overrides Sub OnShow(ByVal PCName As String, ByVal Connected As Boolean)
            Me.PCName = PCName
            ShowMember()
        End Sub

        Public Overrides Sub OnConnect()
            ShowMember()
        End Sub

        Public Overrides Sub OnDisconnect()
            lblMember.Text = "Nicht verbunden."
            lnkLogon.Visible = False
        End Sub

        Private Sub ShowMember()
            Dim PC As Engine.Networking.CommNetworking.CommSocket = Connection.BasePlugin.GetComputer(PCName)
            If PC Is Nothing Then
                OnDisconnect()
                Return
            End If
            Dim Member As CommGroupPlugin.Group.Member = Connection.GetMemberForComputer(PC)
            If Member Is Nothing Then
                lblMember.Text = "Kein Mitglied angemeldet."
                lnkLogon.Text = "Kurs starten"
            Else
                lblMember.Text = "Mitglied: " & Member.Name & ControlChars.CrLf & "Gruppe: " & Member.Parent.Name
                lnkLogon.Text = "Kurs beenden"
            End If
            lnkLogon.Visible = True
        End Sub

        Private Sub Connection_RemoteLogon(ByVal computer As Engine.Networking.CommNetworking.CommSocket, ByVal member As CommGroupPlugin.Group.Member) Handles Connection.RemoteLogon, Connection.RemoteReLogon
            If computer.OwnKey = PCName Then ShowMember()
        End Sub

        Private Sub Connection_RemoteLogoff(ByVal computer As Engine.Networking.CommNetworking.CommSocket, ByVal member As CommGroupPlugin.Group.Member, ByVal computerAvailable As Boolean) Handles Connection.RemoteLogoff
            If computer.OwnKey = PCName AndAlso Not IsDisposed Then ShowMember()
        End Sub

        Private Sub lnkLogon_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lnkLogon.LinkClicked
            If lnkLogon.Text = "Kurs starten" Then
                Connection.ShowLogonBalloon(PCName)
            Else
                Connection.ShowLogoffBalloon(PCName)
            End If
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then Connection = Nothing
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Namespace
