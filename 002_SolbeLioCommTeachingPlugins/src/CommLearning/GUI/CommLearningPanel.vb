Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking

Namespace CommLearning.GUI
    ''' <summary>
    ''' The room view's tile of a computer on which e-learning runs: it shows the page the pupil
    ''' has open, asked for with "GetCurUnit" and answered through CurUnitForPCChanged.
    ''' </summary>
    Public Class CommLearningPanel
        Inherits Plugins.Roomview.ComputerScreen

        Private WithEvents Connection As CommLearningPlugin
        Private WithEvents lblUnit As New Label
        Private PCName As String

        Public Sub New(ByVal Con As CommLearningPlugin)
            MyBase.New()
            Connection = Con
            lblUnit.Dock = DockStyle.Fill
            lblUnit.Text = "E-Learning gestartet."
            pnlScreen.Controls.Add(lblUnit)
        End Sub

        Public Overrides Function GetInstanceOfMySelf() As Plugins.Roomview.ComputerScreen
            Return New CommLearningPanel(Connection)
        End Function

        Public Overrides ReadOnly Property ScreenName() As String
            Get
                Return "E-Learning"
            End Get
        End Property

        Public Overrides Sub OnShow(ByVal PCName As String, ByVal Connected As Boolean)
            Me.PCName = PCName
            AskCurUnit()
        End Sub

        Public Overrides Sub OnDisconnect()
            lblUnit.Text = "Nicht verbunden."
        End Sub

        ''' <summary>
        ''' A click asks the pupil's computer again for the page it shows.
        ''' </summary>
        Private Sub AskCurUnit() Handles lblUnit.Click
            Dim PC As CommSocket = Connection.BasePlugin.GetComputer(PCName)
            If PC IsNot Nothing Then PC.SendSomething(New Command("GetCurUnit", "", Connection.Name, False), PC.StandardRemoteEndPoint, Connection.Name)
        End Sub

        Private Sub Connection_CurUnitForPCChanged(ByVal CurUnit As String, ByVal PC As String) Handles Connection.CurUnitForPCChanged
            If PC <> PCName OrElse lblUnit.IsDisposed Then Exit Sub
            If lblUnit.InvokeRequired Then
                lblUnit.BeginInvoke(New Action(Of String, String)(AddressOf Connection_CurUnitForPCChanged), CurUnit, PC)
            ElseIf CurUnit = "" Then
                lblUnit.Text = "E-Learning gestartet."
            Else
                lblUnit.Text = "E-Learning: " & CurUnit
            End If
        End Sub
    End Class
End Namespace
