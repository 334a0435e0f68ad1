Imports System.Net
Imports System.Net.Sockets
Namespace RemoteControl
    ''' <summary>
    ''' Holds information for a remote control or demonstration session between a TeacherPC and a list of StudentPCs.
    ''' </summary>
    ''' <remarks>
    ''' <para>
    ''' The remote control functionality allows teachers to control a students computer.  
    ''' This chat functionality utilizes a non-graphical connection established using specialized techniques.  
    ''' The connection is via a 2 way 1:1 peer-to-peer communication allowing both the Teacher and Student to send and receive chat messages.
    ''' </para>
    ''' <para>
    ''' A <b>Remote Control Session</b> is a connection established between the TeacherPC and a number of StudentPCs.  
    ''' This connection is established using User Datagram Protocols and is unlike the graphical session established in the demo functionality.  
    ''' Non-graphical sessions use a star structured connection (no children connections) with 1st layer connections 
    ''' consisting of the TeacherPC to StudentPC communications, and 2nd layer connections consisting of the StudentPC multicasts to other 
    ''' StudentPCs.  During a session the TeacherPC communicates to the StudentPCs on two distinct connections, a Graphical connection and a
    ''' Non-Graphical connection.
    ''' </para>
    ''' </remarks>
    Public Class SessionInfo

        'Array of EndPoints to Clients
        ''' <summary>All clients in the current session.</summary>
        Private _Clients As ArrayList
        ''' <summary>All clients in the current session.</summary>
        Public ReadOnly Property Clients() As ArrayList
            Get
                ' This returns the stored list itself, so callers can add or remove session
                ' clients through it.
                Return _Clients
            End Get
        End Property

        ''' <summary>Client computer that will be controlled during the session.</summary>
        Private _ControlledComputer As IPEndPoint
        ''' <summary>Client computer that will be controlled during the session.</summary>
        Public ReadOnly Property ControlledComputer() As IPEndPoint
            Get
                Return _ControlledComputer
            End Get
        End Property

        ''' <summary>Server computer that will take control of the session.</summary>
        Private _ControllingComputer As IPEndPoint
        ''' <summary>Server computer that will take control of the session.</summary>
        Public ReadOnly Property ControllingComputer() As IPEndPoint
            Get
                Return _ControllingComputer
            End Get
        End Property

        ''' <summary>MasterReplied indicates whether or not a computer has received a Master Reply from the controlling computer.</summary>
        Private _MasterReplied As Boolean
        ''' <summary>MasterReplied indicates whether or not a computer has received a Master Reply from the controlling computer.</summary>
        Public ReadOnly Property MasterReplied() As Boolean
            Get
                Return _MasterReplied
            End Get
        End Property

        ''' <summary>Sets the MasterReplied boolean to True.</summary>
        Friend Sub SetMasterReplied()
            ' The flag only ever moves from False to True; nothing in this class resets it, so a
            ' new SessionInfo is needed for a fresh reply.
            _MasterReplied = True
        End Sub

        'Will always be the Teacher and will act as a DemoMaster and RemoteControlMaster
        ''' <summary>Demo computer that will be serving the current demonstration (will be the teacher).</summary>
        Private _DemoHoster As IPEndPoint
        ''' <summary>Demo computer that will be serving the current demonstration (will be the teacher).</summary>
        Public ReadOnly Property DemoHoster() As IPEndPoint
            Get
                Return _DemoHoster
            End Get
        End Property

        ''' <summary>
        ''' Being private, this keeps other code from building a session without going through the
        ''' endpoint constructors.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Initializes a new SessionInfo object.
        ''' </summary>
        ''' <param name="Clients">Clients to be included in the session.</param>
        ''' <param name="DemoHoster">Server that will be serving the demonstration.</param>
        ''' <param name="ControlledComputer">Client that will be controlled during the session.</param>
        ''' <param name="ControllingComputer">Server that will be controlling the remote session.</param>
        Public Sub New(ByVal Clients As IPEndPoint(), ByVal DemoHoster As IPEndPoint, ByVal ControlledComputer As IPEndPoint, ByVal ControllingComputer As IPEndPoint)
            ' Visual Basic requires the chained constructor call to come first, so an empty
            ' placeholder list is passed here and replaced once the array has been copied below.
            Me.New(New ArrayList, DemoHoster, ControlledComputer, ControllingComputer)
            Dim AL As New ArrayList
            ' This copies the array's elements into a new list, so later changes to the caller's
            ' array do not alter the session; the endpoints themselves are shared, not cloned. A
            ' Nothing array throws ArgumentNullException here, and an empty array gives an empty
            ' client list.
            AL.AddRange(Clients)
            _Clients = AL
        End Sub

        ''' <summary>
        ''' Initializes a new SessionInfo object.
        ''' </summary>
        ''' <param name="ClientCollection">Clients to be included in the session.</param>
        ''' <param name="DemoHoster">Server that will be serving the demonstration.</param>
        ''' <param name="ControlledComputer">Client that will be controlled during the session.</param>
        ''' <param name="ControllingComputer">Server that will be controlling the remote session.</param>
        Public Sub New(ByVal ClientCollection As ArrayList, ByVal DemoHoster As IPEndPoint, ByVal ControlledComputer As IPEndPoint, ByVal ControllingComputer As IPEndPoint)
            ' The list is kept by reference, not copied, so the caller and this session see the
            ' same additions and removals. Nothing is stored as given.
            Me._Clients = ClientCollection
            Me._DemoHoster = DemoHoster
            Me._ControlledComputer = ControlledComputer
            Me._ControllingComputer = ControllingComputer
        End Sub
    End Class
End Namespace
