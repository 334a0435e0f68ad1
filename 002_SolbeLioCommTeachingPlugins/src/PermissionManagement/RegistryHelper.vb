' Holds one named set of restrictions for a user session (Windows rights, start menu, program,
' folder and internet access) and applies them to or removes them from that user's registry hive.
' SetLocalRights stores the user token and applies every part; UnsetRights later uses that same
' token to undo them. MemberLogon and MemberLogoff are paired by a flag and also reach the hive
' through the stored token. FromString and ToString turn the whole set into a single delimited
' string and back. RightSetCollection holds several sets and finds them by Name.
Imports System.Collections.Generic
Imports System.Linq
Imports Microsoft.Win32
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Web.HttpUtility
Imports SolbeLio.CommTeaching.Extensions
Namespace PermissionManagement
Public NotInheritable Class RightSet

    Private _StartmenuRights As StartmenuInfo
    Private _FolderAccessRights As FolderAccessInfo
    Private _InternetAccessRights As InternetAccessInfo
    Private _WindowsAccessRights As ArrayList
    Private _ProgramAccessRights As ProgramAccessInfo

    ''' <summary>
    ''' Token passed to SetLocalRights; UnsetRights, MemberLogon and MemberLogoff all open the
    ''' user's registry key through it, so SetLocalRights must run before them.
    ''' </summary>
    Private _CurrentToken As IntPtr
    ''' <summary>
    ''' Set to True by SetLocalRights and cleared by UnsetRights, so a second UnsetRights call does
    ''' nothing.
    ''' </summary>
    Private _RightsSet As Boolean
    ''' <summary>
    ''' Keeps MemberLogon and MemberLogoff strictly alternating; a repeated call of either one
    ''' returns without doing anything.
    ''' </summary>
    Private _LoggedOn As Boolean
    <DllImport("user32.dll", EntryPoint:="SendMessageTimeoutA", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function SendMessageTimeout( _
    ByVal hwnd As Int32, _
    ByVal msg As Int32, _
    ByVal wParam As Int32, _
    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lParam As [String], _
    ByVal fuFlags As Int32, _
    ByVal uTimeout As Int32, _
    ByRef lpdwResult As Int32) _
    As Int32
    End Function
    Public Sub New()
        ' [Setup Class]
        BasicSetup()
    End Sub
#Region " [Setup Functions] "
    Private Sub BasicSetup()
        Me._StartmenuRights = New StartmenuInfo
        Me._FolderAccessRights = New FolderAccessInfo
        ' Starts with empty internet rules so ToString has a value to write even when nothing was
        ' loaded.
        Me._InternetAccessRights = InternetAccessInfo.FromString("", "")
        Me._WindowsAccessRights = New ArrayList
        Me._ProgramAccessRights = New ProgramAccessInfo
    End Sub
#End Region

    Public Property StartmenuRights() As StartmenuInfo
        Get
            Return Me._StartmenuRights
        End Get
        Set(ByVal value As StartmenuInfo)
            Me._StartmenuRights = value
        End Set
    End Property
    Public Property FolderAccessRights() As FolderAccessInfo
        Get
            Return Me._FolderAccessRights
        End Get
        Set(ByVal value As FolderAccessInfo)
            Me._FolderAccessRights = value
        End Set
    End Property
    Public Property InternetAccessRights() As InternetAccessInfo
        Get
            Return Me._InternetAccessRights
        End Get
        Set(ByVal value As InternetAccessInfo)
            Me._InternetAccessRights = value
        End Set
    End Property
    Public Property WindowsAccessRights() As ArrayList
        Get
            Return Me._WindowsAccessRights
        End Get
        Set(ByVal value As ArrayList)
            Me._WindowsAccessRights = value
        End Set
    End Property
    Public Property ProgramAccessRights() As ProgramAccessInfo
        Get
            Return Me._ProgramAccessRights
        End Get
        Set(ByVal value As ProgramAccessInfo)
            Me._ProgramAccessRights = value
        End Set
    End Property
    Public ReadOnly Property RightsSet() As Boolean
        Get
            Return Me._RightsSet
        End Get
    End Property
    ''' <summary>
    ''' Applies the set in this order: enabled Windows rights, the local start menu, program rules,
    ''' folder rights, and then a background refresh.
    ''' </summary>
    Public Sub SetLocalRights(ByVal hToken As IntPtr)

        ' The flag is raised before the key lookup, so UnsetRights will still try to undo even
        ' when no key could be opened here.
        Me._CurrentToken = hToken
        Me._RightsSet = True

        Dim hKey As Microsoft.Win32.RegistryKey = RegistryExtensions.GetRegKeyForUser(Me._CurrentToken)
        If hKey Is Nothing Then
            Exit Sub
        End If

        ' Only rights whose RightValue is True are written; UnsetRights uses the same test to
        ' choose which rights to undo.
        For Each Right As WindowsRight In Me.WindowsAccessRights
            If Right.RightValue Then

                Right.SetRight(hKey)

            End If
        Next

        Dim Rules As New ProcessRuleCollection
        Dim ExtraList As New ArrayList
        ' Builds the start menu for the user and fills ExtraList with file names that the filename
        ' rules below may use.
        StartmenuRights.SetupLocalStartmenu(Me._CurrentToken, ExtraList)

        'Programs
        If StartmenuRights.DontCopyFileNamesFromStartMenu Then
            ' Hashes and AllowedBooleans are filled as parallel lists, so index c pairs each hash
            ' with its allowed flag.
            Dim Hashes As New ArrayList
            Dim AllowedBooleans As New ArrayList
            StartmenuFolder.FillInHashes(StartmenuRights.RootEntry, Hashes, AllowedBooleans)
            For c As Integer = 0 To Hashes.Count - 1
                Rules.Add(New ProcessRule(ProcessRule.ProcessRuleConstants.Hash, AllowedBooleans(c), Hashes(c).ToString, ""))
            Next
        Else
            ' File names from ExtraList become allow rules only when program checking is on and
            ' extra programs are not allowed anyway.
            If ProgramAccessRights.Enabled AndAlso Not ProgramAccessRights.AllowExtra Then

                For Each FileName As String In ExtraList
                    Rules.Add(New ProcessRule(ProcessRule.ProcessRuleConstants.FileName, True, FileName, ""))
                Next
            End If
        End If

        ' The rules built above reach the program checker only when program access is enabled;
        ' otherwise they are dropped.
        If ProgramAccessRights.Enabled Then
            If Not Rules Is Nothing AndAlso Rules.Count > 0 Then
                For Each Rule As ProcessRule In Rules
                    ProgramAccessRights.Items.Add(Rule)
                Next
            End If
            ProgramChecker.SetRights(hKey, ProgramAccessRights)
        End If

        FolderAccessRights.SetRights(Me._CurrentToken, hKey)


        ' The key is closed before the refresh thread starts, because RefreshThread never touches
        ' the registry.
        hKey.Close()

        ' The refresh runs on its own thread so this method does not wait on the message timeouts.
        Dim MyThread As New Thread(AddressOf RefreshThread)
        MyThread.Start()

    End Sub

    ''' <summary>
    ''' Reverses SetLocalRights with the token it stored, and stops program checking as well as
    ''' clearing its registry rules.
    ''' </summary>
    Public Sub UnsetRights()
        If Not Me._RightsSet Then
            Exit Sub
        End If
        Me._RightsSet = False

        Dim hKey As Microsoft.Win32.RegistryKey
        hKey = RegistryExtensions.GetRegKeyForUser(Me._CurrentToken)
        If hKey Is Nothing Then
            Exit Sub
        End If

        For Each Right As WindowsRight In Me.WindowsAccessRights
            If Right.RightValue Then
                ' Errors from a single right are swallowed so the remaining rights and the later
                ' cleanup steps still run.
                Try
                    Right.UnsetRight(hKey)

                Catch ex As Exception
                    'straightaway logging the user off (shutdown) gives some exceptions!
                End Try
            End If
        Next

        ProgramChecker.UnSetRights(hKey)
        ProgramChecker.StopChecking()

        StartmenuRights.ResetLocalStartmenu(Me._CurrentToken)
        FolderAccessRights.UnsetRights(hKey)

        hKey.Close()

        ' The token is cleared only when the key was opened; an early exit leaves the old token in
        ' place.
        Me._CurrentToken = IntPtr.Zero
    End Sub

    ''' <summary>
    ''' Passes group and user to the folder rights; AccessKey may be Nothing if the token gives no
    ''' key, which is why it is closed only when present.
    ''' </summary>
    Public Sub MemberLogon(ByVal Group As String, ByVal User As String)

        If Me._LoggedOn Then Exit Sub

        Dim AccessKey As Microsoft.Win32.RegistryKey
        AccessKey = RegistryExtensions.GetRegKeyForUser(Me._CurrentToken)
        Me.FolderAccessRights.LocalLogon(Group, User, AccessKey)
        If Not AccessKey Is Nothing Then AccessKey.Close()

        Me._LoggedOn = True
    End Sub

    Public Sub MemberLogoff()

        If Not Me._LoggedOn Then Exit Sub

        Dim AccessKey As Microsoft.Win32.RegistryKey
        AccessKey = RegistryExtensions.GetRegKeyForUser(Me._CurrentToken)
        Me.FolderAccessRights.LocalLogoff(AccessKey)
        If Not AccessKey Is Nothing Then AccessKey.Close()

        Me._LoggedOn = False
    End Sub

    ''' <summary>
    ''' Sends message &amp;H1A to handle &amp;HFFFF twice on Win32Windows and once on Win32NT, with
    ''' the string "Policy" on the last send, waiting up to 5000 ms each time.
    ''' </summary>
    Private Sub RefreshThread()

        Dim dwRet As Int32
        ' Any platform other than Win32NT or Win32Windows gets no refresh at all.
        If Environment.OSVersion.Platform <> PlatformID.Win32NT AndAlso Environment.OSVersion.Platform <> PlatformID.Win32Windows Then Exit Sub
        If Environment.OSVersion.Platform = PlatformID.Win32Windows Then
            SendMessageTimeout(&HFFFF, &H1A, 0, Nothing, 0, 5000, dwRet)
        End If
        SendMessageTimeout(&HFFFF, &H1A, 0, "Policy", 0, 5000, dwRet)
        'this needs to be done twice

    End Sub
    Private _Name As String

    Public Property Name() As String
        Get
            Return Me._Name
        End Get
        Set(ByVal value As String)
            Me._Name = value
        End Set
    End Property

    Private _ServerRootFolder As String
    Public Property ServerRootFolder() As String
        Get
            Return Me._ServerRootFolder
        End Get
        Set(ByVal value As String)
            Me._ServerRootFolder = value
        End Set
    End Property

    Private _ComputersLoadedOn As SolbeLio.CommTeaching.Extensions.Collections.List
    ''' <summary>
    ''' The list is created on first read, so this property never returns Nothing.
    ''' </summary>
    Public ReadOnly Property ComputersLoadedOn() As SolbeLio.CommTeaching.Extensions.Collections.List
        Get
            If _ComputersLoadedOn Is Nothing Then
                _ComputersLoadedOn = New SolbeLio.CommTeaching.Extensions.Collections.List
            End If
            Return _ComputersLoadedOn
        End Get
    End Property
    Private _Info As String
    Public Property Info() As String
        Get
            Return Me._Info
        End Get
        Set(ByVal value As String)
            Me._Info = value
        End Set
    End Property
    ''' <summary>
    ''' Reads the layout ToString writes: section 0 holds the Windows rights, sections 1 to 7 hold
    ''' start menu, program, folder, server root, name, info and internet rules. A non-empty string
    ''' with fewer than eight sections raises an index error.
    ''' </summary>
    Public Shared Function FromString(ByVal Str As String) As RightSet

        ' Empty or Nothing input gives a set with default parts, as from the constructor.
        If Str Is Nothing OrElse Str = "" Then
            Return New RightSet
        End If

        Dim Res As New RightSet
        Dim Ar As String()
        Ar = Split(Str, "(]1[)")

        Dim Rights As String()
        Rights = Split(Ar(0), ";-;")
        Dim SplitString As String
        SplitString = "%-%"
        Res.WindowsAccessRights = New ArrayList
        ' The loop stops one short of UBound because ToString puts ";-;" after every right, which
        ' leaves an empty last piece; for example "A;-;B;-;" splits to A, B and an empty string,
        ' so i runs 0 to 1.
        For i As Integer = 0 To UBound(Rights) - 1
            Dim Right As WindowsRight
            Right = WindowsRight.FromString(Rights(i))
            Res.WindowsAccessRights.Add(Right)
        Next

        Res.StartmenuRights = StartmenuInfo.FromString(Ar(1))
        Res.ProgramAccessRights = ProgramAccessInfo.FromString(Ar(2))
        Res.FolderAccessRights = FolderAccessInfo.FromString(Ar(3))
        Res.ServerRootFolder = Ar(4)
        Res.Name = Ar(5)
        Res.Info = Ar(6)
        Res.InternetAccessRights = InternetAccessInfo.FromString(Ar(7), "")
        Return Res

    End Function
    ''' <summary>
    ''' Res starts as Nothing, and VB string concatenation treats it as empty, so a set with no
    ''' Windows rights begins directly with "(]1[)".
    ''' </summary>
    Public Overloads Function ToString() As String
        Dim Res As String

        For Each Item As WindowsRight In Me.WindowsAccessRights
            Res = Res & Item.ToString & ";-;"
        Next

        Res = Res & "(]1[)" & Me.StartmenuRights.ToString
        Res = Res & "(]1[)" & Me.ProgramAccessRights.ToString
        Res = Res & "(]1[)" & Me.FolderAccessRights.ToString
        Res = Res & "(]1[)" & Me.ServerRootFolder
        Res = Res & "(]1[)" & Me.Name
        Res = Res & "(]1[)" & Me.Info
        Res = Res & "(]1[)" & Me.InternetAccessRights.ToString
        Return Res
    End Function
End Class
''' <summary>
''' Lookups by name compare with = and are case-sensitive under the default Option Compare Binary.
''' </summary>
Public Class RightSetCollection
    Inherits System.Collections.CollectionBase
    Public Sub Add(ByVal RightSet As RightSet)
        Me.InnerList.Add(RightSet)
    End Sub
    Public Sub Remove(ByVal RightSet As RightSet)
        Me.InnerList.Remove(RightSet)
    End Sub
    Public Function Contains(ByVal Name As String) As Boolean
        For Each RightSet As RightSet In Me
            If RightSet.Name = Name Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' The getter returns the first set with a matching name and throws if none matches.
    ''' </summary>
    Default Public Property Item(ByVal Name As String) As RightSet
        Get
            For Each RightSet As RightSet In Me
                If RightSet.Name = Name Then Return RightSet
            Next
            Throw New ArgumentOutOfRangeException("Name")
        End Get
        Set(ByVal Wert As RightSet)
            ' The setter replaces every set with a matching name, not only the first, and throws
            ' only when none matched.
            Dim i As Integer
            Dim Found As Boolean
            For i = 0 To Me.Count - 1
                If Me.Item(i).Name = Name Then
                    Me.Item(i) = Wert
                    Found = True
                End If
            Next
            If Not Found Then Throw New ArgumentOutOfRangeException("Name")
        End Set
    End Property
    ''' <summary>
    ''' Index access casts the stored item to RightSet, so a wrong index throws from the inner list.
    ''' </summary>
    Default Public Property Item(ByVal Index As Integer) As RightSet
        Get
            Return CType(Me.InnerList(Index), RightSet)
        End Get
        Set(ByVal Wert As RightSet)
            Me.InnerList(Index) = Wert
        End Set
    End Property
End Class
End Namespace
