Imports System.Net
Imports SolbeLio.CommTeaching.PluginIFace
Imports SolbeLio.CommTeaching.Engine.Networking
Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking
Imports SolbeLio.CommTeaching.Plugins.CommBase
Imports SolbeLio.CommTeaching.Plugins.SoftWare

Namespace RemoteControl
    ''' <summary>
    ''' Demonstration and remote control: a presenter's screen is shown on viewers, and one viewer
    ''' may control the presenter. The teacher's plugin runs the sessions through these Commands
    ''' over the plugin link:
    ''' <list type="bullet">
    ''' <item>"Serve" (RC, Port) to a pupil that presents: its user is asked (RCRequest); it answers
    ''' "Served" (Accepted, Width, Height) and captures its screen (DemoService).</item>
    ''' <item>"View" (MasterName, Port, Width, Height, Control, FullScreen, CanExit, CanChange) to a
    ''' viewer, which opens a Viewer.</item>
    ''' <item>"StopServe" (answered by "Stopped") and "StopView" end them; a pupil's viewer that
    ''' leaves sends "Left".</item>
    ''' <item>"Input" (Kind, Key, X, Y) carries the controller's mouse and keys to the controlled
    ''' computer; a pupil's goes through the teacher.</item>
    ''' </list>
    ''' The picture itself goes from DemoService to the viewers by multicast (PortServant.DemoGroup,
    ''' DemoPort).
    ''' </summary>
    Partial Public NotInheritable Class RemoteControlPlugin
        Inherits PluginPrototypes.CommPluginPrototype

        Private NotInheritable Class SessionOptions
            Public MasterName As String
            Public BasePort As Integer
            Public FullScreen, CanExit, CanChange As Boolean
        End Class

        Friend SoftPlug As SoftPlugin
        Friend WithEvents BasePlug As BasePlugin
        Friend CommandList As CommandList.CommandListPlugin
        ''' <summary>The teacher's tasks (made in RemoteControlPlugin.Tasks.vb).</summary>
        Friend WithEvents CmdStartDemo, CmdStartRC, CmdStartExtendedDemo, CmdStopDemos As CommandList.CommandListPlugin.Command

        Public Event SessionListChanged()

        Private _MasterCollection As New ArrayList
        Private _LocalDemoService As DemoService
        Private _LocalEP As New IPEndPoint(IPAddress.Any, 0)
        Private Options As New Hashtable
        Private Viewers As New ArrayList
        Private SessionCount As Integer
        Private Stopping As StoppingDemo

        Public Shared ReadOnly Property DefaultName() As String
            Get
                Return "SolbeLio.CommTeaching.Plugins.RemoteControl.RemoteControlPlugin"
            End Get
        End Property

        Public Overrides ReadOnly Property Name() As String
            Get
                Return DefaultName
            End Get
        End Property

        Public Overrides ReadOnly Property GUIName() As String
            Get
                Return "Demonstration und Fernsteuerung"
            End Get
        End Property

        Public Overrides ReadOnly Property Description() As String
            Get
                Return "Zeigt den Bildschirm eines Computers auf anderen Computern an und steuert Computer fern"
            End Get
        End Property

        ''' <summary>The sessions this teacher runs whose presenter is another computer (SessionInfo).</summary>
        Public ReadOnly Property MasterCollection() As ArrayList
            Get
                Return _MasterCollection
            End Get
        End Property

        ''' <summary>True while this computer presents.</summary>
        Public ReadOnly Property LocalServing() As Boolean
            Get
                Return _LocalDemoService IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property LocalDemoService() As DemoService
            Get
                Return _LocalDemoService
            End Get
        End Property

        ''' <summary>Stands for this computer in a session's clients and as its controller.</summary>
        Public ReadOnly Property LocalEP() As IPEndPoint
            Get
                Return _LocalEP
            End Get
        End Property

#Region " Plugin "

        Public Overrides Sub OnInsert()
            SoftPlug = CType(PluginInterface.GetPlugin(SoftPlugin.DefaultName), SoftPlugin)
            BasePlug = CType(PluginInterface.GetPlugin(BasePlugin.DefaultName), BasePlugin)
            If SoftPlug.IsAdminSoftware Then AddTasks()
        End Sub

        Public Overrides Sub OnBeforeRemove()
            EndAll()
            If SoftPlug.IsAdminSoftware Then RemoveTasks()
            SoftPlug = Nothing
            BasePlug = Nothing
        End Sub

        Public Overrides Sub OnOtherPluginInserted(ByVal Plugin As Plugin)
            OtherPluginInserted(Plugin)
        End Sub

        Public Overrides Sub OnOtherPluginBeforeRemove(ByVal Plugin As Plugin)
            OtherPluginBeforeRemove(Plugin)
        End Sub

        ''' <summary>The teacher's tasks, start and stop panels and help (RemoteControlPlugin.Tasks.vb).</summary>
        Partial Private Sub AddTasks()
        End Sub

        Partial Private Sub RemoveTasks()
        End Sub

        Partial Private Sub OtherPluginInserted(ByVal Plugin As Plugin)
        End Sub

        Partial Private Sub OtherPluginBeforeRemove(ByVal Plugin As Plugin)
        End Sub

        ''' <summary>A pupil whose teacher went away ends what it presents and views.</summary>
        Private Sub BasePlug_TeacherAvailable(ByVal IsAvailable As Boolean, ByVal Teacher As IPEndPoint) Handles BasePlug.TeacherAvailable
            If Not IsAvailable Then EndAll()
        End Sub

        Private Sub EndAll()
            StopSessions(CType(MasterCollection.ToArray(GetType(SessionInfo)), SessionInfo()), False)
            StopSessions(New SessionInfo() {Nothing}, False)
            CloseViewers(Nothing)
        End Sub

#End Region

#Region " Starting and stopping (teacher) "

        ''' <summary>
        ''' Starts a session: the presenter (DemoTeacher, or this computer) shows its screen to the
        ''' viewers (DemoUsers' computers, and this one if LocalIsViewer or LocalIsController); this
        ''' computer (LocalIsController) or RemoteControlClient (RemoteIsController) controls it.
        ''' </summary>
        Public Sub StartUniDemo(ByVal DemoUsers As ArrayList, ByVal DemoTeacher As CommSocket, ByVal LocalIsPresenter As Boolean, _
                                ByVal LocalIsViewer As Boolean, ByVal LocalIsController As Boolean, ByVal RemoteIsController As Boolean, _
                                ByVal RemoteControlClient As CommSocket, ByVal FullScreen As Boolean, ByVal CanExit As Boolean, ByVal CanChange As Boolean)
            Dim Clients As New ArrayList
            For Each Sock As CommSocket In DemoUsers
                If Not Clients.Contains(Sock.StandardRemoteEndPoint) Then Clients.Add(Sock.StandardRemoteEndPoint)
            Next
            Dim Controller As IPEndPoint = Nothing
            If RemoteIsController AndAlso RemoteControlClient IsNot Nothing Then Controller = RemoteControlClient.StandardRemoteEndPoint
            If LocalIsController Then Controller = LocalEP
            If (LocalIsViewer OrElse LocalIsController) AndAlso Not LocalIsPresenter Then Clients.Add(LocalEP)

            Dim Opt As New SessionOptions
            Opt.BasePort = PortServant.DemoPort + 10 * (SessionCount Mod 8)
            SessionCount += 1
            Opt.FullScreen = FullScreen
            Opt.CanExit = CanExit
            Opt.CanChange = CanChange

            If LocalIsPresenter Then
                StopSessions(New SessionInfo() {Nothing}, False)
                Opt.MasterName = SystemInformation.ComputerName
                _LocalDemoService = New DemoService(Clients, Controller IsNot Nothing, Opt.BasePort)
                For Each Client As IPEndPoint In Clients
                    OpenView(Client, Nothing, Opt, Screen.PrimaryScreen.Bounds.Size, Client.Equals(Controller))
                Next
            Else
                Opt.MasterName = DemoTeacher.OwnKey
                Dim Presenter As IPEndPoint = DemoTeacher.StandardRemoteEndPoint
                Dim Session As New SessionInfo(Clients, Presenter, If(Controller Is Nothing, Nothing, Presenter), Controller)
                MasterCollection.Add(Session)
                Options(Session) = Opt
                SendSomething(Command.FromData("Serve", Name, New Argument("RC", If(Controller Is Nothing, "0", "1")), _
                                               New Argument("Port", CStr(Opt.BasePort))), Presenter)
            End If
            RaiseEvent SessionListChanged()
        End Sub

        ''' <summary>Ends the sessions; Nothing stands for the one this computer presents.</summary>
        Public Sub StopUniDemo(ByVal Sessions As SessionInfo())
            StopSessions(Sessions, True)
        End Sub

        ''' <summary>WaitForPresenter shows StoppingDemo until a presenting pupil has stopped.</summary>
        Private Sub StopSessions(ByVal Sessions As SessionInfo(), ByVal WaitForPresenter As Boolean)
            For Each Session As SessionInfo In Sessions
                If Session Is Nothing Then
                    If _LocalDemoService Is Nothing Then Continue For
                    Dim Service As DemoService = _LocalDemoService
                    _LocalDemoService = Nothing
                    Service.Stop()
                    For Each Client As IPEndPoint In Service.ClientIPEndPoints
                        StopView(Client, Nothing)
                    Next
                ElseIf MasterCollection.Contains(Session) Then
                    MasterCollection.Remove(Session)
                    Options.Remove(Session)
                    For Each Client As IPEndPoint In Session.Clients
                        StopView(Client, Session.DemoHoster)
                    Next
                    SendSomething(Command.FromData("StopServe", Name), Session.DemoHoster)
                    If WaitForPresenter Then
                        Stopping = New StoppingDemo
                        Stopping.ShowDialog()
                        Stopping.Dispose()
                        Stopping = Nothing
                    End If
                End If
            Next
            RaiseEvent SessionListChanged()
        End Sub

        Private Sub OpenView(ByVal Client As IPEndPoint, ByVal Master As IPEndPoint, ByVal Opt As SessionOptions, ByVal Resolution As Size, ByVal Control As Boolean)
            If Client Is LocalEP Then
                Viewers.Add(New Viewer(Me, Master, Opt.MasterName, Opt.BasePort, Resolution, Control, Opt.FullScreen, Opt.CanExit, Opt.CanChange))
            Else
                SendSomething(Command.FromData("View", Name, New Argument("MasterName", Opt.MasterName), New Argument("Port", CStr(Opt.BasePort)), _
                                               New Argument("Width", CStr(Resolution.Width)), New Argument("Height", CStr(Resolution.Height)), _
                                               New Argument("Control", Flag(Control)), New Argument("FullScreen", Flag(Opt.FullScreen)), _
                                               New Argument("CanExit", Flag(Opt.CanExit)), New Argument("CanChange", Flag(Opt.CanChange))), Client)
            End If
        End Sub

        Private Sub StopView(ByVal Client As IPEndPoint, ByVal Master As IPEndPoint)
            If Client Is LocalEP Then
                CloseViewers(Master)
            Else
                SendSomething(Command.FromData("StopView", Name), Client)
            End If
        End Sub

        ''' <summary>Closes the local viewers of the presenter Master, all of them for Nothing.</summary>
        Private Sub CloseViewers(ByVal Master As IPEndPoint)
            For Each V As Viewer In Viewers.ToArray()
                If Master Is Nothing OrElse Master.Equals(V.Master) Then
                    Viewers.Remove(V)
                    V.Exit()
                End If
            Next
        End Sub

        ''' <summary>A viewer has left its session: a session without viewers ends.</summary>
        Private Sub ClientLeft(ByVal Client As IPEndPoint, ByVal Master As IPEndPoint)
            If _LocalDemoService IsNot Nothing AndAlso Master Is Nothing AndAlso _LocalDemoService.ClientIPEndPoints.Contains(Client) Then
                _LocalDemoService.ClientIPEndPoints.Remove(Client)
                If _LocalDemoService.ClientIPEndPoints.Count = 0 Then StopSessions(New SessionInfo() {Nothing}, False)
            End If
            For Each Session As SessionInfo In MasterCollection.ToArray()
                If (Master Is Nothing OrElse Master.Equals(Session.DemoHoster)) AndAlso Session.Clients.Contains(Client) Then
                    Session.Clients.Remove(Client)
                    If Session.Clients.Count = 0 Then StopSessions(New SessionInfo() {Session}, False)
                End If
            Next
            RaiseEvent SessionListChanged()
        End Sub

        Private Function FindSession(ByVal Presenter As IPEndPoint) As SessionInfo
            For Each Session As SessionInfo In MasterCollection
                If Session.DemoHoster.Equals(Presenter) Then Return Session
            Next
            Return Nothing
        End Function

        Private Shared Function Flag(ByVal Value As Boolean) As String
            Return If(Value, "1", "0")
        End Function

#End Region

#Region " Viewers "

        ''' <summary>Called by a viewer that has ended.</summary>
        Friend Sub ViewerEnded(ByVal Ended As Viewer)
            If Not Viewers.Contains(Ended) Then Return
            Viewers.Remove(Ended)
            If SoftPlug.IsAdminSoftware Then
                ClientLeft(LocalEP, Ended.Master)
            Else
                SendSomething(Command.FromData("Left", Name), BasePlug.Teacher)
            End If
        End Sub

#End Region

#Region " Control channel "

        Public Overrides Sub ItemArrival(ByVal Item As CommTeachingSendableType, ByVal SenderSocket As CommSocket)
            Dim Cmd As Command = TryCast(Item, Command)
            If Cmd Is Nothing Then Return
            Dim From As IPEndPoint = If(SoftPlug.IsAdminSoftware, SenderSocket.StandardRemoteEndPoint, Item.Sender)

            Select Case Cmd.CommandCode
                Case "Serve"
                    Dim IsRC As Boolean = Cmd.Arguments("RC").Value = "1"
                    Dim Accepted As Boolean = Consent(IsRC)
                    If Accepted Then
                        StopSessions(New SessionInfo() {Nothing}, False)
                        _LocalDemoService = New DemoService(New ArrayList, IsRC, CInt(Cmd.Arguments("Port").Value))
                    End If
                    Dim Resolution As Size = Screen.PrimaryScreen.Bounds.Size
                    SendSomething(Command.FromData("Served", Name, New Argument("Accepted", Flag(Accepted)), _
                                                   New Argument("Width", CStr(Resolution.Width)), New Argument("Height", CStr(Resolution.Height))), From)

                Case "Served"
                    Dim Session As SessionInfo = FindSession(From)
                    If Session Is Nothing Then Return
                    If Cmd.Arguments("Accepted").Value <> "1" Then
                        MasterCollection.Remove(Session)
                        Options.Remove(Session)
                        RaiseEvent SessionListChanged()
                        MsgBox("Der Benutzer des Computers " & SenderSocket.OwnKey & " hat die Aufforderung abgelehnt.", MsgBoxStyle.Exclamation, "Aufforderung abgelehnt")
                        Return
                    End If
                    Dim Resolution As New Size(CInt(Cmd.Arguments("Width").Value), CInt(Cmd.Arguments("Height").Value))
                    For Each Client As IPEndPoint In Session.Clients
                        OpenView(Client, From, CType(Options(Session), SessionOptions), Resolution, Client.Equals(Session.ControllingComputer))
                    Next

                Case "View"
                    CloseViewers(Nothing)
                    Viewers.Add(New Viewer(Me, From, Cmd.Arguments("MasterName").Value, CInt(Cmd.Arguments("Port").Value), _
                                           New Size(CInt(Cmd.Arguments("Width").Value), CInt(Cmd.Arguments("Height").Value)), _
                                           Cmd.Arguments("Control").Value = "1", Cmd.Arguments("FullScreen").Value = "1", _
                                           Cmd.Arguments("CanExit").Value = "1", Cmd.Arguments("CanChange").Value = "1"))

                Case "StopServe"
                    StopSessions(New SessionInfo() {Nothing}, False)
                    SendSomething(Command.FromData("Stopped", Name), From)

                Case "Stopped"
                    Dim Dialog As StoppingDemo = Stopping
                    If Dialog IsNot Nothing AndAlso Dialog.IsHandleCreated Then
                        Dialog.BeginInvoke(New MethodInvoker(Sub()
                                                                 Dialog.CanClose = True
                                                                 Dialog.DialogResult = DialogResult.OK
                                                             End Sub))
                    End If

                Case "StopView"
                    CloseViewers(Nothing)

                Case "Left"
                    ClientLeft(From, Nothing)

                Case "Input"
                    If _LocalDemoService IsNot Nothing AndAlso _LocalDemoService.IsRC AndAlso _
                       (Not SoftPlug.IsAdminSoftware OrElse _LocalDemoService.ClientIPEndPoints.Contains(From)) Then
                        RemoteInput.Inject(Cmd)
                    ElseIf SoftPlug.IsAdminSoftware Then
                        ' A pupil's viewer controls another pupil: on to that one.
                        For Each Session As SessionInfo In MasterCollection
                            If From.Equals(Session.ControllingComputer) Then SendSomething(Cmd, Session.ControlledComputer)
                        Next
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Asks the user whether this computer may present (IsRC: be remote controlled); "don't ask
        ''' again" is kept in the configuration and answers yes from then on.
        ''' </summary>
        Private Function Consent(ByVal IsRC As Boolean) As Boolean
            Dim Key As String = If(IsRC, "AcceptRC", "AcceptDemo")
            Dim Data As Byte()
            SoftPlug.LoadFromConfig(Data, Name, Key)
            If Data IsNot Nothing Then Return True

            Dim Request As New RCRequest
            Request.lblDemo.Visible = Not IsRC
            Request.lblRemote.Visible = IsRC
            Request.Text &= If(IsRC, "Fernsteuerung", "Demonstration")
            Request.TopMost = True
            Dim Accepted As Boolean = Request.ShowDialog() = DialogResult.OK
            If Accepted AndAlso Request.cboAgain.Checked Then
                SoftPlug.SaveIntoConfig(Name, Key, New Byte() {1})
                SoftPlug.SaveCurrentConfig()
            End If
            Request.Dispose()
            Return Accepted
        End Function

#End Region

    End Class
End Namespace
