Imports System.Net
Imports System.Threading
Imports System.Collections.Concurrent
Imports SolbeLio.CommTeaching.Engine.Networking
Imports SolbeLio.CommTeaching.Engine.Networking.Authorization
Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking
Imports SolbeLio.CommTeaching.Plugins.CommBase.PluginPrototypes
Imports SolbeLio.CommTeaching.Plugins.SoftWare

Namespace Plugins.CommBase
    ''' <summary>
    ''' Holds the connections. In the admin software (teacher) there is one CommSocket per
    ''' computer, keyed by its name; on a pupil PC there is one listening CommSocket under the key
    ''' "Teacher" that accepts one teacher at a time. Arriving items go to the plugin named by
    ''' their DestinationPlugin, and all events are raised on the UI thread.
    ''' </summary>
    Public NotInheritable Class BasePlugin
        Inherits CommPluginPrototype
        Implements ICommSocketEvent

        Public Class ComputerAlreadyAddedException
            Inherits Exception
        End Class

        Public Class CouldntResolveException
            Inherits Exception
        End Class

        Public Enum ComputerStateChangedEnumeration
            Added
            Removed
            LoggedOn
            LoggedOff
            LostComputer
            ComputerDisconnected = LostComputer
        End Enum

        Public Event ComputerStateChanged(ByVal PC As CommSocket, ByVal ChangeType As ComputerStateChangedEnumeration)
        Public Event ConnectionStateChanged(ByVal Sender As CommSocket, ByVal Connection As IPEndPoint, ByVal IsConnected As Boolean)
        Public Event CertificationChanged(ByVal Socket As CommSocket)
        Public Event EngineError(ByVal Sender As CommSocket, ByVal Connection As IPEndPoint, ByVal ErrorCode As WinsockErrorCodeConstants)
        Public Event TeacherAvailable(ByVal IsAvailable As Boolean, ByVal Teacher As IPEndPoint)

        'Codes of the messages this plugin exchanges with its twin
        Private Const TeacherKey As String = "Teacher"
        Private Const MsgLogonState As String = "LogonState"
        Private Const MsgCertificate As String = "Certificate"
        Private Const MsgAnotherTeacher As String = "AnotherTeacherConnected"

        Private WithEvents SoftPlug As SoftPlugin
        Private _Connections As New CommSocketList
        Private _Teacher As IPEndPoint
        Private ViewMnu As New Crownwood.Magic.Menus.MenuCommand("Ansicht")
        Private WorkQueue As New BlockingCollection(Of DelegateArgsHolder)
        Private UIInvoker As Control
        Private Authorizer As MulticastAuthorizer
        Private OwnUIThread As Boolean
        Private OwnThread As Thread
        Private UIContext As New ApplicationContext

        Public Shared ReadOnly Property DefaultName() As String
            Get
                Return "SolbeLio.CommTeaching.Plugins.CommBase.BasePlugin"
            End Get
        End Property

        Public Overrides ReadOnly Property Name() As String
            Get
                Return DefaultName
            End Get
        End Property

        Public Overrides ReadOnly Property GUIName() As String
            Get
                Return "Basisplugin"
            End Get
        End Property

        Public Overrides ReadOnly Property Description() As String
            Get
                Return "Stellt die Verbindungen zwischen Lehrer- und Schülercomputern her"
            End Get
        End Property

        Public Overrides ReadOnly Property ReloadOnNextStartup() As Boolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property Connections() As CommSocketList
            Get
                Return _Connections
            End Get
        End Property

        ''' <summary>
        ''' On a pupil PC: the endpoint of the connected teacher, Nothing while none is connected.
        ''' </summary>
        Public ReadOnly Property Teacher() As IPEndPoint
            Get
                Return _Teacher
            End Get
        End Property

        Public ReadOnly Property TeacherIsAvailable() As Boolean
            Get
                Return _Teacher IsNot Nothing
            End Get
        End Property

#Region " Plugin "

        Public Overrides Sub OnInsert()
            SoftPlug = DirectCast(PluginInterface.GetPlugin(SoftPlugin.DefaultName), SoftPlugin)

            ' Items are handled on the thread that inserts this plugin if it runs a message loop,
            ' otherwise on a message loop of its own. Mono clears MessageLoop when a modal dialog ends,
            ' so a window of this thread counts as its loop too.
            If Application.MessageLoop OrElse Application.OpenForms.Cast(Of Form).Any(Function(F) Not F.InvokeRequired) Then
                UIInvoker = New Control
                UIInvoker.Handle.ToInt64()
            Else
                OwnUIThread = True
                Dim Ready As New ManualResetEvent(False)
                Dim UIThread As New Thread(Sub()
                                               UIInvoker = New Form
                                               UIInvoker.Handle.ToInt64()
                                               Ready.Set()
                                               Application.Run(UIContext)
                                           End Sub)
                UIThread.IsBackground = True
                UIThread.SetApartmentState(ApartmentState.STA)
                UIThread.Start()
                OwnThread = UIThread
                Ready.WaitOne()
            End If
            Dim Worker As New Thread(AddressOf WorkerLoop)
            Worker.IsBackground = True
            Worker.Start()

            If SoftPlug.IsAdminSoftware Then
                SoftPlug.AddContent(SoftPlugin.ContentTypeEnum.Menu, ViewMnu)
            Else
                Dim Sock As New CommSocket(New IPEndPoint(IPAddress.Any, PortServant.StandardPort), Me, CommSocket.ServerModeConstants.RunsInServer)
                Sock.OwnKey = TeacherKey
                ' The certificate a teacher pushed is kept for the next start.
                Dim Cert As Byte()
                SoftPlug.LoadFromGlobalConfig(Cert, Name, MsgCertificate)
                If Cert IsNot Nothing Then Sock.Certificate = System.Text.Encoding.Unicode.GetString(Cert)
                _Connections.Add(TeacherKey, Sock)
                Sock.Start()
                ' Answers the discovery requests of teachers with the name they connect to:
                ' COMMTEACHING_HOSTNAME when set, else the computer's name.
                Dim Host As String = Environment.GetEnvironmentVariable("COMMTEACHING_HOSTNAME")
                Authorizer = New MulticastAuthorizer
                Authorizer.Start(If(Host = "", SystemInformation.ComputerName, Host), PortServant.StandardPort)
            End If
        End Sub

        Public Overrides Sub OnBeforeRemove()
            If SoftPlug.IsAdminSoftware Then SoftPlug.RemoveContent(SoftPlugin.ContentTypeEnum.Menu, ViewMnu)
            If Authorizer IsNot Nothing Then Authorizer.Stop()
            ' The sockets close after the sends already queued.
            For Each Sock As CommSocket In _Connections
                WorkerInvoke(New DelegateArgsHolder(New Action(AddressOf Sock.Stop), New Object() {}))
            Next
            _Connections.Clear()
            _Teacher = Nothing
            WorkQueue.CompleteAdding()
            ' The loop ends through its own (never shown) main form: under Mono, Application.ExitThread
            ' without one ends the loop of the thread that opened the first window.
            If OwnUIThread Then UIInvoker.BeginInvoke(New MethodInvoker(Sub()
                                                                            UIContext.MainForm = DirectCast(UIInvoker, Form)
                                                                            UIContext.ExitThread()
                                                                        End Sub))
            ' It has ended when the plugin is gone: a loop left running takes the X events another loop waits for.
            If OwnUIThread AndAlso Thread.CurrentThread IsNot OwnThread Then OwnThread.Join(5000)
        End Sub

        Public Sub AddSubMenu(ByVal Mnu As Crownwood.Magic.Menus.MenuCommand)
            ViewMnu.MenuCommands.Add(Mnu)
        End Sub

        Public Sub RemoveSubMenu(ByVal Mnu As Crownwood.Magic.Menus.MenuCommand)
            ViewMnu.MenuCommands.Remove(Mnu)
        End Sub

#End Region

#Region " Computers "

        Public Function ContainsComputer(ByVal Name As String) As Boolean
            Return _Connections.ContainsKey(Name)
        End Function

        ''' <summary>
        ''' Returns Nothing if no computer of that name was added.
        ''' </summary>
        Public Function GetComputer(ByVal Name As String) As CommSocket
            Return _Connections(Name)
        End Function

        ''' <summary>
        ''' Adds a computer under Name and connects to it (admin software).
        ''' </summary>
        Public Sub AddComputer(ByVal Name As String, ByVal EP As IPEndPoint, ByVal Certificate As String)
            If EP Is Nothing OrElse EP.Address Is Nothing Then Throw New CouldntResolveException
            If _Connections.ContainsKey(Name) Then Throw New ComputerAlreadyAddedException

            Dim Sock As New CommSocket(EP, Me, CommSocket.ServerModeConstants.RunsInAdminSoft)
            Sock.OwnKey = Name
            Sock.Certificate = Certificate
            _Connections.Add(Name, Sock)
            RaiseEvent ComputerStateChanged(Sock, ComputerStateChangedEnumeration.Added)
            Sock.Start()
            Sock.Connect()
        End Sub

        Public Sub RemoveComputer(ByVal Name As String)
            If Not _Connections.ContainsKey(Name) Then Return
            Dim Sock As CommSocket = _Connections(Name)
            _Connections.Remove(Name)
            RaiseEvent ComputerStateChanged(Sock, ComputerStateChangedEnumeration.Removed)
            WorkerInvoke(New DelegateArgsHolder(New Action(AddressOf Sock.Stop), New Object() {}))
        End Sub

        ''' <summary>
        ''' Sends the certificate to the computer, which keeps it and from then on accepts only
        ''' items sent with it; this side sends with it from now on.
        ''' </summary>
        Public Sub SecureClient(ByVal Socket As CommSocket, ByVal Certificate As String)
            Socket.SendSomething(New Message(MsgCertificate, Certificate), Name)
            Socket.Certificate = Certificate
        End Sub

        Public Function ComputerLoggedOn(ByVal Socket As CommSocket) As Boolean
            Return Socket.UserLoggedOn <> ""
        End Function

        ''' <summary>
        ''' Lets the user pick computers; Nothing on cancel.
        ''' </summary>
        Public Function GetSelection(ByVal Text As String, ByVal AllChecked As Boolean, ByVal SingleSelection As Boolean) As CommSocketList
            Return GUIExtensions.PCSelector.ShowAndReturnList(_Connections, AllChecked, SingleSelection, Text)
        End Function

#End Region

#Region " Pupil PC "

        ''' <summary>
        ''' Tells the teacher the user logged on here (empty when none) and the OS version.
        ''' </summary>
        Private Sub SendLogonState()
            Dim Sock As CommSocket = GetComputer(TeacherKey)
            Dim T As IPEndPoint = _Teacher
            If Sock Is Nothing OrElse T Is Nothing Then Return
            Dim OS As OperatingSystem = Environment.OSVersion
            Sock.SendSomething(New Message(MsgLogonState, CInt(OS.Platform) & "|" & OS.Version.ToString & "|" & SoftPlug.CurrentUser), T, Name)
        End Sub

        Private Sub SoftPlug_CurrentUserChanged(ByVal NewUser As String) Handles SoftPlug.CurrentUserChanged
            If Not SoftPlug.IsAdminSoftware Then SendLogonState()
        End Sub

#End Region

#Region " ICommSocketEvent "

        Private Sub OnUI(ByVal Action As Action)
            Try
                UIInvoker.BeginInvoke(Action)
            Catch ex As InvalidOperationException
                'the plugin has been removed
            End Try
        End Sub

        Private Sub WorkerLoop()
            For Each Holder As DelegateArgsHolder In WorkQueue.GetConsumingEnumerable()
                Try
                    Holder.Invoke()
                Catch
                    'socket errors are reported through OnErrorOccurred
                End Try
            Next
        End Sub

        Public Sub WorkerInvoke(ByVal Holder As DelegateArgsHolder) Implements ICommSocketEvent.WorkerInvoke
            Try
                WorkQueue.Add(Holder)
            Catch ex As InvalidOperationException
                'the plugin has been removed
            End Try
        End Sub

        Public Sub OnConnected(ByVal Socket As CommSocket, ByVal Sender As IPEndPoint) Implements ICommSocketEvent.OnConnected
            If Not SoftPlug.IsAdminSoftware Then
                ' A teacher that reconnects (after a computer was renamed) has closed its old
                ' connection, but that close may be handled just after this connect.
                SpinWait.SpinUntil(Function() _Teacher Is Nothing, 1000)
                If _Teacher IsNot Nothing AndAlso Not _Teacher.Equals(Sender) Then
                    ' Only one teacher at a time: the other one is told so and closed.
                    Socket.SendSomething(New Message(MsgAnotherTeacher, ""), Sender, Name)
                    WorkerInvoke(New DelegateArgsHolder(New Action(Of IPEndPoint)(AddressOf Socket.Close), New Object() {Sender}))
                    Return
                End If
                _Teacher = Sender
                SendLogonState()
                OnUI(Sub()
                         RaiseEvent ConnectionStateChanged(Socket, Sender, True)
                         RaiseEvent TeacherAvailable(True, Sender)
                     End Sub)
            Else
                OnUI(Sub() RaiseEvent ConnectionStateChanged(Socket, Sender, True))
            End If
        End Sub

        Public Sub OnDisConnected(ByVal Socket As CommSocket, ByVal Sender As IPEndPoint) Implements ICommSocketEvent.OnDisConnected
            If Not SoftPlug.IsAdminSoftware Then
                If _Teacher Is Nothing OrElse Not _Teacher.Equals(Sender) Then Return
                _Teacher = Nothing
                OnUI(Sub()
                         RaiseEvent ConnectionStateChanged(Socket, Sender, False)
                         RaiseEvent TeacherAvailable(False, Sender)
                     End Sub)
            Else
                Dim Lost As Boolean = _Connections.ContainsValue(Socket)
                OnUI(Sub()
                         RaiseEvent ConnectionStateChanged(Socket, Sender, False)
                         If Lost Then RaiseEvent ComputerStateChanged(Socket, ComputerStateChangedEnumeration.LostComputer)
                     End Sub)
            End If
        End Sub

        Public Sub OnErrorOccurred(ByVal Socket As CommSocket, ByVal Sender As IPEndPoint, ByVal ErrorCode As WinsockErrorCodeConstants) Implements ICommSocketEvent.OnErrorOccurred
            OnUI(Sub()
                     ' A computer that could not be reached is removed again, so it can be connected later.
                     If ErrorCode = WinsockErrorCodeConstants.ClientConnectionFailed AndAlso SoftPlug.IsAdminSoftware AndAlso _
                        Sender.Equals(Socket.StandardRemoteEndPoint) AndAlso GetComputer(Socket.OwnKey) Is Socket Then RemoveComputer(Socket.OwnKey)
                     RaiseEvent EngineError(Socket, Sender, ErrorCode)
                 End Sub)
        End Sub

        Public Sub OnCertificationChanged(ByVal Socket As CommSocket) Implements ICommSocketEvent.OnCertificationChanged
            OnUI(Sub() RaiseEvent CertificationChanged(Socket))
        End Sub

        Public Sub OnItemArrival(ByVal Socket As CommSocket, ByVal Sender As IPEndPoint, ByVal Item As CommTeachingSendableType) Implements ICommSocketEvent.OnItemArrival
            ' A pupil PC takes items from its teacher only.
            If Not SoftPlug.IsAdminSoftware AndAlso (_Teacher Is Nothing OrElse Not _Teacher.Equals(Sender)) Then Return

            If Item.DestinationPlugin <> Name Then
                OnUI(Sub()
                         Dim Plug As CommPluginPrototype = TryCast(PluginInterface.GetPlugin(Item.DestinationPlugin), CommPluginPrototype)
                         If Plug IsNot Nothing Then Plug.ItemArrival(Item, Socket)
                     End Sub)
                Return
            End If

            Dim Msg As Message = TryCast(Item, Message)
            If Msg Is Nothing Then Return
            Select Case Msg.MessageCode
                Case MsgCertificate
                    ' Set at once, the items that follow are sent with it. The end of the
                    ' certification arrives as an empty message, which FromString gives as Nothing.
                    Dim Cert As String = Msg.Message & ""
                    Socket.Certificate = Cert
                    OnUI(Sub()
                             SoftPlug.SaveIntoGlobalConfig(Name, MsgCertificate, System.Text.Encoding.Unicode.GetBytes(Cert))
                             SoftPlug.SaveCurrentConfig()
                         End Sub)
                Case MsgLogonState
                    Dim Parts As String() = Split(Msg.Message, "|", 3)
                    OnUI(Sub()
                             Socket.OSVersion = New OperatingSystem(CType(CInt(Parts(0)), PlatformID), New Version(Parts(1)))
                             If Socket.UserLoggedOn = Parts(2) Then Return
                             Socket.UserLoggedOn = Parts(2)
                             If Parts(2) <> "" Then
                                 RaiseEvent ComputerStateChanged(Socket, ComputerStateChangedEnumeration.LoggedOn)
                             Else
                                 RaiseEvent ComputerStateChanged(Socket, ComputerStateChangedEnumeration.LoggedOff)
                             End If
                         End Sub)
                Case MsgAnotherTeacher
                    OnUI(Sub() RaiseEvent EngineError(Socket, Sender, WinsockErrorCodeConstants.AnotherTeacherConnected))
            End Select
        End Sub

#End Region

    End Class
End Namespace
