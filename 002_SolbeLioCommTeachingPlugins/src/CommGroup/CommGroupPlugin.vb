Option Strict Off
Option Explicit On 

Imports SolbeLio.CommTeaching.Extensions
Imports Windows = System.Windows
Imports SolbeLio.CommTeaching.Extensions.Collections
Imports SolbeLio.CommTeaching.PluginIFace
Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking
Imports System.Drawing
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports System.Reflection
Imports Crownwood.Magic
Imports SolbeLio.CommTeaching.Plugins.CommBase.PluginPrototypes
Imports SolbeLio.CommTeaching.Plugins.CommBase
Imports SolbeLio.CommTeaching.Plugins.Roomview
Imports SolbeLio.CommTeaching.Plugins.CommandList
Imports SolbeLio.CommTeaching.Plugins.CommGroup.GUI
Imports SolbeLio.CommTeaching.Plugins.SoftWare
Imports SolbeLio.CommTeaching.Plugins.CommLearning
Imports SolbeLio.CommTeaching.Plugins.Logging
Imports SolbeLio.CommTeaching.Plugins.Help
#If WithoutPermManagement = 0 Then
Imports SolbeLio.CommTeaching.Plugins.PermissionManagement
#End If
Imports System.Globalization

Namespace CommGroup

    ''' <summary>
    ''' Manages groups of members and the starting and ending of courses, in which members are
    ''' logged on at networked computers; the same class runs on the admin software and on each
    ''' client. On the admin side, LogonGroup and LogonCustomGroup send LogonUser to clients. A
    ''' client shows CommLogon and answers with UserLoggedOn. ItemArrival on the admin side then
    ''' checks the password, records the computer in the member's ComputersLoadedOn and in
    ''' AllComputers, and replies with CurrentGroup followed by LogonSuccessful data. Clients report
    ''' their current member with CurrentMember on reconnect, on UI restore and on logoff, and the
    ''' admin uses this to rebind or release computers. Groups, members and DataClass fields are
    ''' serialized as length-prefixed blocks with UTF-16 headers of '±'-separated offsets; a
    ''' SID-bound logon is kept in the client's config under keys built from the user's SID.
    ''' </summary>
    Public NotInheritable Class CommGroupPlugin
        Inherits CommPluginPrototype

#Region "Delegates"
        ''' <summary>
        ''' Signatures for the plugin's events; the member-level events reuse the delegates declared
        ''' on Group.
        ''' </summary>
        Public Delegate Sub GroupAddedDelegate(ByVal Group As Group)
        Public Delegate Sub GroupBeforeRemovedDelegate(ByVal Group As Group)
        Public Delegate Sub LocalLogoffDel()
        Public Delegate Sub LocalLogonDel(ByVal member As Group.Member)
        Public Delegate Sub LocalReLogonDel(ByVal member As Group.Member)
        Public Delegate Sub LogonItemArrivaldel(ByVal Com As Command, ByVal SenderSocket As CommSocket)
        Public Delegate Sub LogonUnSuccessfulDel()
        Public Delegate Sub NewBindingDelegate(ByVal SenderSocket As CommSocket, ByVal Member As Group.Member)
        Public Delegate Sub RemoteLogoffDel(ByVal computer As CommSocket, ByVal member As Group.Member, ByVal computerAvailable As Boolean)
        Public Delegate Sub RemoteLogonDel(ByVal computer As CommSocket, ByVal member As Group.Member)
#End Region

#Region "Events"
        Public Event GroupsLoaded()
        ''' <summary>
        ''' GroupRemoved reuses the before-removed signature; RemoveGroup and RenameGroup raise it
        ''' after the group has left Groups, so handlers get the object but can no longer look it up
        ''' by name.
        ''' </summary>
        Public Event GroupRemoved As GroupBeforeRemovedDelegate
        Public Event GroupAdded As GroupAddedDelegate
        Public Event GroupBeforeRemoved As GroupBeforeRemovedDelegate
        Public Event NewBinding As NewBindingDelegate
        ''' <summary>
        ''' Relayed from each Group by OnMemberAdded, OnMemberBeforeRemoved and OnMemberRemoved,
        ''' which are attached to groups created by AddGroup or loaded in OnInsert.
        ''' </summary>
        Public Event MemberAdded As Group.MemberAddedDelegate
        Public Event MemberRemoved As Group.MemberBeforeRemovedDelegate
        Public Event MemberBeforeRemoved As Group.MemberBeforeRemovedDelegate

        ''' <summary>
        ''' Remote events are raised on the admin side per computer; the local events are raised on
        ''' a client for the member logged on at that computer; RemoteReLogon comes from
        ''' RefreshMemberOnRemote.
        ''' </summary>
        Public Event RemoteLogon As RemoteLogonDel
        Public Event RemoteReLogon As RemoteLogonDel
        Public Event RemoteLogoff As RemoteLogoffDel
        Public Event LocalLogon As LocalLogonDel
        Public Event LocalReLogon As LocalReLogonDel
        Public Event LocalLogoff As LocalLogoffDel
        Public Event LogonUnSuccessFul As LogonUnSuccessfulDel
#End Region

        Public Sub New()
        End Sub

#Region "Vars"
        ''' <summary>
        ''' WithEvents fields: assigning an instance wires the Handles clauses below, and assigning
        ''' Nothing detaches them, which LogoffLocal and Logon_Closing rely on for MinuteTimer and
        ''' Logon.
        ''' </summary>
        Public WithEvents Roomview As RoomviewPlugin
        Private WithEvents SoftPlugin As SoftPlugin
        Public WithEvents BasePlugin As BasePlugin
        Private WithEvents MinuteTimer As Timer
        Private WithEvents Logon As CommLogon
        Friend WithEvents GroupCommand As CommandListPlugin.Command
        Friend WithEvents GroupEditorCommand As CommandListPlugin.Command
        Friend WithEvents GroupCommandLogoff As CommandListPlugin.Command

        Private CommandList As CommandListPlugin
        Private LoggingPlugin As LoggingPlugin
        ''' <summary>
        ''' Client-side copy of the logged-on member, built from the CurrentGroup and
        ''' LogonSuccessful data or restored from config; its Parent is a standalone Group that is
        ''' not part of Groups.
        ''' </summary>
        Private _LocalMember As Group.Member
        Private _BoundToSid As Boolean
        Private _LocalLoggedOn As Boolean
        ''' <summary>
        ''' Values typed into the last confirmed logon dialog. They are kept until the CurrentGroup
        ''' and LogonSuccessful replies arrive, because those replies carry only data blocks and no
        ''' names.
        ''' </summary>
        Private LastRequestedLogonName As String
        Private LastRequestedGroupName As String
        Private LastRequestedLogonPassword As String
        ''' <summary>
        ''' Maps a computer's OwnKey to 'member±group' for its current or last logon; it is only
        ''' created on admin software in OnInsert.
        ''' </summary>
        Private AllComputers As SortedList
        ''' <summary>
        ''' A logon command that arrived while no UI was available; SoftPlugin_UIStateChanged
        ''' replays it, and a newer command overwrites an older one.
        ''' </summary>
        Private DelayLoad As Boolean
        Private DelayedItem As Command
        ''' <summary>
        ''' Remaining course minutes on a client, or -1 for no limit; MinuteTimer_Tick counts it
        ''' down.
        ''' </summary>
        Private _MinutesLeft As Integer
        ''' <summary>
        ''' Contents of the last LogonUser command, reused when the dialog is reopened after
        ''' LogonUnSuccessful or LogonFalsePass.
        ''' </summary>
        Private CurUserArray() As String
        Private CurGroupArray() As String
        Private CurCanChose As Boolean
        Private CurForce As Boolean
        Private CurGroupName As String
        ''' <summary>
        ''' Flags from the last LogonUser command, which Logon_Closing echoes back in UserLoggedOn;
        ''' unlike _BoundToSid, they do not mean that binding has happened.
        ''' </summary>
        Private BindToSID As Boolean
        Private AllowMultiLogon As Boolean
        Private RoomGroupPanel As GUI.GroupPanel.GroupPanel
        Private GroupForm As GroupMain
        Private GroupCommandWindow As CommTeacherLogon
        Private _Groups As GroupList
#End Region

#Region "PluginIFace"
        Public Overrides ReadOnly Property GUIName() As String
            Get
                Return "Gruppenverwaltung"
            End Get
        End Property

        Public Overrides ReadOnly Property Description() As String
            Get
                Return "Bietet eine Gruppenverwaltung zum Unterteilen der Computer in Gruppen"
            End Get
        End Property
#End Region

#Region "Properties"
        Public ReadOnly Property LocalMember() As Group.Member
            Get
                Return _LocalMember
            End Get
        End Property

        ''' <summary>
        ''' True once the local logon is stored under the user's SID, either by the BindToSID
        ''' command or by restoring from config in SoftPlugin_UIStateChanged.
        ''' </summary>
        Public ReadOnly Property BoundToSid() As Boolean
            Get
                Return _BoundToSid
            End Get
        End Property

        Public ReadOnly Property LocalLoggedOn() As Boolean
            Get
                Return _LocalLoggedOn
            End Get
        End Property

        ''' <summary>
        ''' Returns the AllComputers instance itself, not a copy; on a client it is Nothing because
        ''' the list is only created on admin software.
        ''' </summary>
        Public ReadOnly Property ComputersWithMemberLoggedOn() As SortedList
            Get
                Return AllComputers
            End Get
        End Property

        ''' <summary>
        ''' Scans the members of every group in enumeration order and returns the first whose
        ''' ComputersLoadedOn holds the socket's OwnKey, or Nothing if none does.
        ''' </summary>
        Public Function GetMemberForComputer(ByVal Comp As CommSocket) As Group.Member
            For Each GroupValue As Group In Groups.Values
                For Each LocalMember As Group.Member In GroupValue.Members.Values
                    If LocalMember.ComputersLoadedOn.Contains(Comp.OwnKey) Then
                        Return LocalMember
                    End If
                Next
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' Minutes left before the automatic logoff, or -1 when no time limit applies.
        ''' </summary>
        Public ReadOnly Property CurrentTimeOut() As Integer
            Get
                Return _MinutesLeft
            End Get
        End Property
#End Region

#Region "ItemArrival"
        ''' <summary>
        ''' LogonUser, LogonUnSuccessful, LogonFalsePass, Logoff, BindToSID and all CommData items
        ''' are messages sent to a client. CurrentMember and UserLoggedOn are messages that clients
        ''' send to the teacher computer.
        ''' </summary>
        Public Overrides Sub ItemArrival(ByVal Item As CommTeachingSendableType, ByVal SenderSocket As CommSocket)
            If TypeOf Item Is Command Then
                Dim Com As Command
                Com = CType(Item, Command)
                Select Case Com.CommandCode
                    Case "LogonUser", "LogonUnSuccessful", "LogonFalsePass"
                        ' A logon dialog needs a UI; without one the command is parked and
                        ' replayed once SoftPlugin_UIStateChanged reports the UI as available.
                        If SoftPlugin.UIIsAvailable = False Then
                            DelayLoad = True
                            DelayedItem = Com
                        Else
                            LogonItemArrival(Com)
                        End If
                    ' Logoff also comes from MinuteTimer_Tick with a Nothing socket, which this
                    ' branch never reads. The SID-bound config entries are removed after
                    ' LogoffLocal, so a later UI start does not restore this member.
                    Case "Logoff"
                        LogoffLocal()
                        Dim Sid As String = SoftPlugin.CurrentUserToken.GetSid()
                        ' A fixed key replaces a missing SID, so these keys match the ones written
                        ' by BindToSID and read back in SoftPlugin_UIStateChanged.
                        If Sid Is Nothing Then Sid = "98"
                        SoftPlugin.RemoveFromConfig(Name, "Sid" & Sid & "Member")
                        SoftPlugin.RemoveFromConfig(Name, "Sid" & Sid & "GroupData")
                        SoftPlugin.RemoveFromConfig(Name, "Sid" & Sid & "GroupName")

                    ' A client reports its member as 'member±group', or as 'none' when nobody is
                    ' logged on; it sends this from TeacherAvailable, SoftPlugin_UIStateChanged
                    ' and LogoffLocal.
                    Case "CurrentMember"
                        ' For 'none', the computer's AllComputers entry is taken out and the
                        ' socket is detached, with a remote logoff, from every member it was
                        ' listed under. NewBinding is then raised for the previously recorded
                        ' member if that member still exists.
                        If Com.ExtraInfo = "none" Then
                            Dim LastLogon As String
                            If Not AllComputers Is Nothing Then
                                If AllComputers.Contains(SenderSocket.OwnKey) Then
                                    LastLogon = AllComputers(SenderSocket.OwnKey).ToString
                                    AllComputers.Remove(SenderSocket.OwnKey)
                                End If
                            End If

                            For Each Grp As Group In Groups.Values
                                For Each LocalMember As Group.Member In Grp.Members.Values
                                    ' Matching here is by socket object, not by OwnKey as in the
                                    ' other lookups.
                                    If LocalMember.ComputersLoadedOn.ContainsValue(SenderSocket) Then
                                        LocalMember.ComputersLoadedOn.RemoveAt(LocalMember.ComputersLoadedOn.IndexOfValue(SenderSocket))
                                        DoRemoteLogoff(SenderSocket, LocalMember, True)
                                    End If
                                Next
                            Next

                            Dim LastLogonMember As String
                            Dim LastLogonGroup As String
                            ' If the computer had no entry, LastLogon is still Nothing, which VB
                            ' compares as equal to an empty string, so this block is skipped.
                            If LastLogon <> "" Then
                                ' Example: 'u1±G1' splits into member 'u1' and group 'G1'.
                                LastLogonMember = Regex.Split(LastLogon, "±")(0)
                                LastLogonGroup = Regex.Split(LastLogon, "±")(1)

                                If ContainsGroup(LastLogonGroup) AndAlso GetGroup(LastLogonGroup).ContainsMember(LastLogonMember) Then
                                    DoNewBinding(SenderSocket, GetGroup(LastLogonGroup).GetMember(LastLogonMember))
                                End If
                            End If
                        Else

                            ' A named member means the client still holds a logon, so the computer
                            ' is rebound to that member if it exists here.
                            Dim LastLogonMember As String
                            Dim LastLogonGroup As String
                            LastLogonMember = Regex.Split(Com.ExtraInfo, "±")(0)
                            LastLogonGroup = Regex.Split(Com.ExtraInfo, "±")(1)
                            Dim MemberFound As Boolean
                            Dim sendPCFound As Boolean
                            Dim LocalMember As Group.Member
                            If Groups.Contains(LastLogonGroup) Then
                                If GetGroup(LastLogonGroup).ContainsMember(LastLogonMember) Then
                                    LocalMember = GetGroup(LastLogonGroup).GetMember(LastLogonMember)
                                    MemberFound = True
                                    ' A socket that is not yet listed is added, its room-view tile
                                    ' switches to the group panel, and the member's current data
                                    ' is pushed at the end. A key that is already listed just
                                    ' receives the current socket object.
                                    If Not LocalMember.ComputersLoadedOn.Contains(SenderSocket.OwnKey) Then
                                        LocalMember.ComputersLoadedOn.Add(SenderSocket, SenderSocket.OwnKey)
                                        Roomview.ApplyScreen(RoomGroupPanel, SenderSocket.OwnKey)
                                        sendPCFound = True
                                    Else
                                        LocalMember.ComputersLoadedOn(SenderSocket.OwnKey) = SenderSocket
                                    End If
                                End If
                            End If

                            ' If the member is unknown, the client is sent Logoff; its LogoffLocal
                            ' then reports 'none', which detaches it here.
                            If MemberFound Then
                                If AllComputers.Contains(SenderSocket.OwnKey) Then
                                    AllComputers(SenderSocket.OwnKey) = Com.ExtraInfo
                                Else
                                    AllComputers.Add(SenderSocket.OwnKey, Com.ExtraInfo)
                                End If

                                DoNewBinding(SenderSocket, LocalMember)
                            Else
                                SenderSocket.SendSomething(Command.FromData("Logoff", "", Name, Nothing, False, ""), SenderSocket.StandardRemoteEndPoint, Name)
                            End If

                            ' Brings the newly attached client up to date with the admin's current
                            ' group and member data and raises RemoteReLogon.
                            If sendPCFound Then
                                RefreshMemberOnRemote(LocalMember, SenderSocket)
                            End If
                        End If

                    ' Only logs the cancellation, and only when a logging plugin is present.
                    Case "UserLogonCancelled"
                        If Not LoggingPlugin Is Nothing Then
                            LoggingPlugin.Log(LoggingPlugin.ErrorImportance.[Error], LoggingPlugin.ErrorType.UI, LoggingPlugin.ErrorSource.Module, "Anmeldung am Computer """ + SenderSocket.OwnKey _
                                            + """ durch Benutzer abgebrochen. Der Kurs konnte dort nicht gestartet werden.", "Versuchen Sie erneut, den Kurs zu starten.", 0, _
                                            GUIName, SenderSocket.OwnKey)
                        End If

                    ' Admin side of a logon attempt. Success sends CurrentGroup plus
                    ' LogonSuccessful, a wrong password sends LogonFalsePass, and every other path
                    ' that reaches the end of this branch sends LogonUnSuccessful.
                    Case "UserLoggedOn"
                        Dim UserName, GroupName, Passwort As String
                        Dim HasBindToSID, HasAllowMultiLogon As Boolean
                        ' These three arguments are read without a presence check; BindToSID and
                        ' AllowMultiLogon are flags whose mere presence counts.
                        UserName = Com.Arguments.Item("UserName").Value
                        GroupName = Com.Arguments.Item("Group").Value
                        Passwort = Com.Arguments.Item("Password").Value
                        HasBindToSID = Com.Arguments.ContainsKey("BindToSID")
                        HasAllowMultiLogon = Com.Arguments.ContainsKey("AllowMultiLogon")

                        ' An empty or unknown group name falls straight through to the
                        ' LogonUnSuccessful reply.
                        If GroupName <> "" AndAlso Groups.Contains(GroupName) Then
                            'The user specified a group that exists.
                            Dim Grp As Group = Groups.Item(GroupName)
                            If Grp.ContainsMember(UserName) Then
                                Dim Member As Group.Member = Grp.GetMember(UserName)

                                ' A member without a password takes the first one submitted, so
                                ' the first logon sets it.
                                If Member.Password = "" Then Member.Password = Passwort

                                If Member.Password = Passwort Then
                                    'Right Pass
                                    If Member.ComputersLoadedOn.Count = 0 OrElse HasAllowMultiLogon Then
                                        If Not Member.ComputersLoadedOn.Contains(SenderSocket.OwnKey) Then
                                            Member.ComputersLoadedOn.Add(SenderSocket, SenderSocket.OwnKey)
                                            ' CurrentGroup must go before LogonSuccessful: the
                                            ' client's CurrentGroup handler creates _LocalMember
                                            ' and its Parent, and the LogonSuccessful handler then
                                            ' fills in that same object.
                                            Dim GData As CommData = CommData.FromSecureByteArray(Grp.ExtraData.GetData, Name, "CurrentGroup")
                                            SenderSocket.SendSomething(GData, SenderSocket.StandardRemoteEndPoint, Name)
                                            Dim LOn As CommData = CommData.FromSecureByteArray(Member.ExtraData.GetData, Name, "LogonSuccessful")
                                            SenderSocket.SendSomething(LOn, SenderSocket.StandardRemoteEndPoint, Name)

                                            ' The client stores the logon under its user's SID
                                            ' only when it receives this separate command.
                                            If HasBindToSID Then
                                                SenderSocket.SendSomething(Command.FromSecureData("BindToSID", "", Name, False), SenderSocket.StandardRemoteEndPoint, Name)
                                            End If

                                            ' Records 'member±group' for the computer; the
                                            ' CurrentMember 'none' path reads this back, and
                                            ' GroupCommand_SelectionChanged checks for it.
                                            If AllComputers.Contains(SenderSocket.OwnKey) Then
                                                AllComputers(SenderSocket.OwnKey) = UserName + "±" + GroupName
                                            Else
                                                AllComputers.Add(SenderSocket.OwnKey, UserName + "±" + GroupName)
                                            End If
                                            DoRemoteLogon(SenderSocket, Member)
                                            DoNewBinding(SenderSocket, Member)
                                            ' Skips the LogonUnSuccessful reply at the end of the
                                            ' branch.
                                            Exit Select
                                        End If
                                    End If
                                Else
                                    SenderSocket.SendSomething(Command.FromSecureData("LogonFalsePass", "", Name, Nothing, False, ""), SenderSocket.StandardRemoteEndPoint, Name)
                                    Exit Select
                                End If
                            Else
                                ' An unknown name in an existing group creates the member on the
                                ' spot with the submitted password. It is logged on at once, with
                                ' the same replies and bookkeeping as a known member.
                                Grp.AddMember(UserName)
                                Grp.GetMember(UserName).Password = Passwort
                                Grp.GetMember(UserName).ComputersLoadedOn.Add(SenderSocket, SenderSocket.OwnKey)
                                Dim NewMember As Group.Member = Grp.GetMember(UserName)

                                RaiseEvent MemberAdded(Grp, NewMember)

                                Dim GData As CommData = CommData.FromSecureByteArray(Grp.ExtraData.GetData, Name, "CurrentGroup")

                                SenderSocket.SendSomething(GData, SenderSocket.StandardRemoteEndPoint, Name)

                                Dim LOn As CommData = CommData.FromSecureByteArray(Grp.GetMember(UserName).ExtraData.GetData, Name, "LogonSuccessful")

                                SenderSocket.SendSomething(LOn, SenderSocket.StandardRemoteEndPoint, Name)

                                If HasBindToSID Then
                                    SenderSocket.SendSomething(Command.FromSecureData("BindToSID", "", Name, False), SenderSocket.StandardRemoteEndPoint, Name)
                                End If

                                If AllComputers.Contains(SenderSocket.OwnKey) Then
                                    AllComputers(SenderSocket.OwnKey) = UserName + "±" + GroupName
                                Else
                                    AllComputers.Add(SenderSocket.OwnKey, UserName + "±" + GroupName)
                                End If

                                DoRemoteLogon(SenderSocket, NewMember)
                                DoNewBinding(SenderSocket, NewMember)
                                Exit Select

                            End If
                        End If

                        ' Reached when the group is missing, the member is busy elsewhere without
                        ' multi-logon, or the computer is already listed for the member.
                        SenderSocket.SendSomething(Command.FromSecureData("LogonUnSuccessful", "", Name, Nothing, False, ""), SenderSocket.StandardRemoteEndPoint, Name)

                    ' Client side: saves the logged-on member, its group data and its group name
                    ' as UTF-16 under SID-based keys, then marks the logon as bound. It depends on
                    ' LocalMember having been set by the CurrentGroup and LogonSuccessful replies,
                    ' which the admin sends first.
                    Case "BindToSID"
                        Dim SidS As String = SoftPlugin.CurrentUserToken.GetSid()
                        If SidS Is Nothing Then SidS = "98"

                        SoftPlugin.SaveIntoConfig(Name, "Sid" & SidS & "Member", LocalMember.GetRestorableData)
                        SoftPlugin.SaveIntoConfig(Name, "Sid" & SidS & "GroupData", LocalMember.Parent.ExtraData.GetData)
                        SoftPlugin.SaveIntoConfig(Name, "Sid" & SidS & "GroupName", Encoding.Unicode.GetBytes(LocalMember.Parent.Name))

                        _BoundToSid = True
                End Select

            ElseIf TypeOf Item Is CommData Then
                Dim Com As CommData
                Com = CType(Item, CommData)
                Select Case Com.ExtraInfo
                    ' Starts a fresh local member whose Parent is a standalone Group, named after
                    ' the group chosen in the dialog; the buffer holds that group's DataClass
                    ' bytes.
                    Case "CurrentGroup"
                        _LocalMember = New Group.Member
                        _LocalMember.Parent = New Group
                        _LocalMember.Parent.Name = LastRequestedGroupName

                        _LocalMember.Parent.ExtraData.SetData(Com.Buffer)

                    Case "LogonSuccessful"
                        ' _MinutesLeft was set from TimeLimit in LogonItemArrival. With a limit,
                        ' the one-minute (60000 ms) timer runs; otherwise any existing timer is
                        ' stopped and dropped.
                        If _MinutesLeft > -1 Then
                            If MinuteTimer Is Nothing Then
                                MinuteTimer = New Timer
                                MinuteTimer.Interval = 60000
                            End If
                            MinuteTimer.Enabled = True
                        Else
                            If Not MinuteTimer Is Nothing Then MinuteTimer.Enabled = False : MinuteTimer = Nothing
                        End If

                        ' Name and password come from the dialog values, since the reply carries
                        ' only the member's DataClass bytes.
                        _LocalMember.Name = LastRequestedLogonName
                        _LocalMember.Password = LastRequestedLogonPassword
                        _LocalMember.ExtraData.SetData(Com.Buffer)
                        _LocalLoggedOn = True
                        RaiseEvent LocalLogon(_LocalMember)
                    ' Group data refresh from RefreshMemberOnRemote. It is sent before
                    ' LocalUpdate, so the config save in that handler already includes the new
                    ' group data.
                    Case "LocalGroupUpdate"
                        If Not _LocalMember Is Nothing AndAlso Not LocalMember.Parent Is Nothing Then
                            LocalMember.Parent.ExtraData.SetData(Com.Buffer)
                        End If
                    ' Member data refresh: raises LocalReLogon and, for a SID-bound logon,
                    ' rewrites the three config entries so that a later restore gets the new data.
                    Case "LocalUpdate"
                        If Not _LocalMember Is Nothing Then
                            _LocalMember.ExtraData.SetData(Com.Buffer)
                            RaiseEvent LocalReLogon(_LocalMember)
                            If BoundToSid Then
                                'The LocalDataStorage should be updated with the new data
                                Dim Sid As String = SoftPlugin.CurrentUserToken.GetSid()
                                If Sid Is Nothing Then Sid = "98"

                                SoftPlugin.SaveIntoConfig(Name, "Sid" & Sid & "Member", LocalMember.GetRestorableData)
                                SoftPlugin.SaveIntoConfig(Name, "Sid" & Sid & "GroupData", LocalMember.Parent.ExtraData.GetData)
                                SoftPlugin.SaveIntoConfig(Name, "Sid" & Sid & "GroupName", Encoding.Unicode.GetBytes(LocalMember.Parent.Name))
                            End If
                        End If

                End Select

            End If
        End Sub

        ''' <summary>
        ''' Resets all client logon state and tells the teacher computer, when it is reachable, that
        ''' nobody is logged on. LocalLogoff is raised before _LocalMember is cleared, so handlers
        ''' can still read LocalMember.
        ''' </summary>
        Private Sub LogoffLocal()
            DelayLoad = False
            If Not MinuteTimer Is Nothing Then
                MinuteTimer.Enabled = False
                ' Because MinuteTimer is WithEvents, setting it to Nothing also detaches
                ' MinuteTimer_Tick.
                MinuteTimer = Nothing
            End If
            _MinutesLeft = -1
            _LocalLoggedOn = False
            _BoundToSid = False
            If BasePlugin.TeacherIsAvailable Then SendSomething(Command.FromData("CurrentMember", "none", Name, False), BasePlugin.Teacher)
            RaiseEvent LocalLogoff()
            _LocalMember = Nothing
        End Sub

        ''' <summary>
        ''' Client side: either warns about a failed attempt or loads a LogonUser command into the
        ''' Cur* fields, then opens the CommLogon dialog or refreshes the open one.
        ''' </summary>
        Private Sub LogonItemArrival(ByVal Com As Command)
            Dim Force As Boolean
            Dim frm As Form
            ' After either warning, the code below reopens the dialog with the Cur* lists kept
            ' from the last LogonUser; Force stays False in that case, so that dialog may be
            ' closed.
            If Com.CommandCode = "LogonUnSuccessful" Then
                System.Windows.Forms.MessageBox.Show("Sie konnten nicht angemeldet werden, da ein anderer Benutzer bereits unter dem von Ihnen gewählten Benutzernamen angemeldet ist.", "Anmeldung fehlgeschlagen", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ElseIf Com.CommandCode = "LogonFalsePass" Then
                System.Windows.Forms.MessageBox.Show("Sie konnten nicht angemeldet werden, da das Passwort ungültig war.", "Passwort falsch", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                Dim i As Integer
                Dim PossibleUsers As Argument
                PossibleUsers = Com.Arguments.Item("PossibleUsers")
                If Com.Arguments.ContainsKey("TimeLimit") Then
                    ' TimeLimit is parsed with invariant digits, and a missing TimeLimit gives -1.
                    ' Example: '45' starts a 45-minute countdown at LogonSuccessful.
                    _MinutesLeft = Integer.Parse(Com.Arguments("TimeLimit").Value, NumberFormatInfo.InvariantInfo)
                Else
                    _MinutesLeft = -1
                End If
                ' CurGroupName is only overwritten when GroupName is sent, so a LogonCustomGroup
                ' command leaves the previous value in place.
                If Com.Arguments.ContainsKey("GroupName") Then CurGroupName = Com.Arguments("GroupName").Value
                ' The sender writes CInt(Force), which is '-1' for True and '0' for False, so any
                ' value other than '0' forces the logon.
                Force = Com.Arguments.ContainsKey("ForceLogon") AndAlso Com.Arguments("ForceLogon").Value <> "0"
                BindToSID = Com.Arguments.ContainsKey("BindToSID")
                AllowMultiLogon = Com.Arguments.ContainsKey("AllowMultiLogon")
                Dim cData As String = PossibleUsers.Value
                ' PossibleUsers looks like 'u1±G±±u2±G±±' with a trailing '±±'. That example
                ' splits into 'u1±G', 'u2±G' and an empty element, so upper bound Length - 2 = 1
                ' keeps two entries. An empty string gives one element and upper bound -1, which
                ' makes the arrays empty.
                Dim SplitData() As String = Regex.Split(cData, "±±")

                ' The sender uses Boolean.ToString, which produces 'True' or 'False', and
                ' Boolean.Parse accepts both.
                CurCanChose = Boolean.Parse(Com.Arguments.Item("CanChoose").Value)
                ReDim CurUserArray(SplitData.Length - 2)
                ReDim CurGroupArray(SplitData.Length - 2)

                For i = 0 To CurGroupArray.Length - 1
                    CurUserArray(i) = Regex.Split(SplitData(i), "±")(0)
                    CurGroupArray(i) = Regex.Split(SplitData(i), "±")(1)
                Next i

                ' With no group name and no users there is nothing to offer, so no dialog is
                ' shown.
                If CurGroupName Is Nothing AndAlso CurGroupArray.Length = 0 Then
                    Exit Sub
                End If

            End If
            ' A dialog that is still open is only refilled, not recreated; the backdrop form and
            ' CurForce are handled only for a newly created dialog.
            Dim LogonAlreadyShown As Boolean = Not Logon Is Nothing AndAlso Not Logon.IsDisposed
            If Not LogonAlreadyShown Then Logon = New CommLogon
            Logon.SetGroupsAndUsers(CurGroupArray, CurUserArray, CurCanChose, CurGroupName)
            ' A forced logon cannot be closed by the user.
            Logon.AllowClose = Not Force
            If Not LogonAlreadyShown Then
                ' For a forced logon, a borderless, maximized, topmost form in the desktop color
                ' covers the screen and owns the dialog; Logon_Closing disposes it through
                ' Logon.Owner.
                If Force Then
                    frm = New Form
                    With frm
                        .BackColor = SystemColors.Desktop
                        .WindowState = FormWindowState.Maximized
                        .FormBorderStyle = FormBorderStyle.None
                        .TopMost = True
                        .Show()
                        ' Bounds are set after Show so that Screen.FromControl can find the screen
                        ' the form is on.
                        .Bounds = Screen.FromControl(frm).Bounds
                    End With
                End If
                CurForce = Force

                If Force Then
                    Logon.Owner = frm
                End If

                Logon.Show()
            End If
        End Sub
#End Region

#Region "New 1.2"

        ''' <summary>
        ''' When the UI becomes available, a parked logon command is replayed; otherwise a SID-bound
        ''' member is restored from config if one exists. When the UI goes away, the client logs off
        ''' locally.
        ''' </summary>
        Private Sub SoftPlugin_UIStateChanged(ByVal UIAvailable As Boolean) Handles SoftPlugin.UIStateChanged
            If UIAvailable Then
                If DelayLoad AndAlso Not DelayedItem Is Nothing Then
                    LogonItemArrival(DelayedItem)
                    DelayedItem = Nothing
                    DelayLoad = False
                Else
                    Dim ConfigData As Byte()
                    Dim Sid As String = SoftPlugin.CurrentUserToken.GetSid()
                    If Sid Is Nothing Then Sid = "98"

                    ' The member block is written by Member.GetRestorableData in the BindToSID or
                    ' LocalUpdate handlers. If it is absent, this SID has no bound logon and
                    ' nothing more happens.
                    SoftPlugin.LoadFromConfig(ConfigData, Name, "Sid" & Sid & "Member")

                    If Not ConfigData Is Nothing Then
                        _LocalMember = Group.Member.RestoreFromdata(ConfigData)
                        _LocalMember.Parent = New Group
                        ConfigData = Nothing

                        SoftPlugin.LoadFromConfig(ConfigData, Name, "Sid" & Sid & "GroupData")

                        If Not ConfigData Is Nothing Then LocalMember.Parent.ExtraData.SetData(ConfigData)
                        ConfigData = Nothing

                        SoftPlugin.LoadFromConfig(ConfigData, Name, "Sid" & Sid & "GroupName")

                        ' The group name is stored as UTF-16 bytes; without it, the restored
                        ' Parent keeps the empty name set by the Group constructor.
                        If Not ConfigData Is Nothing Then _LocalMember.Parent.Name = Encoding.Unicode.GetString(ConfigData)
                        ' A restored logon counts as logged on and bound, and the teacher computer
                        ' is told which member is here so it can rebind through CurrentMember.
                        _LocalLoggedOn = True
                        _BoundToSid = True
                        RaiseEvent LocalLogon(_LocalMember)
                        If BasePlugin.TeacherIsAvailable Then
                            SendSomething(Command.FromData("CurrentMember", LocalMember.Name + "±" + LocalMember.Parent.Name, Name, False), BasePlugin.Teacher)
                        End If
                    End If
                End If

            Else
                ' LogoffLocal also reports 'none' to a reachable teacher computer. The SID-bound
                ' config entries are kept, so the member comes back when the UI returns.
                LogoffLocal()
            End If
        End Sub

        ''' <summary>
        ''' Runs on the dialog's Closed event. On OK, it sends UserLoggedOn with the typed values to
        ''' the teacher computer, or warns when that computer is not connected; any other result is
        ''' logged as a cancellation.
        ''' </summary>
        Private Sub Logon_Closing(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logon.Closed

            If Logon.DialogResult = Windows.Forms.DialogResult.OK Then
                Dim LogonCmd As Command
                Dim User As String
                Dim Group As String
                Dim Passwrd As String
                User = Logon.User
                Group = Logon.Group
                Passwrd = Logon.Password

                ' These are kept for the CurrentGroup and LogonSuccessful replies, which rebuild
                ' _LocalMember from them.
                LastRequestedLogonName = User
                LastRequestedLogonPassword = Passwrd
                LastRequestedGroupName = Group

                LogonCmd = Command.FromSecureData("UserLoggedOn", "", Name, New Args(New Argument() {}), False, "")

                LogonCmd.Arguments.AddArg(User, "UserName")
                LogonCmd.Arguments.AddArg(Group, "Group")
                LogonCmd.Arguments.AddArg(Passwrd, "Password")
                ' The flags are sent as presence-only arguments, matching the ContainsKey checks
                ' in the UserLoggedOn handler.
                If BindToSID Then LogonCmd.Arguments.AddArg("BindToSID", "BindToSID")
                If AllowMultiLogon Then LogonCmd.Arguments.AddArg("AllowMultiLogon", "AllowMultiLogon")
                If BasePlugin.TeacherIsAvailable Then
                    SendSomething(LogonCmd, BasePlugin.Teacher)
                Else

                    MsgBox("Sie konnten nicht angemeldet werden, da der Computer momentan nicht mit dem Administrations- Rechner verbunden ist.", MsgBoxStyle.OkOnly Or _
                           MsgBoxStyle.Exclamation, "Anmeldung nicht möglich")
                End If
            Else
                If Not LoggingPlugin Is Nothing Then
                    LoggingPlugin.Log(LoggingPlugin.ErrorImportance.[Error], LoggingPlugin.ErrorType.UI, LoggingPlugin.ErrorSource.Module _
                                      , "Mitglieds- Anmeldung durch Benutzer abgebrochen. Der Kurs konnte dort nicht gestartet werden.", "Versuchen Sie erneut, den Kurs zu starten.", 0, _
                                      GUIName, "")
                End If
            End If

            ' CurForce tells whether the dialog was opened with a backdrop form as its owner; that
            ' form is disposed here.
            If CurForce Then
                Logon.Owner.Dispose()
            End If
            ' Clearing the WithEvents field detaches this handler and lets LogonItemArrival create
            ' a new dialog next time.
            Logon = Nothing
        End Sub

#End Region

#Region "SubClasses"
        '''<summary>Represents a group of users.</summary>
        Public NotInheritable Class Group
            Public Delegate Sub MemberAddedDelegate(ByVal Sender As Group, ByVal Member As Member)
            Public Delegate Sub MemberBeforeRemovedDelegate(ByVal Sender As Group, ByVal Member As Member)

            ''' <summary>
            ''' A member of a group: name, password, the computers it is logged on at (keyed by
            ''' OwnKey), its owning Group and free-form DataClass fields. On a client it also
            ''' represents the local logon.
            ''' </summary>
            Public NotInheritable Class Member
                ''' <summary>
                ''' Filled on the admin side as logons succeed or are rebound, and emptied when a
                ''' computer reports 'none' or is lost. CopyFrom, DeepCopy and the restorable format
                ''' do not carry it.
                ''' </summary>
                Public ReadOnly Property ComputersLoadedOn() As CommSocketList

                Public Property Name() As String
                Public Property Password() As String
                Public Property Parent() As Group

                Public ReadOnly Property ExtraData() As DataClass

                Public Property IsntLocal() As Boolean

                ''' <summary>
                ''' Name and password start empty; the UserLoggedOn handler fills an empty password
                ''' from the first logon.
                ''' </summary>
                Public Sub New()
                    _ExtraData = New DataClass
                    _ComputersLoadedOn = New CommSocketList
                    _Name = ""
                    _Password = ""
                End Sub

                ''' <summary>
                ''' Copies name, password and data fields, the fields through a GetData/SetData
                ''' round trip; Parent and ComputersLoadedOn stay unchanged.
                ''' </summary>
                Public Sub CopyFrom(ByVal Source As Member)
                    Name = Source.Name
                    Password = Source.Password
                    ExtraData.SetData(Source.ExtraData.GetData)
                End Sub

                ''' <summary>
                ''' Returns a new member with the same name, password and field data; Parent stays
                ''' Nothing for the caller to set, as Group.DeepCopy does.
                ''' </summary>
                Public Shared Function DeepCopy(ByVal Source As Member) As Member
                    Dim NewMember As New Member
                    NewMember.Name = Source.Name
                    NewMember.ExtraData.SetData(Source.ExtraData.GetData)
                    NewMember.Password = Source.Password

                    Return NewMember
                End Function

                ''' <summary>
                ''' The first 4 bytes hold the length, via BitConverter in machine byte order, of a
                ''' UTF-16 'name±password' block; that block and then the DataClass bytes follow.
                ''' Example: name 'ab' and password 'x' give 'ab±x', 4 characters or 8 bytes, so the
                ''' prefix holds 8 and the data starts at offset 12.
                ''' </summary>
                Public Function GetRestorableData() As Byte()
                    Dim Data As Byte() = ExtraData.GetData()
                    Dim tempData2 As Byte()
                    tempData2 = Encoding.Unicode.GetBytes(Name + "±" + Password)
                    Dim ReturnData(4 + tempData2.Length + Data.Length) As Byte
                    BitConverter.GetBytes(tempData2.Length).CopyTo(ReturnData, 0)
                    tempData2.CopyTo(ReturnData, 4)
                    Data.CopyTo(ReturnData, tempData2.Length + 4)
                    Return ReturnData
                End Function

                ''' <summary>
                ''' Reverses GetRestorableData: reads the 4-byte prefix, decodes the name block and
                ''' splits it at '±', then passes the rest to DataClass.SetData, which locates its
                ''' fields through its own header. Parent stays Nothing.
                ''' </summary>
                Public Shared Function RestoreFromdata(ByVal RestoreData As Byte()) As Member
                    Dim tempData As Byte()
                    Dim NameData As Byte()
                    Dim SaveDataLength As Integer
                    SaveDataLength = BitConverter.ToInt32(RestoreData, 0)
                    ReDim NameData(SaveDataLength - 1)
                    System.Array.Copy(RestoreData, 4, NameData, 0, SaveDataLength)
                    ReDim tempData(RestoreData.Length - SaveDataLength - 4 - 1)
                    System.Array.Copy(RestoreData, SaveDataLength + 4, tempData, 0, tempData.Length)
                    Dim Part1 As String = Encoding.Unicode.GetString(NameData)
                    ' The split assumes that neither the name nor the password contains '±'.
                    Dim UserName As String = Regex.Split(Part1, "±")(0)
                    Dim Pass As String = Regex.Split(Part1, "±")(1)
                    Dim ReturnMember As New Member
                    ReturnMember.Name = UserName
                    ReturnMember.Password = Pass
                    ReturnMember.ExtraData.SetData(tempData)
                    Return ReturnMember
                End Function
            End Class

            Public Sub New()
                _Name = ""
                _Members = New MemberList
                _ExtraData = New DataClass
            End Sub

            ''' <summary>
            ''' Raised only by AddMember, RemoveMember and RenameMember; changes made directly on
            ''' Members raise nothing, and RemoveGroup and OnBeforeRemove empty groups that way.
            ''' </summary>
            Public Event MemberRemoved As MemberBeforeRemovedDelegate
            Public Event MemberAdded As MemberAddedDelegate
            Public Event MemberBeforeRemoved As MemberBeforeRemovedDelegate

            ''' <summary>
            ''' Returns the new member with Parent set to this group, or Nothing if the name is
            ''' already taken; MemberAdded is raised and the plugin relays it.
            ''' </summary>
            Public Function AddMember(ByVal MemberName As String) As Member
                If Not Members.Contains(MemberName) Then
                    Dim LocalMember As New Member
                    LocalMember.Name = MemberName
                    LocalMember.Parent = Me
                    Members.Add(MemberName, LocalMember)
                    RaiseEvent MemberAdded(Me, LocalMember)
                    Return LocalMember

                Else
                    Return Nothing

                End If
            End Function

            ''' <summary>
            ''' Copies name, data fields and members, each member through Member.DeepCopy with
            ''' Parent pointing at the copy. No logon state is carried over, and no plugin handlers
            ''' are attached to the copy.
            ''' </summary>
            Public Shared Function DeepCopy(ByVal Source As Group) As Group
                Dim NewGroup As New Group
                NewGroup.ExtraData.SetData(Source.ExtraData.GetData)
                NewGroup.Name = Source.Name

                For Each Member As Member In Source.Members.Values
                    NewGroup.Members.Add(Member.Name, Member.DeepCopy(Member))
                    NewGroup.GetMember(Member.Name).Parent = NewGroup
                Next
                Return NewGroup
            End Function

            ''' <summary>
            ''' Adds deep copies of Source's members to the existing Members and takes Source's name
            ''' and data; members already present are kept.
            ''' </summary>
            Public Sub CopyFrom(ByVal Source As Group)
                Name = Source.Name
                ExtraData.SetData(Source.ExtraData.GetData)
                For Each Member As Member In Source.Members.Values
                    Members.Add(Member.Name, Member.DeepCopy(Member))
                    GetMember(Member.Name).Parent = Me
                Next
            End Sub

            Public Function ContainsMember(ByVal MemberName As String) As Boolean
                Return Members.Contains(MemberName)
            End Function

            Public Function ContainsMember(ByVal Member As Member) As Boolean
                Return Members.ContainsValue(Member)
            End Function

            ''' <summary>
            ''' MemberBeforeRemoved comes first, so the plugin's relay can log the member off at its
            ''' computers while the member is still in the list.
            ''' </summary>
            Public Sub RemoveMember(ByVal MemberName As String)
                If Members.Contains(MemberName) Then
                    Dim LocalMember As Member
                    LocalMember = Members.Item(MemberName)
                    RaiseEvent MemberBeforeRemoved(Me, LocalMember)
                    Members.Remove(MemberName)
                    RaiseEvent MemberRemoved(Me, LocalMember)
                End If
            End Sub

            ''' <summary>
            ''' Rekeys a member only if the old key exists and the new one is free. It raises
            ''' MemberRemoved and MemberAdded but not MemberBeforeRemoved, so a rename does not log
            ''' the member off. Both lookups always run because And does not short-circuit.
            ''' </summary>
            Public Sub RenameMember(ByVal Key As String, ByVal NewKey As String)
                If Members.Contains(Key) And Members.Contains(NewKey) = False Then
                    Dim LMem As Member
                    LMem = Members.Item(Key)
                    Members.Remove(Key)
                    RaiseEvent MemberRemoved(Me, LMem)
                    LMem.Name = NewKey
                    Members.Add(NewKey, LMem)

                    RaiseEvent MemberAdded(Me, LMem)
                End If
            End Sub

            ''' <summary>
            ''' These helpers forward to the named member's DataClass; GetMember returns Nothing for
            ''' an unknown name.
            ''' </summary>
            Public Sub AddMemberData(ByVal Member As String, ByVal Name As String, ByVal Key As String, ByVal Data() As Byte)
                GetMember(Member).ExtraData.AddField(Name, Key, Data)
            End Sub

            Public Sub RemoveMemberData(ByVal Member As String, ByVal Name As String, ByVal Key As String)
                GetMember(Member).ExtraData.RemoveField(Name, Key)
            End Sub

            Public Function GetMemberData(ByVal Member As String, ByVal Name As String, ByVal Key As String) As Byte()
                Return GetMember(Member).ExtraData.ReadField(Name, Key)
            End Function

            ''' <summary>
            ''' Looks the member up by name and returns Nothing when it is absent.
            ''' </summary>
            Public Function GetMember(ByVal MemberName As String) As Member
                If Members.Contains(MemberName) Then
                    Dim LMem As Member
                    LMem = Members.Item(MemberName)
                    Return LMem

                Else
                    Return Nothing

                End If
            End Function

            ''' <summary>
            ''' Packs all members: a 4-byte header length, a UTF-16 header 'Name±±start±end±±...'
            ''' with offsets into the member area, then the concatenated Member.GetRestorableData
            ''' blocks. Example: group 'G' with blocks of 30 and 40 bytes gets the header
            ''' 'G±±0±30±±30±70±±'. The group's own ExtraData is not part of this format.
            ''' </summary>
            Public Function GetRestorableData() As Byte()

                Dim MemberData As New ArrayList
                For Each NextMember As Member In Members.Values
                    MemberData.Add(NextMember.GetRestorableData)
                Next

                Dim OverLength As Integer = 0
                For Each cfg As Byte() In MemberData
                    OverLength += cfg.Length
                Next

                Dim tempArray As Byte() = New Byte(OverLength - 1) {}
                Dim tempArray2 As Byte()

                Dim GrpHeader As String = Name + "±±"
                Dim LastIndex As Integer = 0
                Dim LastIndex2 As Integer = 0

                For Each cfg As Byte() In MemberData
                    LastIndex = LastIndex2
                    LastIndex2 = LastIndex + cfg.Length
                    Array.Copy(cfg, 0, tempArray, LastIndex, cfg.Length)
                    ' Every entry ends in '±±', so the header ends in an empty segment that
                    ' FromRestorable skips.
                    GrpHeader &= LastIndex.ToString + "±" + LastIndex2.ToString + "±±"
                Next

                tempArray2 = Encoding.Unicode.GetBytes(GrpHeader)

                ' Upper bound 3 + header + data gives exactly 4 + header + data bytes.
                Dim ReturnArray As Byte() = New Byte(3 + tempArray2.Length + tempArray.Length) {}

                BitConverter.GetBytes(tempArray2.Length).CopyTo(ReturnArray, 0)
                tempArray2.CopyTo(ReturnArray, 4)
                tempArray.CopyTo(ReturnArray, 4 + tempArray2.Length)

                Return ReturnArray

            End Function

            ''' <summary>
            ''' Reverses GetRestorableData. Splitting 'G±±0±30±±30±70±±' at '±±' gives 'G', '0±30',
            ''' '30±70' and '', so segment 0 is the name and i2 runs from 1 to Length - 2. Each
            ''' offset is shifted by 4 + header length to reach its member block. Members are added
            ''' directly, so no events fire.
            ''' </summary>
            Public Shared Function FromRestorable(ByVal RestoreData As Byte()) As Group
                Dim ReturnGroup As New Group
                Dim SaveHeaderLen As Integer = BitConverter.ToInt32(RestoreData, 0)
                Dim SaveHeaderArray As Byte() = New Byte(SaveHeaderLen - 1) {}
                Array.Copy(RestoreData, 4, SaveHeaderArray, 0, SaveHeaderLen)
                Dim SaveHeader As String = Encoding.Unicode.GetString(SaveHeaderArray)
                Dim HeaderSplit As String() = Regex.Split(SaveHeader, "±±")

                ReturnGroup.Name = HeaderSplit(0)

                For i2 As Integer = 1 To HeaderSplit.Length - 1 - 1
                    Dim Line As String = HeaderSplit(i2)
                    Dim StartPos As Integer = Integer.Parse(Regex.Split(Line, "±")(0))
                    Dim EndPos As Integer = Integer.Parse(Regex.Split(Line, "±")(1))
                    Dim MemberArray As Byte() = New Byte(EndPos - StartPos - 1) {}
                    Array.Copy(RestoreData, 4 + SaveHeaderLen + StartPos, MemberArray, 0, EndPos - StartPos)
                    Dim ReturnMember As Member = Member.RestoreFromdata(MemberArray)
                    ReturnMember.Parent = ReturnGroup
                    ReturnGroup.Members.Add(ReturnMember.Name, ReturnMember)

                Next

                Return ReturnGroup
            End Function

            Public Property Name() As String

            ''' <summary>
            ''' Keyed by member name; GetMember, ContainsMember and the plugin's lookups depend on
            ''' that key matching Member.Name, which RenameMember keeps in step.
            ''' </summary>
            Public ReadOnly Property Members() As MemberList

            Public ReadOnly Property ExtraData() As DataClass
        End Class


        '''<summary>Represents a class that holds data, based on names and keys.</summary>
        Public NotInheritable Class DataClass
            ''' <summary>
            ''' Stores Array under Name and then Key, creating the inner SortedList on first use and
            ''' replacing an existing entry with the same key; the array reference itself is stored.
            ''' </summary>
            Public Sub AddField(ByVal Name As String, ByVal Key As String, ByVal Array As Byte())
                If Members.Contains(Name) Then
                    Dim SL As SortedList
                    SL = Members.Item(Name)
                    If SL.Contains(Key) Then
                        SL.SetByIndex(SL.IndexOfKey(Key), Array)
                    Else
                        SL.Add(Key, Array)
                    End If
                Else
                    Members.Add(Name, New SortedList)
                    Dim SL As SortedList
                    SL = Members.Item(Name)
                    SL.Add(Key, Array)
                End If
            End Sub

            Public Function ContainsField(ByVal Name As String, ByVal Key As String) As Boolean
                If Members.Contains(Name) Then
                    If CType(Members.Item(Name), SortedList).Contains(Key) Then
                        Return True
                    End If
                End If
                Return False
            End Function

            ''' <summary>
            ''' Removing an unknown name or key does nothing; an inner list left empty stays in
            ''' place and adds no header entries.
            ''' </summary>
            Public Sub RemoveField(ByVal Name As String, ByVal Key As String)
                If Members.Contains(Name) Then
                    Dim SL As SortedList
                    SL = Members.Item(Name)
                    If SL.Contains(Key) Then SL.Remove(Key)
                End If
            End Sub

            ''' <summary>
            ''' Returns Nothing when the name or the key is missing.
            ''' </summary>
            Public Function ReadField(ByVal Name As String, ByVal Key As String) As Byte()
                If Members.Contains(Name) Then
                    Dim SL As SortedList
                    SL = Members.Item(Name)
                    If SL.Contains(Key) Then
                        Return SL.Item(Key)

                    End If
                End If
                Return Nothing
            End Function

            ''' <summary>
            ''' A 4-byte header length comes first, then a UTF-16 header with one
            ''' 'start±end±name±key±±' entry per field, then all arrays back to back. Both passes
            ''' enumerate the sorted lists in key order, so offsets and copies agree. Example: one
            ''' field 'N'/'K' of 3 bytes gives header '0±3±N±K±±', which is 9 characters or 18
            ''' bytes, and a 25-byte result.
            ''' </summary>
            Public Function GetData() As Byte()
                Dim ArrayLength As Integer = 0
                For Each ArrayList As SortedList In Members.Values
                    For Each Array As Byte() In ArrayList.Values
                        ArrayLength += Array.Length
                    Next
                Next
                Dim SavingArray As Byte() = New Byte(ArrayLength - 1) {}
                Dim LastSaveIndex As Integer = 0
                Dim LastSaveIndex2 As Integer = 0
                Dim Header As String = ""
                For Each DicEntry As DictionaryEntry In Members
                    For Each DicEntry2 As DictionaryEntry In CType(DicEntry.Value, SortedList)
                        LastSaveIndex = LastSaveIndex2
                        LastSaveIndex2 += CType(DicEntry2.Value, Byte()).Length
                        ' Names and keys are written unescaped, so the format requires that they
                        ' contain no '±'.
                        Header &= LastSaveIndex.ToString + "±" + LastSaveIndex2.ToString + "±" + DicEntry.Key.ToString + "±" + DicEntry2.Key.ToString + "±±"
                        CType(DicEntry2.Value, Byte()).CopyTo(SavingArray, LastSaveIndex)
                    Next
                Next

                Dim HeaderArray As Byte() = Encoding.Unicode.GetBytes(Header)
                Dim ReturnArray As Byte() = New Byte(3 + HeaderArray.Length + SavingArray.Length) {}
                BitConverter.GetBytes(HeaderArray.Length).CopyTo(ReturnArray, 0)
                HeaderArray.CopyTo(ReturnArray, 4)
                SavingArray.CopyTo(ReturnArray, 4 + HeaderArray.Length)

                Return ReturnArray
            End Function

            ''' <summary>
            ''' Replaces all fields with those in Data, which must come from GetData. An empty
            ''' DataClass writes an empty header, which splits into one element, so nothing is
            ''' added. Otherwise the loop stops at the first empty segment, the one after the last
            ''' '±±'.
            ''' </summary>
            Public Sub SetData(ByVal Data As Byte())
                Members.Clear()

                Dim HeaderLen As Integer = BitConverter.ToInt32(Data, 0)
                Dim HeaderArray As Byte() = New Byte(HeaderLen - 1) {}

                Array.Copy(Data, 4, HeaderArray, 0, HeaderLen)

                Dim Header As String = Encoding.Unicode.GetString(HeaderArray)
                Dim split() As String = Regex.Split(Header, "±±")

                If split.Length > 1 Then
                    For Each Line As String In split
                        If Line = "" Then Exit For

                        Dim StartPos As Integer = Integer.Parse(Regex.Split(Line, "±")(0))
                        Dim EndPos As Integer = Integer.Parse(Regex.Split(Line, "±")(1))
                        Dim FieldName As String = Regex.Split(Line, "±")(2)
                        Dim FieldKey As String = Regex.Split(Line, "±")(3)
                        Dim MemberArray As Byte() = New Byte(EndPos - StartPos - 1) {}
                        ' Field bytes sit after the 4-byte prefix and the header, at their
                        ' recorded start offset.
                        Array.Copy(Data, 4 + HeaderLen + StartPos, MemberArray, 0, MemberArray.Length)

                        If Members.Contains(FieldName) Then
                            Dim SL As SortedList
                            SL = Members.Item(FieldName)
                            If SL.Contains(FieldKey) Then
                                SL.SetByIndex(SL.IndexOfKey(FieldKey), MemberArray)
                            Else
                                SL.Add(FieldKey, MemberArray)
                            End If
                        Else
                            Members.Add(FieldName, New SortedList)
                            CType(Members.Item(FieldName), SortedList).Add(FieldKey, MemberArray)
                        End If
                    Next
                End If
            End Sub

            Public Sub New()

            End Sub

            ''' <summary>
            ''' Outer SortedList keyed by field name; each value is an inner SortedList mapping a
            ''' key to a byte array.
            ''' </summary>
            Private Members As New SortedList

        End Class
#End Region

#Region "LogON&LogOFF"
        '''<summary>Logs on a group on a given set of computers.</summary>
        Public Sub LogonGroup(ByVal Group As Group, ByVal Computers As List, ByVal UserNameChoosable As Boolean)
            ' Defaults: no time limit, no forced logon, no SID binding and no multi-logon.
            LogonGroup(Group, Computers, UserNameChoosable, 0, False, False, False)
        End Sub

        '''<summary>Logs on a group on a given set of computers.</summary>
        ''' <remarks>This will start a course.</remarks>
        Public Sub LogonGroup(ByVal Group As Group, ByVal Computers As List, ByVal UserNameChoosable As Boolean, _
                              ByVal TimeLimitInMinutes As Integer, ByVal Force As Boolean, ByVal BindToSid As Boolean, _
                              ByVal AllowMultiLogon As Boolean)
            ' Builds one LogonUser command that lists every member as 'name±group±±' and sends it
            ' to each computer; nothing else happens until clients answer with UserLoggedOn.
            ' Example: members u1 and u2 of G give PossibleUsers 'u1±G±±u2±G±±'.
            Dim Dta As Args
            Dim LogonCommand As Command
            Dim AvailableUsers As String = ""
            For Each NewMember As Group.Member In Group.Members.Values
                AvailableUsers &= NewMember.Name + "±" + NewMember.Parent.Name + "±±"
            Next
            Dta = New Args(New Argument() {New Argument("CanChoose", UserNameChoosable.ToString), _
                                           New Argument("PossibleUsers", AvailableUsers), _
                                           New Argument("GroupName", Group.Name)})
            LogonCommand = Command.FromData("LogonUser", "", Name, Dta, False, "")
            ' TimeLimit is only added for positive values; without it the client uses -1, meaning
            ' no limit.
            If TimeLimitInMinutes > 0 Then LogonCommand.Arguments.AddArg(TimeLimitInMinutes.ToString, "TimeLimit")
            ' CInt(True) is -1 in VB, so ForceLogon is '-1' or '0'; the client only checks for
            ' '0'.
            LogonCommand.Arguments.AddArg(CInt(Force).ToString(NumberFormatInfo.InvariantInfo), "ForceLogon")
            If BindToSid Then LogonCommand.Arguments.AddArg("BindToSID", "BindToSID")
            If AllowMultiLogon Then LogonCommand.Arguments.AddArg("AllowMultiLogon", "AllowMultiLogon")

            For Each SomeSocket As CommSocket In Computers.Values
                SomeSocket.SendSomething(LogonCommand, SomeSocket.StandardRemoteEndPoint, Name)
            Next
        End Sub

        '''<summary>Logs on a custom group on a given set of computers.</summary>
        Public Sub LogonCustomGroup(ByVal Members As List, ByVal Computers As List, ByVal UserNameChoosable As Boolean)
            ' Same defaults as the short LogonGroup overload.
            LogonCustomGroup(Members, Computers, UserNameChoosable, 0, False, False, False)
        End Sub

        '''<summary>Logs on a custom group on a given set of computers.</summary>
        Public Sub LogonCustomGroup(ByVal Members As List, ByVal Computers As List, ByVal UserNameChoosable As Boolean, _
                                    ByVal TimeLimitInMinutes As Integer, ByVal Force As Boolean, ByVal BindToSID As Boolean, _
                                    ByVal AllowMultiLogon As Boolean)
            ' An empty member list sends nothing. No GroupName argument is sent; each entry names
            ' its own group through Parent.Name, so members from several groups can be offered
            ' together.
            If Members.Count = 0 Then Exit Sub

            Dim Dta As Args
            Dim LogonCommand As Command
            Dim AvailableUsers As String = ""
            For Each NewMember As Group.Member In Members.Values
                AvailableUsers &= NewMember.Name + "±" + NewMember.Parent.Name + "±±"
            Next
            Dta = New Args(New Argument() {New Argument("CanChoose", UserNameChoosable.ToString), _
                                           New Argument("PossibleUsers", AvailableUsers)})

            LogonCommand = Command.FromData("LogonUser", "", Name, Dta, False, "")
            If TimeLimitInMinutes > 0 Then LogonCommand.Arguments.AddArg(TimeLimitInMinutes.ToString, "TimeLimit")
            LogonCommand.Arguments.AddArg(CInt(Force).ToString(NumberFormatInfo.InvariantInfo), "ForceLogon")
            If BindToSID Then LogonCommand.Arguments.AddArg("BindToSID", "BindToSID")
            If AllowMultiLogon Then LogonCommand.Arguments.AddArg("AllowMultiLogon", "AllowMultiLogon")

            For Each SomeSocket As CommSocket In Computers.Values
                SomeSocket.SendSomething(LogonCommand, SomeSocket.StandardRemoteEndPoint, Name)
            Next
        End Sub

        '''<summary>Logs off a given group.</summary>
        ''' <remarks>This will stop a course.</remarks>
        Public Sub LogoffGroup(ByVal Group As Group)
            ' Logs off every member of the group at every computer they are listed on.
            LogoffCustomGroup(Group.Members)
        End Sub

        '''<summary>Logs off a given custom group.</summary>
        Public Sub LogoffCustomGroup(ByVal Members As List)
            LogoffCustomGroup(Members.SimpleValueCollections)
        End Sub

        '''<summary>Logs off a given custom group.</summary>
        Public Sub LogoffCustomGroup(ByVal Members As ArrayList)
            ' Sends Logoff once per computer, skipping a computer already handled for an earlier
            ' member. ComputersLoadedOn is not changed here; each client answers with
            ' CurrentMember 'none' from LogoffLocal, and that handler detaches the computer.
            Dim DoneLogoffs As New SortedList

            For Each Member As Group.Member In Members
                For Each Socket As CommSocket In Member.ComputersLoadedOn.Values
                    If Not DoneLogoffs.ContainsValue(Socket) Then
                        Socket.SendSomething(Command.FromData("Logoff", "", Name, Nothing, False, ""), Socket.StandardRemoteEndPoint, Name)
                        DoneLogoffs.Add(Socket.OwnKey, Socket)
                    End If
                Next
            Next

            DoneLogoffs.Clear()
        End Sub
#End Region

#Region "Methods"

        ''' <summary>
        ''' Logs the logon, switches the computer's room-view tile to the group panel and raises
        ''' RemoteLogon.
        ''' </summary>
        Private Sub DoRemoteLogon(ByVal computer As CommSocket, ByVal member As Group.Member)
            If Not LoggingPlugin Is Nothing Then
                LoggingPlugin.Log(LoggingPlugin.ErrorImportance.Notification _
                                  , LoggingPlugin.ErrorType.Module _
                                  , LoggingPlugin.ErrorSource.Module _
                                  , "Anmeldung: Mitglied " + member.Name + " auf dem Computer " + computer.OwnKey + " angemeldet. Der Kurs wurde gestartet.", _
                                  "Auf dem Computer ist nun ein Mitglied angemeldet, Sie können nun weitere Aufgaben ausführen.", _
                                  0, _
                                  "Gruppenverwaltung", computer.OwnKey)

            End If
            Roomview.ApplyScreen(RoomGroupPanel, computer.OwnKey)
            RaiseEvent RemoteLogon(computer, member)
        End Sub

        Private Sub DoRemoteReLogon(ByVal computer As CommSocket, ByVal member As Group.Member)
            RaiseEvent RemoteReLogon(computer, member)
        End Sub

        ''' <summary>
        ''' computerAvailable is False when called from OnPCChanged for a lost computer and True
        ''' from the CurrentMember handler; the tile returns to Roomview's default screen.
        ''' </summary>
        Private Sub DoRemoteLogoff(ByVal computer As CommSocket, ByVal member As Group.Member, ByVal computerAvailable As Boolean)
            If Not LoggingPlugin Is Nothing Then
                LoggingPlugin.Log(LoggingPlugin.ErrorImportance.Warning _
                                  , LoggingPlugin.ErrorType.Module _
                                  , LoggingPlugin.ErrorSource.Module _
                                  , "Abmeldung: Mitglied " + member.Name + " auf dem Computer " + computer.OwnKey + " soeben abgemeldet. Der Kurs wurde beendet.", _
                                  "Auf dem Computer ist kein Mitglied angemeldet, Sie können keine Gruppen- Aufgaben auf diesem Computer ausführen.", _
                                  0, _
                                  "Gruppenverwaltung", computer.OwnKey)

            End If
            Roomview.ApplyScreen(Roomview.DefaultScreen, computer.OwnKey)
            RaiseEvent RemoteLogoff(computer, member, computerAvailable)
        End Sub

        ''' <summary>
        ''' Raised after logons and after a computer is rebound to a member.
        ''' </summary>
        Private Sub DoNewBinding(ByVal SenderSocket As CommSocket, ByVal Member As Group.Member)
            RaiseEvent NewBinding(SenderSocket, Member)
        End Sub

#End Region

#Region "GUI"

        ''' <summary>
        ''' Shows the group editor as content view, creating it on first use. The related-task list
        ''' is rebuilt with the start-course command and, when present, the permission editor.
        ''' </summary>
        Public Sub ShowGroupManager() Handles GroupEditorCommand.Execute
            If GroupForm Is Nothing Then GroupForm = New GroupMain(Me)
            SoftPlugin.AddContent(SoftPlugin.ContentTypeEnum.ContentView, GroupForm)
            CommandList.ClearRelatedTasks()
            CommandList.AddRelatedTask(GroupCommand)
#If WithoutPermManagement = 0 Then
            ' Compiled only when WithoutPermManagement is 0.
            If PluginInterface.Contains(PermissionManagementPlugin.DefaultName) Then
                Dim PermissionManagement As PermissionManagementPlugin = PluginInterface.GetPlugin(PermissionManagementPlugin.DefaultName)
                CommandList.AddRelatedTask(PermissionManagement.EditPermissions)
            End If
#End If
            CommandList.RefreshRelatedTaskList()
        End Sub

        Private Sub GroupEditorCommand_ExecuteAfterDrag(ByVal SelPCs As List) Handles GroupEditorCommand.ExecuteAfterDrag
            ShowGroupManager()
        End Sub

        ''' <summary>
        ''' Uses the current room-view selection as if those computers had been dropped on the
        ''' command.
        ''' </summary>
        Private Sub GroupCommandLogoff_Execute() Handles GroupCommandLogoff.Execute
            GroupCommandLogoff_ExecuteAfterDrag(Roomview.GetSelectedCommSockets)
        End Sub

        ''' <summary>
        ''' Collects each distinct member logged on at any selected computer and logs those members
        ''' off. A member is logged off at all of its computers, including unselected ones.
        ''' </summary>
        Private Sub GroupCommandLogoff_ExecuteAfterDrag(ByVal SelPCs As List) Handles GroupCommandLogoff.ExecuteAfterDrag
            If SelPCs.Count = 0 Then
                MsgBox("Sie haben keine Computer in der Raumansicht ausgewählt.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Keine Computer gewählt.")
            Else
                Dim UsersOnThesePCs As New ArrayList
                For Each LocalGroup As Group In Groups.Values
                    For Each LocalMember As Group.Member In LocalGroup.Members.Values
                        For Each SomePC As CommSocket In SelPCs.Values
                            If LocalMember.ComputersLoadedOn.Contains(SomePC.OwnKey) AndAlso Not UsersOnThesePCs.Contains(LocalMember) Then UsersOnThesePCs.Add(LocalMember)
                        Next
                    Next
                Next
                ' After ending a course, the related tasks offer the group editor, starting a
                ' course and, when present, CommLearning.NachbereitenCommand.
                If UsersOnThesePCs.Count > 0 Then
                    LogoffCustomGroup(UsersOnThesePCs)
                    CommandList.ClearRelatedTasks()
                    CommandList.AddRelatedTask(GroupEditorCommand)
                    CommandList.AddRelatedTask(GroupCommand)
                    If PluginInterface.Contains(CommLearningPlugin.DefaultName) Then
                        Dim CommLearning As CommLearningPlugin = PluginInterface.GetPlugin(CommLearningPlugin.DefaultName)
                        CommandList.AddRelatedTask(CommLearning.NachbereitenCommand)
                    End If

                    CommandList.RefreshRelatedTaskList()
                End If
            End If
        End Sub

#End Region

#Region "Pluginload"

        ''' <summary>This is where the setup of the plugin is done.</summary>
        Public Overrides Sub OnInsert()
            'Initialize:
            _Groups = New GroupList

            ' SoftPlugin, BasePlugin and the logging plugin are looked up on every side. The rest
            ' runs only on admin software, so Roomview, CommandList, AllComputers and the forms
            ' stay Nothing on a client.
            SoftPlugin = Me.PluginInterface.GetPlugin(SoftPlugin.DefaultName)
            BasePlugin = PluginInterface.GetPlugin(CommBase.BasePlugin.DefaultName)
            LoggingPlugin = PluginInterface.GetPlugin(LoggingPlugin.DefaultName)
            If SoftPlugin.IsAdminSoftware Then

                CommandList = PluginInterface.GetPlugin(CommandListPlugin.DefaultName)
                Roomview = PluginInterface.GetPlugin(RoomviewPlugin.DefaultName)

                GroupForm = New GroupMain(Me)
                GroupCommandWindow = New CommTeacherLogon(Me)

                'Initialize Command:
                GroupCommand = New CommandListPlugin.Command("Kurs starten", "Gruppenverwaltung", "Meldet auf den in der Raumansicht markierten Computern eine gesamte Gruppe oder einige ihrer Mitglieder an.", CommandListPlugin.Command.IconTypeConstants.MemberLogon, GroupCommandWindow.MainForm)
                GroupEditorCommand = New CommandListPlugin.Command("Gruppen verwalten", "Gruppenverwaltung", "Ermöglicht das Erstellen, Löschen und bearbeiten von Gruppen und bietet weitere Gruppenaufgaben.", CommandListPlugin.Command.IconTypeConstants.GroupEdit, Nothing)
                GroupCommandLogoff = New CommandListPlugin.Command("Kurs beenden", "Gruppenverwaltung", "Meldet auf den in der Raumansicht markierten Computern eine gesamte Gruppe oder einige ihrer Mitglieder ab.", CommandListPlugin.Command.IconTypeConstants.MemberLogoff, Nothing)
                AllComputers = New SortedList


                Dim ConfData() As Byte = Nothing
                Dim Grp As Group

                ' RestoreData is the block written by OnBeforeConfigSave: a 4-byte header length,
                ' a UTF-16 header of 'start±end±±' pairs, then one Group.GetRestorableData block
                ' per group.
                SoftPlugin.LoadFromConfig(ConfData, Name, "RestoreData")

                If Not ConfData Is Nothing Then

                    Dim cfgHeaderSize As Integer = BitConverter.ToInt32(ConfData, 0)
                    Dim cfgHeaderArray As Byte() = New Byte(cfgHeaderSize - 1) {}
                    Array.Copy(ConfData, 4, cfgHeaderArray, 0, cfgHeaderSize)

                    Dim cfgHeader As String = Encoding.Unicode.GetString(cfgHeaderArray)
                    Dim HeaderSplit() As String
                    HeaderSplit = Regex.Split(cfgHeader, "±±")
                    ' The loop stops at Length - 2 to skip the empty segment after the final '±±'.
                    ' Len holds an end offset, so a block is Len - Start bytes long. For
                    ' '0±100±±100±160±±' the blocks are bytes 0 to 99 and 100 to 159 of the data
                    ' area.
                    For i2 As Integer = 0 To HeaderSplit.Length - 1 - 1
                        Dim line As String = HeaderSplit(i2)
                        Dim Start As Integer = Integer.Parse(Regex.Split(line, "±")(0))
                        Dim Len As Integer = Integer.Parse(Regex.Split(line, "±")(1))

                        Dim tempData As Byte() = New Byte(Len - Start - 1) {}

                        Array.Copy(ConfData, cfgHeaderSize + 4 + Start, tempData, 0, Len - Start)

                        Grp = Nothing

                        Grp = Group.FromRestorable(tempData)

                        ' Attached so that member changes in restored groups are relayed just like
                        ' those in groups from AddGroup.
                        AddHandler Grp.MemberAdded, AddressOf OnMemberAdded
                        AddHandler Grp.MemberBeforeRemoved, AddressOf OnMemberBeforeRemoved
                        AddHandler Grp.MemberRemoved, AddressOf OnMemberRemoved

                        Groups.Add(Grp.Name, Grp)

                        RaiseEvent GroupAdded(Grp)

                    Next
                End If
                CommandList.AddCommand(GroupEditorCommand)
                CommandList.AddCommand(GroupCommand)
                CommandList.AddCommand(GroupCommandLogoff)
                CommandList.AddRelatedTask(GroupEditorCommand)
                CommandList.AddRelatedTask(GroupCommand)
                CommandList.RefreshRelatedTaskList()
                ' The group panel is the room-view tile that DoRemoteLogon and the CurrentMember
                ' rebinding apply.
                RoomGroupPanel = New GroupPanel.GroupPanel(Me)
                Roomview.RegisterComputerScreen(RoomGroupPanel)

                RaiseEvent GroupsLoaded()
            End If
        End Sub

        ''' <summary>
        ''' Whenever the teacher computer becomes reachable, the current member is reported as
        ''' 'member±group', or as 'none'. The admin's CurrentMember handler uses this report to
        ''' rebind or release the computer.
        ''' </summary>
        Private Sub TeacherAvailable(ByVal IsAv As Boolean, ByVal Teacher As Net.IPEndPoint) Handles BasePlugin.TeacherAvailable
            If IsAv Then
                If Not _LocalMember Is Nothing Then
                    SendSomething(Command.FromData("CurrentMember", LocalMember.Name + "±" + LocalMember.Parent.Name, Name, False), Teacher)
                Else
                    SendSomething(Command.FromData("CurrentMember", "none", Name, False), Teacher)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Leaves exactly the computer named PCName selected by toggling every tile whose selection
        ''' differs from that test, then runs the start-course command.
        ''' </summary>
        Public Sub ShowLogonBalloon(ByVal PCName As String)
            For Each Comp As Computer In Roomview.GetAllComputers()
                If Comp.IsSelected <> (Comp.Name = PCName) Then Comp.SelectDeselect()
            Next
            CommandList.ExecuteCommand(GroupCommand)
        End Sub

        ''' <summary>
        ''' Same selection step, then runs the end-course command.
        ''' </summary>
        Public Sub ShowLogoffBalloon(ByVal PCName As String)
            For Each Comp As Computer In Roomview.GetAllComputers()
                If Comp.IsSelected <> (Comp.Name = PCName) Then Comp.SelectDeselect()
            Next
            CommandList.ExecuteCommand(GroupCommandLogoff)
        End Sub


        ''' <summary>
        ''' On admin software, a lost computer is removed from every member's ComputersLoadedOn with
        ''' a remote logoff marked as unavailable; its AllComputers entry is kept.
        ''' </summary>
        Private Sub OnPCChanged(ByVal PC As CommSocket, ByVal ChangeType As BasePlugin.ComputerStateChangedEnumeration) Handles BasePlugin.ComputerStateChanged

            If Not SoftPlugin.IsAdminSoftware Then Return
            If ChangeType = BasePlugin.ComputerStateChangedEnumeration.LostComputer Then

                For Each LocalGroup As Group In Groups.Values
                    For Each LocalMember As Group.Member In LocalGroup.Members.Values
                        If LocalMember.ComputersLoadedOn.ContainsValue(PC) Then
                            LocalMember.ComputersLoadedOn.RemoveAt(LocalMember.ComputersLoadedOn.IndexOfValue(PC))
                            DoRemoteLogoff(PC, LocalMember, False)
                        End If
                    Next
                Next

            End If
        End Sub

        ''' <summary>
        ''' Writes all groups into the single config block that OnInsert reads back; GroupData is
        ''' sorted by group name, so that is the stored order. Example: blocks of 100 and 60 bytes
        ''' give header '0±100±±100±160±±' and a total of 4 + header bytes + 160.
        ''' </summary>
        Private Sub OnBeforeConfigSave() Handles SoftPlugin.BeforeConfigSave
            If SoftPlugin.IsAdminSoftware Then
                Dim GroupData As New SortedList
                Dim Header As String = ""
                Dim LastIndex As Integer = 0
                Dim LastIndex2 As Integer = 0

                For Each Grp As Group In Groups.Values
                    Dim RestoreData As Byte() = Grp.GetRestorableData
                    GroupData.Add(Grp.Name, RestoreData)
                Next

                Dim OverLength As Integer = 0
                For Each cfg As Byte() In GroupData.Values
                    OverLength += cfg.Length
                Next

                Dim DataArray As Byte() = New Byte(OverLength - 1) {}
                For Each Entry As DictionaryEntry In GroupData
                    LastIndex = LastIndex2
                    LastIndex2 += CType(Entry.Value, Byte()).Length
                    Header = Header & CStr(LastIndex) & "±" & CStr(LastIndex2) & "±±"
                    CType(Entry.Value, Byte()).CopyTo(DataArray, LastIndex)
                Next

                Dim HeaderArray As Byte() = Encoding.Unicode.GetBytes(Header)
                Dim ReturnArray As Byte() = New Byte(DataArray.Length + HeaderArray.Length + 4 - 1) {}
                BitConverter.GetBytes(HeaderArray.Length).CopyTo(ReturnArray, 0)
                HeaderArray.CopyTo(ReturnArray, 4)
                DataArray.CopyTo(ReturnArray, HeaderArray.Length + 4)

                GroupData.Clear()
                GroupData = Nothing

                SoftPlugin.SaveIntoConfig(Name, "RestoreData", ReturnArray)
            End If
        End Sub

#End Region

#Region "Help"

        ''' <summary>
        ''' The help plugin and its pages are set in OnOtherPluginInserted and cleared in
        ''' RemoveHelp.
        ''' </summary>
        Friend HelpPlug As HelpPlugin
        Friend StartAndStopCourse As HelpContent
        Friend ManageGroups As HelpContent
        Private ExecuteGroupCmds As HelpContent
        Private QuickSetupTask As QuickTaskCollection

        ''' <summary>
        ''' Removes the help entries only when the help plugin itself is about to be removed.
        ''' </summary>
        Public Overrides Sub OnOtherPluginBeforeRemove(ByVal plugin As PluginIFace.Plugin)
            If plugin Is HelpPlug AndAlso HelpPlug IsNot Nothing Then RemoveHelp()
        End Sub

        ''' <summary>
        ''' Registers help pages and quick tasks whenever a HelpPlugin is inserted.
        ''' </summary>
        Public Overrides Sub OnOtherPluginInserted(ByVal Plugin As PluginIFace.Plugin)
            If TypeOf Plugin Is HelpPlugin Then
                HelpPlug = CType(Plugin, HelpPlugin)
                AddHelp()
            End If
        End Sub

        Private Sub AddHelp()
            ManageGroups = New HelpContent("Gruppen erstellen und löschen", "Aufgaben\Gruppenverwaltung\Gruppen erstellen und löschen", _
                    HelpContent.GetSupportFilesForFileName(SoftPlugin.GetApplicationPath, "Help\CreateAndDeleteGroups.htm"))
            StartAndStopCourse = New HelpContent("Kurse starten und beenden", "Aufgaben\Gruppenverwaltung\Kurse starten und beenden", _
                    HelpContent.GetSupportFilesForFileName(SoftPlugin.GetApplicationPath, "Help\StartCourse.htm"))
            ExecuteGroupCmds = New HelpContent("Gruppenaufgaben ausführen", "Aufgaben\Gruppenverwaltung\Gruppenaufgaben ausführen", _
                    HelpContent.GetSupportFilesForFileName(SoftPlugin.GetApplicationPath, "Help\ExecGroupCmds.htm"))

            HelpPlug.AddContent(ManageGroups)
            HelpPlug.AddContent(StartAndStopCourse)
            HelpPlug.AddContent(ExecuteGroupCmds)
            QuickSetupTask = New QuickTaskCollection
            ' Quick-task labels depend on the variant reported by Localization.IsCommTeaching.
            If Localization.IsCommTeaching Then
                QuickSetupTask.Add(New QuickTask("Unterricht", "Einrichtung", "Klasse einrichten", ManageGroups, 2))
                QuickSetupTask.Add(New QuickTask("Seminar", "Einrichtung", "Teilnehmer bekannt geben", ManageGroups, 2))
            Else
                QuickSetupTask.Add(New QuickTask("Teamwork", "Einrichtung", "Teams einrichten", ManageGroups, 2))
                QuickSetupTask.Add(New QuickTask("Meeting", "Einrichtung", "Teilnehmer bekannt geben", ManageGroups, 2))
            End If
            HelpPlug.AddQuickTasks(QuickSetupTask)
        End Sub

        Private Sub RemoveHelp()
            HelpPlug.RemoveContent(ManageGroups)
            HelpPlug.RemoveContent(StartAndStopCourse)
            HelpPlug.RemoveContent(ExecuteGroupCmds)
            HelpPlug.RemoveQuickTasks(QuickSetupTask)
            QuickSetupTask = Nothing
            ManageGroups = Nothing
            StartAndStopCourse = Nothing
            ExecuteGroupCmds = Nothing
            QuickSetupTask = Nothing
            HelpPlug = Nothing
        End Sub

#End Region

#Region "General"
        ''' <summary>
        ''' Empties each group directly through Members, which raises no member events and so sends
        ''' no logoffs, and detaches the relay handlers. Commands, forms, the room-view panel and
        ''' plugin references are released afterwards.
        ''' </summary>
        Public Overrides Sub OnBeforeRemove()
            While Groups.Count > 0
                Dim GrpToRemove As Group = Groups.GetByIndex(0)

                While GrpToRemove.Members.Count > 0

                    GrpToRemove.Members.Remove(GrpToRemove.Members.GetByIndex(0))

                End While

                RemoveHandler GrpToRemove.MemberAdded, AddressOf OnMemberAdded
                RemoveHandler GrpToRemove.MemberBeforeRemoved, AddressOf OnMemberBeforeRemoved
                RemoveHandler GrpToRemove.MemberRemoved, AddressOf OnMemberRemoved

                Groups.Remove(GrpToRemove)

            End While
            _Groups = Nothing
            ' CommandList and Roomview are set on admin software; these checks skip their cleanup
            ' on a client.
            If Not CommandList Is Nothing Then
                CommandList.RemoveCommand(GroupEditorCommand)
                CommandList.RemoveCommand(GroupCommand)
                CommandList.RemoveCommand(GroupCommandLogoff)
                GroupCommandWindow.Dispose()
                GroupCommandWindow = Nothing
                GroupEditorCommand = Nothing
                GroupCommand = Nothing
                GroupCommandLogoff = Nothing
                CommandList = Nothing
            End If
            If Not GroupForm Is Nothing Then
                SoftPlugin.RemoveContent(SoftPlugin.ContentTypeEnum.ContentView, GroupForm)
                GroupForm.Dispose()
                GroupForm = Nothing
            End If
            If Not Roomview Is Nothing Then
                Roomview.UnregisterComputerScreen(RoomGroupPanel)
                RoomGroupPanel.Dispose()
                RoomGroupPanel = Nothing
                Roomview = Nothing
            End If
            LoggingPlugin = Nothing
            SoftPlugin = Nothing
            BasePlugin = Nothing
            AllComputers = Nothing
        End Sub

        ''' <summary>
        ''' Fixed key used to find this plugin through the plugin interface; through Name it also
        ''' names this plugin's section in the SoftPlugin config calls.
        ''' </summary>
        Public Shared ReadOnly Property DefaultName() As String
            Get
                Return "SolbeLio.CommTeaching.Plugins.CommGroup.CommGroupPlugin"
            End Get
        End Property

        Public Overrides ReadOnly Property Name() As String
            Get
                Return DefaultName
            End Get
        End Property

        Public ReadOnly Property Groups() As GroupList
            Get
                Return _Groups
            End Get
        End Property

        ''' <summary>
        ''' These read from the group editor form, which exists after OnInsert on admin software or
        ''' after ShowGroupManager.
        ''' </summary>
        Public Function GetSelectedGroup() As Group
            Return GroupForm.CurrentGroup
        End Function

        Public Function GetSelectedMember() As Group.Member
            Return GroupForm.CurrentMember
        End Function

        Public Function GetSelectedGroups() As Group()
            Return GroupForm.GetSelectedGroups
        End Function

        Public Function GetSelectedMembers() As Group.Member()
            Return GroupForm.GetSelectedMembers
        End Function
#End Region

#Region "GUITasks"

        ''' <summary>
        ''' Adds a menu entry for a group task unless one with the same text already exists. The
        ''' task is stored in the item's Tag and the item on the task, so the click handler and
        ''' RemoveGroupTask can find each other.
        ''' </summary>
        Public Sub AddGroupTask(ByVal Command As CommGroupTask)
            For Each CheckMItms As Menus.MenuCommand In GroupForm.GroupTaskMenu.MenuCommands
                If CheckMItms.Text = Command.TaskName Then Exit Sub
            Next
            Dim NewTaskItem As New Menus.MenuCommand(Command.TaskName)
            NewTaskItem.Tag = Command
            GroupForm.GroupTaskMenu.MenuCommands.Add(NewTaskItem)
            Command.GroupMenuItem = NewTaskItem
            AddHandler NewTaskItem.Click, AddressOf GroupTaskClicked
        End Sub

        ''' <summary>
        ''' The clicked item's Tag is the task; it receives the groups currently selected in the
        ''' editor.
        ''' </summary>
        Private Sub GroupTaskClicked(ByVal sender As Object, ByVal e As EventArgs)
            Dim ms As Menus.MenuCommand = sender
            Dim Command As CommGroupTask
            Command = ms.Tag
            Command.FireGroupTaskClicked(GroupForm.GetSelectedGroups)
        End Sub

        Private Sub MemberTaskClicked(ByVal sender As Object, ByVal e As EventArgs)
            Dim ms As Menus.MenuCommand = sender
            Dim Command As CommGroupTask
            Command = ms.Tag
            Command.FireMemberTaskClicked(GroupForm.GetSelectedMembers)
        End Sub

        ''' <summary>
        ''' Does nothing for a task without a menu item; otherwise detaches the click handler before
        ''' removing the entry.
        ''' </summary>
        Public Sub RemoveGroupTask(ByVal Command As CommGroupTask)
            If Command Is Nothing OrElse Command.GroupMenuItem Is Nothing Then Exit Sub
            If GroupForm.GroupTaskMenu.MenuCommands.Contains(Command.GroupMenuItem) Then

                RemoveHandler Command.GroupMenuItem.Click, AddressOf GroupTaskClicked
                GroupForm.GroupTaskMenu.MenuCommands.Remove(Command.GroupMenuItem)
                Command.GroupMenuItem = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Member-menu counterpart of AddGroupTask, with the same duplicate-text check.
        ''' </summary>
        Public Sub AddMemberTask(ByVal Command As CommGroupTask)
            For Each CheckMItms As Menus.MenuCommand In GroupForm.MembersTaskMenu.MenuCommands

                If CheckMItms.Text = Command.TaskName Then Exit Sub
            Next
            Dim NewTaskItem As New Menus.MenuCommand(Command.TaskName)
            NewTaskItem.Tag = Command

            GroupForm.MembersTaskMenu.MenuCommands.Add(NewTaskItem)
            Command.MemberMenuItem = NewTaskItem
            AddHandler NewTaskItem.Click, AddressOf MemberTaskClicked
        End Sub

        Public Sub RemoveMemberTask(ByVal Command As CommGroupTask)
            If Command Is Nothing OrElse Command.MemberMenuItem Is Nothing Then Exit Sub
            If GroupForm.MembersTaskMenu.MenuCommands.Contains(Command.MemberMenuItem) Then
                RemoveHandler Command.MemberMenuItem.Click, AddressOf MemberTaskClicked
                GroupForm.MembersTaskMenu.MenuCommands.Remove(Command.MemberMenuItem)
                Command.MemberMenuItem = Nothing
            End If
        End Sub
#End Region

#Region "SubDataManagement"

        ''' <summary>Adds a custom data entry to a group.</summary>
        Public Sub AddGroupData(ByVal Group As String, ByVal Name As String, ByVal Key As String, ByVal Data() As Byte)
            ' These helpers forward to the named group's DataClass; such fields reach clients as
            ' CurrentGroup or LocalGroupUpdate data.
            GetGroup(Group).ExtraData.AddField(Name, Key, Data)
        End Sub

        ''' <summary>Removes a custom data entry from a group.</summary>
        Public Sub RemoveGroupData(ByVal Group As String, ByVal Name As String, ByVal Key As String)
            GetGroup(Group).ExtraData.RemoveField(Name, Key)

        End Sub

        ''' <summary>Gets a custom data entry from a group.</summary>
        Public Function GetGroupData(ByVal Group As String, ByVal Name As String, ByVal Key As String) As Byte()
            Return GetGroup(Group).ExtraData.ReadField(Name, Key)
        End Function
#End Region

#Region "UtilFunctions"

        ''' <summary>Returns the group with the specified key.</summary>
        Public Function GetGroup(ByVal Key As String) As Group
            Return CType(Groups.Item(Key), Group)
        End Function

        ''' <summary>Returns True if the group with the specified key exists.</summary>
        Public Function ContainsGroup(ByVal Key As String) As Boolean
            Return Groups.Contains(Key)
        End Function

        ''' <summary>Returns True if the member with the specified key exists.</summary>
        Public Function ContainsMember(ByVal Key As String) As Boolean
            ' True if any group has a member under this name.
            For Each LocalGroup As Group In Groups.Values
                If LocalGroup.Members.Contains(Key) Then Return True
            Next
            Return False
        End Function

        ''' <summary>Returns the first member that matches a given name.</summary>
        Public Function GetFirstMemberWithName(ByVal Name As String) As Group.Member
            ' Groups are searched in enumeration order, so if two groups share a member name, the
            ' member from the first group is returned.
            For Each LocalGroup As Group In Groups.Values
                If LocalGroup.Members.Contains(Name) Then Return LocalGroup.Members.Item(Name)
            Next
            Return Nothing
        End Function

        ''' <summary>Adds a group with the specified name, then returns it.</summary>
        Public Function AddGroup(ByVal Key As String) As Group
            ' Returns Nothing if the name is taken. New groups get the relay handlers so their
            ' member events reach the plugin's events.
            If Not Groups.Contains(Key) Then
                Dim GroupItem As New Group
                GroupItem.Name = Key

                AddHandler GroupItem.MemberAdded, AddressOf OnMemberAdded
                AddHandler GroupItem.MemberBeforeRemoved, AddressOf OnMemberBeforeRemoved
                AddHandler GroupItem.MemberRemoved, AddressOf OnMemberRemoved

                Groups.Add(Key, GroupItem)

                RaiseEvent GroupAdded(GroupItem)

                Return GroupItem
            Else
                Return Nothing

            End If
        End Function

        ''' <summary>Removes a group with the specified name.</summary>
        Public Sub RemoveGroup(ByVal Key As String)
            If Groups.Contains(Key) Then
                Dim LGroup As Group
                LGroup = Groups.Item(Key)
                RemoveGroup(LGroup)
                LGroup = Nothing
            End If
        End Sub

        ''' <summary>Removes a group with the specified group object.</summary>
        Public Sub RemoveGroup(ByVal Grp As Group)
            ' Groups not in the list are ignored. Members are first logged off at their computers,
            ' with any exception swallowed so removal goes on. They are then cleared directly
            ' through Members without member events, and finally GroupBeforeRemoved, handler
            ' removal and GroupRemoved follow.
            If Not Groups.ContainsValue(Grp) Then Exit Sub

            Try
                LogoffGroup(Grp)
            Catch
            End Try

            While Grp.Members.Count > 0

                Grp.Members.Remove(Grp.Members.GetByIndex(0))

            End While

            RaiseEvent GroupBeforeRemoved(Grp)

            RemoveHandler Grp.MemberAdded, AddressOf OnMemberAdded
            RemoveHandler Grp.MemberBeforeRemoved, AddressOf OnMemberBeforeRemoved
            RemoveHandler Grp.MemberRemoved, AddressOf OnMemberRemoved

            Groups.Remove(Grp)

            RaiseEvent GroupRemoved(Grp)

        End Sub

        ''' <summary>Changes the name of a group.</summary>
        Public Sub RenameGroup(ByVal Key As String, ByVal NewKey As String)
            ' Rekeys a group, which listeners see as a removal followed by an addition; members
            ' stay logged on and keep their Parent.
            If Groups.Contains(Key) And Groups.Contains(NewKey) = False Then
                Dim LGroup As Group
                LGroup = Groups.Item(Key)

                RaiseEvent GroupBeforeRemoved(LGroup)
                Groups.Remove(Key)

                RaiseEvent GroupRemoved(LGroup)

                LGroup.Name = NewKey

                Groups.Add(NewKey, LGroup)

                RaiseEvent GroupAdded(LGroup)

            End If
        End Sub

        ''' <summary>Returns a list of all groups.</summary>
        Public Function GetGroups() As List
            ' Returns the GroupList instance itself as a List.
            Return Groups
        End Function

        ''' <summary>Updates a member on all remote computers that have this member logged on.</summary>
        Public Sub RefreshMemberOnRemote(ByVal member As Group.Member)
            ' Sends the group's data as LocalGroupUpdate and then the member's data as LocalUpdate
            ' to every computer the member is on, raising RemoteReLogon for each. Group data goes
            ' first because the client's LocalUpdate handler saves both to config for a SID-bound
            ' logon.
            Dim ldata As CommData
            Dim MemberData As CommData

            ' Without a Parent there is no group data to send, so the method throws.
            If member.Parent Is Nothing Then Throw New NullReferenceException("Parent of member is null")

            ldata = CommData.FromSecureByteArray(member.Parent.ExtraData.GetData, Name, "LocalGroupUpdate")
            MemberData = CommData.FromSecureByteArray(member.ExtraData.GetData, Name, "LocalUpdate")
            For Each SocketToSend As CommSocket In member.ComputersLoadedOn.Values
                SocketToSend.SendSomething(ldata, SocketToSend.StandardRemoteEndPoint, Name)
                SocketToSend.SendSomething(MemberData, SocketToSend.StandardRemoteEndPoint, Name)
                DoRemoteReLogon(SocketToSend, member)
            Next

        End Sub

        ''' <summary>Updates the member object on the specified client.</summary>
        Public Sub RefreshMemberOnRemote(ByVal member As Group.Member, ByVal client As CommSocket)
            ' Same as the overload above but limited to client, and only if client is listed in
            ' the member's ComputersLoadedOn; the match is by object identity.
            Dim ldata As CommData
            Dim MemberData As CommData
            If member.Parent Is Nothing Then Throw New NullReferenceException("Parent of member is null")
            ldata = CommData.FromSecureByteArray(member.Parent.ExtraData.GetData, Name, "LocalGroupUpdate")
            MemberData = CommData.FromSecureByteArray(member.ExtraData.GetData, Name, "LocalUpdate")

            For Each commSocket As CommSocket In member.ComputersLoadedOn.Values
                If commSocket Is client Then
                    commSocket.SendSomething(ldata, commSocket.StandardRemoteEndPoint, Name)
                    commSocket.SendSomething(MemberData, commSocket.StandardRemoteEndPoint, Name)
                    DoRemoteReLogon(commSocket, member)
                End If
            Next

        End Sub

        Private Sub OnMemberAdded(ByVal Sender As Group, ByVal Member As Group.Member)
            RaiseEvent MemberAdded(Sender, Member)
        End Sub

        ''' <summary>
        ''' Relays the event, then logs the member off at all of its computers while it is still
        ''' part of the group.
        ''' </summary>
        Private Sub OnMemberBeforeRemoved(ByVal Sender As Group, ByVal Member As Group.Member)
            RaiseEvent MemberBeforeRemoved(Sender, Member)

            Dim ToLogoff As New ArrayList
            ToLogoff.Add(Member)
            LogoffCustomGroup(ToLogoff)

        End Sub

        Private Sub OnMemberRemoved(ByVal Sender As Group, ByVal Member As Group.Member)
            RaiseEvent MemberRemoved(Sender, Member)

        End Sub

#End Region

#Region "RoomviewCoop"

        ''' <summary>
        ''' When set by Friend code in this assembly, room-view selection changes are not mirrored
        ''' into the group editor.
        ''' </summary>
        Friend DontHandleRVSelChanges As Boolean

        ''' <summary>
        ''' Checks a start-course request before the command runs; setting Cancel stops it. If no
        ''' groups exist, the user is sent to the group editor instead.
        ''' </summary>
        Private Sub GroupCommand_SelectionChanged(ByRef Cancel As Boolean) Handles GroupCommand.SelectionChanged
            If Groups.Count = 0 Then
                Windows.Forms.MessageBox.Show("Sie haben noch keine Gruppen definiert. Um einen Kurs zu starten, müssen Sie erst eine Gruppe erstellen und dieser Mitglieder zuordnen. Tun Sie dies im folgenden Fenster.", _
                                              "Keine Gruppen definiert", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Cancel = True
                ShowGroupManager()
            Else

                Dim SelectedSockets As List = Roomview.GetSelectedCommSockets
                Dim Ok As Boolean
                ' Ok ends True when nothing is selected or every selected computer already has an
                ' AllComputers entry; then there is nowhere to start a course, so the request is
                ' cancelled. Example: if one of three selected computers lacks an entry, Ok
                ' becomes False and the course window opens.
                If SelectedSockets.Count = 0 Then
                    Ok = True
                Else
                    Ok = True

                    For Each SomeSocket As CommSocket In SelectedSockets.Values
                        If Not AllComputers.Contains(SomeSocket.OwnKey) Then
                            Ok = False
                            Exit For
                        End If
                    Next

                End If
                If Ok Then
                    MsgBox("Bitte wählen Sie mindestens einen Computer aus, auf dem der Kurs nicht bereits gestartet ist.", MsgBoxStyle.Critical, "Ungültige Auswahl")
                    Cancel = True
                Else
                    ' ReDoList(False) refreshes the start-course window; the related tasks then
                    ' offer the group editor and, when present, the CommLearning commands.
                    GroupCommandWindow.ReDoList(False)

                    CommandList.ClearRelatedTasks()
                    CommandList.AddRelatedTask(GroupEditorCommand)
                    If PluginInterface.Contains(CommLearningPlugin.DefaultName) Then
                        Dim CommLearning As CommLearningPlugin = PluginInterface.GetPlugin(CommLearningPlugin.DefaultName)
                        CommandList.AddRelatedTask(CommLearning.VorbereitenCommand)
                        CommandList.AddRelatedTask(CommLearning.DurchfuehrenCommand)
                        CommandList.AddRelatedTask(CommLearning.ExamWriterCommand)
                    End If
                    CommandList.RefreshRelatedTaskList()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Mirrors the room-view selection into the group editor. The members logged on at the
        ''' selected computers are selected if they all belong to one group, their groups are
        ''' selected if there are several, and otherwise everything is deselected.
        ''' </summary>
        Private Sub Roomview_SelectedPCsChanged() Handles Roomview.SelectedComputersChanged
            If DontHandleRVSelChanges Then Exit Sub
            If GroupForm Is Nothing Then GroupForm = New GroupMain(Me)

            Dim SelectedPCs As List = Roomview.GetSelectedCommSockets
            Dim Groupsselected As New ArrayList
            Dim MembersSelected As New ArrayList
            For Each SomeSocket As CommSocket In SelectedPCs.Values
                Dim SocketMember As Group.Member = GetMemberForComputer(SomeSocket)
                If SocketMember IsNot Nothing Then
                    If Not Groupsselected.Contains(SocketMember.Parent) Then Groupsselected.Add(SocketMember.Parent)
                    If Not MembersSelected.Contains(SocketMember) Then MembersSelected.Add(SocketMember)
                End If
            Next
            If Groupsselected.Count > 0 Then
                If Groupsselected.Count = 1 Then
                    GroupForm.SelectMembers(Groupsselected(0), MembersSelected)
                Else
                    GroupForm.SelectGroups(Groupsselected)
                End If
            Else
                GroupForm.DeselectAll()
            End If

        End Sub

        ''' <summary>
        ''' Both course commands share the start-and-stop help page.
        ''' </summary>
        Private Sub GroupCommand_ShowHelp() Handles GroupCommand.ShowHelp
            If Not HelpPlug Is Nothing Then
                HelpPlug.ShowContent(StartAndStopCourse)
            End If
        End Sub

        Private Sub GroupCommandLogoff_ShowHelp() Handles GroupCommandLogoff.ShowHelp
            If Not HelpPlug Is Nothing Then
                HelpPlug.ShowContent(StartAndStopCourse)
            End If
        End Sub

        Private Sub GroupEditorCommand_ShowHelp() Handles GroupEditorCommand.ShowHelp
            If Not HelpPlug Is Nothing Then
                HelpPlug.ShowContent(ManageGroups)
            End If
        End Sub
#End Region

#Region "TimeSubs"
        ''' <summary>
        ''' Ticks once a minute while a limit is active. Example: TimeLimit 2 goes to 1 and then 0
        ''' on two ticks. At 0 the timer stops and a Logoff command with no sender socket runs
        ''' through ItemArrival, ending the course and clearing the SID-bound config.
        ''' </summary>
        Private Sub MinuteTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MinuteTimer.Tick
            If _MinutesLeft > -1 Then
                _MinutesLeft -= 1
                If _MinutesLeft = 0 Then
                    _MinutesLeft = -1
                    MinuteTimer.Enabled = False
                    ItemArrival(New Command("Logoff", "", Name, False), Nothing)
                End If
            End If
        End Sub
#End Region

    End Class

End Namespace
