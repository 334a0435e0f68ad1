Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking
Imports SolbeLio.CommTeaching.Plugins.CommBase

Namespace Chat2

    ''' <summary>
    ''' Chat with rooms. The teacher holds the rooms (ChatConnection: room and its members) and
    ''' passes every post on to the members of its room; pupils send to the teacher only. Every
    ''' side shows one ChatEditor per room it is in (ChatWindow). Room lists travel as names
    ''' separated by "±", which RoomInfo keeps out of room names.
    ''' </summary>
    Public Class Chat2Plugin
        Inherits PluginPrototypes.CommPluginPrototype

        Private SoftPlug As SoftWare.SoftPlugin
        Private CmdList As CommandList.CommandListPlugin
        Private Starter As ChatStarter

        Friend HelpPlug As Help.HelpPlugin
        Friend StartAndStopChat As Help.HelpContent

        Public WithEvents StartChatWithCmd As CommandList.CommandListPlugin.Command

        'Teacher: room name -> ChatConnection, and every computer taking part (key OwnKey)
        Private _Rooms As New Extensions.Collections.List
        Private Participants As New CommSocketList
        'Both sides: room name -> ChatWindow
        Private _Windows As New Extensions.Collections.List
        'The room names; on a pupil as the teacher last sent them
        Friend RoomNames As String() = New String() {}

        'What the teacher allows the pupils; the teacher itself may do everything.
        Friend AllowRoomCreation, AllowRoomParticipation, AllowPost, AllowChatDeletion, AllowExit As Boolean

        Public Shared ReadOnly Property DefaultName() As String
            Get
                Return "SolbeLio.CommTeaching.Plugins.Chat2.Chat2Plugin"
            End Get
        End Property

        Public Overrides ReadOnly Property Name() As String
            Get
                Return DefaultName
            End Get
        End Property

        Public Overrides ReadOnly Property GUIName() As String
            Get
                Return "Chat"
            End Get
        End Property

        Public Overrides ReadOnly Property Description() As String
            Get
                Return "Ermöglicht Unterhaltungen in Chaträumen zwischen dem Lehrer und den Benutzern"
            End Get
        End Property

        Friend ReadOnly Property IsTeacher() As Boolean
            Get
                Return SoftPlug.IsAdminSoftware
            End Get
        End Property

        ''' <summary>
        ''' Teacher: room name -> ChatConnection.
        ''' </summary>
        Public ReadOnly Property Rooms() As Extensions.Collections.List
            Get
                Return _Rooms
            End Get
        End Property

        ''' <summary>
        ''' Room name -> ChatWindow of the rooms this side takes part in.
        ''' </summary>
        Public ReadOnly Property Windows() As Extensions.Collections.List
            Get
                Return _Windows
            End Get
        End Property

        Public Overrides Sub OnInsert()
            SoftPlug = CType(PluginInterface.GetPlugin(SoftWare.SoftPlugin.DefaultName), SoftWare.SoftPlugin)
            If IsTeacher Then
                AllowRoomCreation = True : AllowRoomParticipation = True : AllowPost = True : AllowChatDeletion = True : AllowExit = True
                Starter = New ChatStarter(Me)
                StartChatWithCmd = New CommandList.CommandListPlugin.Command("Chat starten", "Kommunikation", _
                    "Startet einen Chat mit den Benutzern an den in der Raumansicht markierten Computern.", _
                    CommandList.CommandListPlugin.Command.IconTypeConstants.ItemSpecific, Starter.MainForm)
                CmdList = CType(PluginInterface.GetPlugin(CommandList.CommandListPlugin.DefaultName), CommandList.CommandListPlugin)
                CmdList.AddCommand(StartChatWithCmd)
            End If
        End Sub

        Public Overrides Sub OnBeforeRemove()
            If IsTeacher Then EndChat() Else CloseAll()
            If CmdList IsNot Nothing Then CmdList.RemoveCommand(StartChatWithCmd)
            If Starter IsNot Nothing Then Starter.Dispose()
            Starter = Nothing
            CmdList = Nothing
        End Sub

        Public Overrides Sub OnOtherPluginInserted(ByVal Plugin As PluginIFace.Plugin)
            If Plugin.Name = Help.HelpPlugin.DefaultName AndAlso IsTeacher Then
                HelpPlug = Plugin
                StartAndStopChat = New Help.HelpContent("Chat starten und beenden", "Aufgaben\Kommunikation\Chat starten und beenden", _
                    Help.HelpContent.GetSupportFilesForFileName(SoftPlug.GetApplicationPath(), "Help\StartAndStopChat.htm"))
                HelpPlug.AddContent(StartAndStopChat)
            End If
        End Sub

        Public Overrides Sub OnOtherPluginBeforeRemove(ByVal plugin As PluginIFace.Plugin)
            If plugin Is HelpPlug Then
                HelpPlug.RemoveContent(StartAndStopChat)
                HelpPlug = Nothing
                StartAndStopChat = Nothing
            End If
        End Sub

        Private Sub StartChatWithCmd_ShowHelp() Handles StartChatWithCmd.ShowHelp
            If HelpPlug IsNot Nothing Then HelpPlug.ShowContent(StartAndStopChat)
        End Sub

        Private Sub StartChatWithCmd_SelectionChanged(ByRef Cancel As Boolean) Handles StartChatWithCmd.SelectionChanged
            Dim RV As Roomview.RoomviewPlugin = CType(PluginInterface.GetPlugin(Roomview.RoomviewPlugin.DefaultName), Roomview.RoomviewPlugin)
            If RV.GetSelectedComputers.Count = 0 Then
                MsgBox("Sie haben keinen verbundenen Computer in der Raumansicht ausgewählt. Bitte wählen Sie zunächst einen oder mehrere Computer in der Raumansicht aus.", MsgBoxStyle.Exclamation, "Kein Computer gewählt")
                Cancel = True
            End If
        End Sub

#Region "Teacher"

        ''' <summary>
        ''' Opens the chat on the given computers (values CommSocket) with the pupils' rights. With
        ''' CreateNewRoom they meet in a new room, otherwise in the room opened last.
        ''' </summary>
        Public Sub StartChat(ByVal Clients As Extensions.Collections.List, ByVal AllowRoomCreation As Boolean, ByVal AllowRoomParticipation As Boolean, ByVal CreateNewRoom As Boolean, ByVal AllowPost As Boolean, ByVal AllowChatDeletion As Boolean, ByVal AllowExit As Boolean)
            Dim Conn As ChatConnection
            If CreateNewRoom OrElse _Rooms.Count = 0 Then
                Dim N As Integer = 1
                While _Rooms.ContainsKey("Raum " & N)
                    N += 1
                End While
                Conn = CreateRoom("Raum " & N, "")
            Else
                Conn = _Rooms.GetByIndex(_Rooms.Count - 1)
            End If

            Dim Info As String = Join(New String() {"StartChat", CStr(AllowRoomCreation), CStr(AllowRoomParticipation), CStr(AllowPost), CStr(AllowChatDeletion), CStr(AllowExit), Conn.Room.RoomName}, "±")
            For Each Sock As CommSocket In Clients.Values
                If Not Participants.ContainsKey(Sock.OwnKey) Then Participants.Add(Sock, Sock.OwnKey)
                If Not Conn.ClientList.ContainsKey(Sock.OwnKey) Then Conn.ClientList.Add(Sock, Sock.OwnKey)
                SendTo(Sock, Item(Info, Conn.Room.History))
            Next
            SendRoomList()
        End Sub

        ''' <summary>
        ''' Closes every room on every computer taking part.
        ''' </summary>
        Public Sub EndChat()
            For Each Sock As CommSocket In Participants
                SendTo(Sock, Item("EndChat"))
            Next
            Participants.Clear()
            _Rooms.Clear()
            CloseAll()
        End Sub

        Private Function CreateRoom(ByVal Room As String, ByVal Password As String) As ChatConnection
            Dim Conn As New ChatConnection(New ChatInfo(Room, Password, ""), New CommSocketList)
            _Rooms.Add(Room, Conn)
            OpenWindow(Conn.Room)
            SendRoomList()
            Return Conn
        End Function

        Private Sub DeleteRoom(ByVal Room As String)
            Dim Conn As ChatConnection = _Rooms(Room)
            If Conn Is Nothing Then Exit Sub
            _Rooms.Remove(Room)
            For Each Sock As CommSocket In Conn.ClientList
                SendTo(Sock, Item("RoomRemoved±" & Room))
            Next
            CloseWindow(Room)
            SendRoomList()
        End Sub

        Private Sub SendRoomList()
            RoomNames = CType(_Rooms.SimpleKeyCollection.ToArray(GetType(String)), String())
            For Each Sock As CommSocket In Participants
                SendTo(Sock, Item("Rooms±" & Join(RoomNames, "±")))
            Next
            ShowRoomList()
        End Sub

        ''' <summary>
        ''' Adds the line to the room's history and window and passes it on to the room's members.
        ''' </summary>
        Private Sub Distribute(ByVal Room As String, ByVal Line As String)
            Dim Conn As ChatConnection = _Rooms(Room)
            If Conn Is Nothing Then Exit Sub
            ShowLine(Room, Line)
            For Each Sock As CommSocket In Conn.ClientList
                SendTo(Sock, Item("Post±" & Room, Line))
            Next
        End Sub

        Private Sub SendTo(ByVal Sock As CommSocket, ByVal Data As CommData)
            SendSomething(Data, Sock.StandardRemoteEndPoint)
        End Sub

        Private Sub TeacherItemArrival(ByVal Code As String, ByVal Room As String, ByVal Text As String, ByVal SenderSocket As CommSocket)
            Dim Conn As ChatConnection = _Rooms(Room)
            Select Case Code
                Case "Post"
                    If Conn IsNot Nothing AndAlso Conn.ClientList.ContainsValue(SenderSocket) Then
                        Distribute(Room, IIf(SenderSocket.UserLoggedOn <> "", SenderSocket.UserLoggedOn, SenderSocket.OwnKey) & ": " & Text)
                    End If
                Case "EnterRoom"
                    If Conn Is Nothing Then
                        Conn = CreateRoom(Room, Text)
                    ElseIf Conn.Room.Password <> "" AndAlso Conn.Room.Password <> Text Then
                        SendTo(SenderSocket, Item("PasswordNeeded±" & Room))
                        Exit Sub
                    End If
                    If Not Conn.ClientList.ContainsKey(SenderSocket.OwnKey) Then Conn.ClientList.Add(SenderSocket, SenderSocket.OwnKey)
                    SendTo(SenderSocket, Item("Joined±" & Room, Conn.Room.History))
                Case "Leave"
                    If Conn IsNot Nothing Then Conn.ClientList.Remove(SenderSocket.OwnKey)
                Case "RemoveRoom"
                    DeleteRoom(Room)
            End Select
        End Sub

#End Region

#Region "Both sides"

        ''' <summary>
        ''' Sends a post to the room (from the ChatEditor).
        ''' </summary>
        Public Sub Post(ByVal Room As String, ByVal Text As String)
            If IsTeacher Then
                Distribute(Room, IIf(Localization.IsCommTeaching, "Lehrer", "Administrator") & ": " & Text)
            Else
                SendToTeacher(Item("Post±" & Room, Text))
            End If
        End Sub

        ''' <summary>
        ''' Pupil: asks to enter the room, or to create it with this password if there is none of
        ''' that name.
        ''' </summary>
        Public Sub EnterRoom(ByVal Room As String, ByVal Password As String)
            SendToTeacher(Item("EnterRoom±" & Room, Password))
        End Sub

        ''' <summary>
        ''' Removes the room for everyone in it.
        ''' </summary>
        Public Sub RemoveRoom(ByVal Room As String)
            If IsTeacher Then
                DeleteRoom(Room)
            Else
                SendToTeacher(Item("RemoveRoom±" & Room))
            End If
        End Sub

        ''' <summary>
        ''' The room's window was closed by its user: a pupil leaves the room, the teacher removes it.
        ''' </summary>
        Friend Sub WindowClosed(ByVal Room As String)
            If Not _Windows.ContainsKey(Room) Then Exit Sub
            _Windows.Remove(Room)
            If IsTeacher Then
                DeleteRoom(Room)
            Else
                SendToTeacher(Item("Leave±" & Room))
            End If
        End Sub

        ''' <summary>
        ''' An item for the twin: the code, any flags and the room last in ExtraInfo, separated by
        ''' "±"; free text (post, history, password) in the buffer.
        ''' </summary>
        Private Function Item(ByVal Info As String, Optional ByVal Text As String = "") As CommData
            Return New CommData(Name, System.Text.Encoding.Unicode.GetBytes(Text), Info)
        End Function

        Private Sub SendToTeacher(ByVal Data As CommData)
            SendSomething(Data, CType(PluginInterface.GetPlugin(BasePlugin.DefaultName), BasePlugin).Teacher)
        End Sub

        Private Sub OpenWindow(ByVal Room As ChatInfo)
            If _Windows.ContainsKey(Room.RoomName) Then Exit Sub
            Dim Editor As New ChatEditor(Me, Room)
            _Windows.Add(Room.RoomName, New ChatWindow(Room, Editor))
            Editor.Show()
        End Sub

        Private Sub CloseWindow(ByVal Room As String)
            Dim W As ChatWindow = _Windows(Room)
            If W Is Nothing Then Exit Sub
            _Windows.Remove(Room)
            W.Window.Close()
        End Sub

        Private Sub CloseAll()
            For Each W As ChatWindow In New ArrayList(_Windows.Values)
                CloseWindow(W.Room.RoomName)
            Next
        End Sub

        Private Sub ShowLine(ByVal Room As String, ByVal Line As String)
            Dim W As ChatWindow = _Windows(Room)
            If W Is Nothing Then Exit Sub
            W.Room.History &= Line & vbCrLf
            W.Window.AddLine(Line)
        End Sub

        Private Sub ShowRoomList()
            For Each W As ChatWindow In _Windows.Values
                W.Window.ShowRooms()
            Next
        End Sub

        Public Overrides Sub ItemArrival(ByVal Item As CommTeachingSendableType, ByVal SenderSocket As CommSocket)
            If Not TypeOf Item Is CommData Then Exit Sub
            Dim Parts As String() = Item.ExtraInfo.Split("±"c)
            Dim Room As String = Parts(Parts.Length - 1)
            Dim Text As String = System.Text.Encoding.Unicode.GetString(CType(Item, CommData).Buffer)
            If IsTeacher Then
                TeacherItemArrival(Parts(0), Room, Text, SenderSocket)
                Exit Sub
            End If

            Select Case Parts(0)
                Case "StartChat"
                    AllowRoomCreation = CBool(Parts(1))
                    AllowRoomParticipation = CBool(Parts(2))
                    AllowPost = CBool(Parts(3))
                    AllowChatDeletion = CBool(Parts(4))
                    AllowExit = CBool(Parts(5))
                    OpenWindow(New ChatInfo(Room, "", Text))
                    ShowRoomList()
                Case "Joined"
                    OpenWindow(New ChatInfo(Room, "", Text))
                Case "Post"
                    ShowLine(Room, Text)
                Case "Rooms"
                    RoomNames = Item.ExtraInfo.Substring(6).Split(New Char() {"±"c}, StringSplitOptions.RemoveEmptyEntries)
                    ShowRoomList()
                Case "PasswordNeeded"
                    Dim Pass As New ChatPass
                    Pass.Text &= ": " & Room
                    If Pass.ShowDialog() = DialogResult.OK Then EnterRoom(Room, Pass.txtPassword.Text)
                    Pass.Dispose()
                Case "RoomRemoved"
                    CloseWindow(Room)
                Case "EndChat"
                    CloseAll()
            End Select
        End Sub

#End Region

    End Class

End Namespace
