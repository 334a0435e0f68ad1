Imports Microsoft.Win32
Imports System.Management
Imports SolbeLio.CommTeaching.Extensions

Namespace PermissionManagement
    ''' <summary>
    ''' Enforces which programs the user may run, in two ways: Explorer's run restriction policy in
    ''' the user's hive (RestrictRun lists the programs the rules allow unless others may run,
    ''' DisallowRun those they forbid), and, on Windows NT, a watch over the processes of the users'
    ''' sessions that ends every program the rules do not allow.
    ''' </summary>
    Friend NotInheritable Class ProgramChecker
        Private Const PolicyKey As String = "Software\Microsoft\Windows\CurrentVersion\Policies\Explorer"
        Private Shared ReadOnly Lock As New Object
        Private Shared Watch As Threading.Timer
        Private Shared Rules As ProcessRuleCollection
        Private Shared AllowOthers As Boolean
        Private Shared AlwaysAllowed As ArrayList
        Private Shared ReadOnly SystemDomains() As String = {"NT AUTHORITY", "Window Manager", "Font Driver Host"}

        Public Shared Sub SetRights(ByVal UserKey As RegistryKey, ByVal Rights As ProgramAccessInfo)
            Dim Allowed As New ArrayList, Forbidden As New ArrayList
            For Each Rule As ProcessRule In Rights.Items
                If Not Rule.Enabled OrElse Rule.Kind = ProcessRule.ProcessRuleConstants.Hash Then Continue For
                Dim Program As String = IO.Path.GetFileName(Rule.Value)
                If IO.Path.GetExtension(Program) = "" Then Program &= ".exe"
                If Rule.Allowed Then Allowed.Add(Program) Else Forbidden.Add(Program)
            Next
            Using Policies As RegistryKey = UserKey.CreateSubKey(PolicyKey)
                If Not Rights.AllowExtra Then WriteList(Policies, "RestrictRun", Allowed)
                If Forbidden.Count > 0 Then WriteList(Policies, "DisallowRun", Forbidden)
            End Using
            CheckProcesses(New ArrayList, Rights.Items, Rights.AllowExtra)
        End Sub

        Private Shared Sub WriteList(ByVal Policies As RegistryKey, ByVal Name As String, ByVal Programs As ArrayList)
            Policies.SetValue(Name, 1)
            Policies.DeleteSubKeyTree(Name, False)
            Using List As RegistryKey = Policies.CreateSubKey(Name)
                For i As Integer = 0 To Programs.Count - 1
                    List.SetValue((i + 1).ToString(Globalization.CultureInfo.InvariantCulture), Programs(i))
                Next
            End Using
        End Sub

        ''' <summary>
        ''' Removes the run restriction policy SetRights wrote.
        ''' </summary>
        Public Shared Sub UnSetRights(ByVal UserKey As RegistryKey)
            Using Policies As RegistryKey = UserKey.OpenSubKey(PolicyKey, True)
                If Policies Is Nothing Then Exit Sub
                For Each Name As String In New String() {"RestrictRun", "DisallowRun"}
                    Policies.DeleteValue(Name, False)
                    Policies.DeleteSubKeyTree(Name, False)
                Next
            End Using
        End Sub

        ''' <summary>
        ''' From now on only programs the rules allow may run (with AllowOthers also those no rule
        ''' names); process names in Exceptions are never ended. On systems other than Windows NT
        ''' there are no user sessions to watch, and only the rules are kept.
        ''' </summary>
        Public Shared Sub CheckProcesses(ByVal Exceptions As ArrayList, ByVal Rules As ProcessRuleCollection, ByVal AllowOthers As Boolean)
            SyncLock Lock
                ProgramChecker.Rules = Rules
                ProgramChecker.AllowOthers = AllowOthers
                AlwaysAllowed = Exceptions
                If Watch Is Nothing AndAlso Environment.OSVersion.Platform = PlatformID.Win32NT Then
                    Watch = New Threading.Timer(AddressOf CheckNow, Nothing, 0, 2000)
                End If
            End SyncLock
        End Sub

        Public Shared Sub StopChecking()
            SyncLock Lock
                If Watch IsNot Nothing Then Watch.Dispose()
                Watch = Nothing
                Rules = Nothing
            End SyncLock
        End Sub

        ''' <summary>
        ''' Whether the rules let the program at File (process ProcessName) run: the first enabled
        ''' rule naming it decides, else AllowOthers.
        ''' </summary>
        Public Shared Function IsAllowed(ByVal File As String, ByVal ProcessName As String, ByVal Rules As ProcessRuleCollection, ByVal AllowOthers As Boolean) As Boolean
            Dim Hash As String = Nothing
            For Each Rule As ProcessRule In Rules
                If Rule.Enabled AndAlso Rule.Matches(File, ProcessName, Function()
                                                                               If Hash Is Nothing Then Hash = MD5Hasher.Hash(File)
                                                                               Return Hash
                                                                           End Function) Then Return Rule.Allowed
            Next
            Return AllowOthers
        End Function

        ''' <summary>
        ''' Ends the programs of the users' sessions that may not run; processes of system accounts
        ''' and those Windows protects (no owner to be read) are left alone.
        ''' </summary>
        Private Shared Sub CheckNow(ByVal State As Object)
            SyncLock Lock
                If Rules Is Nothing Then Exit Sub
                Try
                    Using Searcher As New ManagementObjectSearcher("SELECT ProcessId, Name, ExecutablePath FROM Win32_Process WHERE SessionId <> 0")
                        For Each Proc As ManagementObject In Searcher.Get()
                            Dim Owner(1) As Object
                            If CInt(Proc.InvokeMethod("GetOwner", Owner)) <> 0 OrElse Array.IndexOf(SystemDomains, CStr(Owner(1))) >= 0 Then Continue For
                            Dim Name As String = IO.Path.GetFileNameWithoutExtension(CStr(Proc("Name")))
                            If AlwaysAllowed.Contains(Name) Then Continue For
                            If Not IsAllowed(CStr(Proc("ExecutablePath")), Name, Rules, AllowOthers) Then
                                Process.GetProcessById(CInt(Proc("ProcessId"))).Kill()
                            End If
                        Next
                    End Using
                Catch ex As Exception
                    'a process that ended meanwhile
                End Try
            End SyncLock
        End Sub
    End Class
End Namespace
