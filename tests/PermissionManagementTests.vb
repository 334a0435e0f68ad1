Imports System.Net
Imports Microsoft.Win32
Imports SolbeLio.CommTeaching.PluginIFace
Imports SolbeLio.CommTeaching.Engine.Networking
Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking
Imports SolbeLio.CommTeaching.Plugins.CommBase
Imports SolbeLio.CommTeaching.Plugins.SoftWare
Imports SolbeLio.CommTeaching.Plugins.PermissionManagement
Imports Xunit

''' <summary>
''' PermissionManagementPlugin in the teacher program and in a pupil's service, linked on 127.0.0.1.
''' </summary>
Public Class PermissionManagementTests

    Private Class Host
        Public Iface As New PluginInterface
        Public Soft As SoftPlugin
        Public Base As New BasePlugin
        Public PM As New PermissionManagementPlugin
        Public Sub New(ByVal Teacher As Boolean, ByVal Config As Hashtable)
            Soft = New SoftPlugin(Teacher, Not Teacher)
            Soft.CurrentUser = "anna"
            AddHandler Soft.OnDoLoadFromConfig, Sub(ByRef Data As Byte(), Name As String, Key As String) Data = CType(Config(Key), Byte())
            AddHandler Soft.OnDoSaveIntoConfig, Sub(Name As String, Key As String, Data As Byte()) Config(Key) = Data
            Iface.AddPluginByReference(Soft)
            Iface.AddPluginByReference(Base)
            Iface.AddPluginByReference(New Plugins.Logging.LoggingPlugin)
            If Teacher Then
                Iface.AddPluginByReference(New Plugins.CommandList.CommandListPlugin)
                Iface.AddPluginByReference(New Plugins.Roomview.RoomviewPlugin)
            End If
            Iface.AddPluginByReference(PM)
            If Not Teacher Then Soft.OnUIStateChanged(True)
        End Sub
    End Class

    Private Shared Sub Linked(ByVal Port As Integer, ByVal Test As Action(Of Host, Host, CommSocket))
        PortServant.StandardPort = Port
        PortServant.AuthPort = Port + 10
        PortServant.DiscoveryGroup = "127.0.0.1"
        ' The teacher's windows first: under Mono the first thread to open a window drives them all.
        Dim Teacher As New Host(True, New Hashtable), Pupil As New Host(False, New Hashtable)
        Try
            Teacher.Base.AddComputer("pc1", New IPEndPoint(IPAddress.Loopback, Port), "")
            Assert.True(Until(Function() Teacher.PM.DefaultUser.ComputersLoadedOn.ContainsKey("pc1")))
            Test(Pupil, Teacher, Teacher.Base.GetComputer("pc1"))
        Finally
            Teacher.Iface.Destroy()
            Pupil.Iface.Destroy()
        End Try
    End Sub

    Private Shared Function Until(ByVal Condition As Func(Of Boolean)) As Boolean
        Dim Deadline As Date = Now.AddSeconds(10)
        While Now < Deadline
            If Condition() Then Return True
            Threading.Thread.Sleep(50)
        End While
        Return False
    End Function

    Private Shared Function Policy(ByVal Name As String) As Object
        Using Key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Policies\Explorer")
            Return If(Key Is Nothing, Nothing, Key.GetValue(Name))
        End Using
    End Function

    <Fact>
    Public Sub SetAppliedOnPupilWritesItsPoliciesAndResetRemovesThem()
        Linked(25051, Sub(Pupil, Teacher, Sock)
                          Dim R As New RightSet With {.Name = "Prüfung"}
                          R.WindowsAccessRights.Add(New WindowsRight("NoRun", "Software\Microsoft\Windows\CurrentVersion\Policies\Explorer", True, 1, 1, 1))
                          R.ProgramAccessRights.Enabled = True
                          R.ProgramAccessRights.Items.Add(New ProcessRule(ProcessRule.ProcessRuleConstants.ProcName, True, "notepad.exe", "Editor"))
                          Teacher.PM.RightSets.Add(R)
                          Dim PCs As New CommSocketList
                          PCs.Add(Sock, "pc1")

                          Teacher.PM.SetRights(PCs, R)
                          ' The pupil writes the program list last; a report of the default set sent before may still
                          ' arrive, and the pupil's report of the new set follows it.
                          Assert.True(Until(Function() Equals(Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Policies\Explorer\RestrictRun", "1", Nothing), "notepad.exe") _
                                                       AndAlso Not Teacher.PM.DefaultUser.ComputersLoadedOn.ContainsKey("pc1")))
                          Assert.Equal(1, Policy("NoRun"))
                          Assert.Equal(1, Policy("RestrictRun"))

                          Teacher.PM.SetRights(PCs, Teacher.PM.DefaultUser)
                          Assert.True(Until(Function() Policy("NoRun") Is Nothing))
                          Assert.Null(Policy("RestrictRun"))
                      End Sub)
    End Sub

    ''' <summary>
    ''' A pupil's Documents are the pupil folder while the pupil is logged on and the own folder again
    ''' after the logoff, at every logon of the same pupil.
    ''' </summary>
    <Fact>
    Public Sub PupilFolderIsTheDocumentsAtEachLogonOfTheSamePupil()
        Dim Root As String = IO.Path.Combine(IO.Path.GetTempPath(), "ct-server-" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(Root)
        Dim UserKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\CommTeachingTests\Folders")
        Dim Personal As Func(Of Object) = Function() UserKey.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\User Shell Folders").GetValue("Personal")
        Try
            UserKey.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\User Shell Folders").SetValue("Personal", "C:\Eigene Dateien")
            Dim Folders As New FolderAccessInfo With {.ServerRootPath = Root, .HasGeneralFolder = True, .HasPupilFolder = True, .LinkDocuments = True}
            Folders.SetRights(IntPtr.Zero, UserKey)
            For Round As Integer = 1 To 2
                Folders.LocalLogon("7a", "anna", UserKey)
                Assert.EndsWith("\7a\anna", CStr(Personal()))
                Folders.LocalLogoff(UserKey)
                Assert.Equal("C:\Eigene Dateien", Personal())
            Next
        Finally
            Registry.CurrentUser.DeleteSubKeyTree("Software\CommTeachingTests")
            IO.Directory.Delete(Root, True)
        End Try
    End Sub

    <Fact>
    Public Sub LockShowsTheLockScreenOnThePupilAndUnlockTakesItAway()
        Linked(25052, Sub(Pupil, Teacher, Sock)
                          Dim Locked As Func(Of Boolean) = Function() Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).Any(Function(F) F.Text = "Der Computer ist gesperrt" AndAlso F.Visible)
                          Sock.SendSomething(Teacher.PM.GetLockCommand(True), Sock.StandardRemoteEndPoint, Teacher.PM.Name)
                          Assert.True(Until(Locked))
                          Sock.SendSomething(Teacher.PM.GetUnLockCommand(), Sock.StandardRemoteEndPoint, Teacher.PM.Name)
                          Assert.True(Until(Function() Not Locked()))
                      End Sub)
    End Sub

    <Fact>
    Public Sub ProgramOfThePupilsStartMenuRunsThereUntilTheStarterIsEnded()
        Dim Home As String = IO.Path.Combine(IO.Path.GetTempPath(), "pmtest" & Guid.NewGuid.ToString("N"))
        Dim OldHome As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Home)
        Dim Started As Date = Now
        Try
            ' A link "Uhr" to /bin/sleep 30: header with relative path, arguments, Unicode.
            Dim Link As New IO.MemoryStream, W As New IO.BinaryWriter(Link)
            W.Write(&H4C) : W.Write(New Guid("00021401-0000-0000-C000-000000000046").ToByteArray) : W.Write(&H8 Or &H20 Or &H80) : W.Write(New Byte(51) {})
            For Each Value As String In New String() {"/bin/sleep", "30"}
                W.Write(CShort(Value.Length)) : W.Write(Text.Encoding.Unicode.GetBytes(Value))
            Next
            IO.Directory.CreateDirectory(IO.Path.Combine(Home, "Start Menu", "Zubehör"))
            IO.File.WriteAllBytes(IO.Path.Combine(Home, "Start Menu", "Zubehör", "Uhr.lnk"), Link.ToArray)

            Linked(25053, Sub(Pupil, Teacher, Sock)
                              Sock.SendSomething(Command.FromData("StartProgram", Teacher.PM.Name, New Argument("Prog", "Uhr"), New Argument("ForbidOthers", "0"), New Argument("SaveSettings", "0"), New Argument("Restart", "0")), Sock.StandardRemoteEndPoint, Teacher.PM.Name)
                              Assert.True(Until(Function() CStr(Teacher.PM.LaunchedPrograms("pc1")) = "Uhr"))
                              Assert.Contains(Process.GetProcessesByName("sleep"), Function(P) P.StartTime >= Started.AddSeconds(-1))
                              Sock.SendSomething(Command.FromData("ReleaseWindows", "", Teacher.PM.Name, True), Sock.StandardRemoteEndPoint, Teacher.PM.Name)
                              Assert.True(Until(Function() CStr(Teacher.PM.LaunchedPrograms("pc1")) = ""))
                          End Sub)
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", OldHome)
            For Each P As Process In Process.GetProcessesByName("sleep")
                If P.StartTime >= Started.AddSeconds(-1) Then P.Kill()
            Next
            IO.Directory.Delete(Home, True)
        End Try
    End Sub

    <Fact>
    Public Sub WizardShowsEveryControlOfEachPageAndItsButtonsAtItsOwnSize()
        Dim Teacher As New Host(True, New Hashtable)
        Dim Wizard As New UserWizard(Teacher.PM)
        Try
            Wizard.LoadProfile(New RightSet With {.Name = "Klasse 5"}, Crownwood.Magic.Controls.WizardControl.Profiles.Install)
            Wizard.Show()
            For Each Page As Crownwood.Magic.Controls.WizardPage In Wizard.Wizard.WizardPages
                Assert.Equal(Page.ClientSize, Page.Control.Size)
                For Each C As Windows.Forms.Control In Page.Control.Controls
                    Assert.True(Page.ClientRectangle.Contains(C.Bounds), Page.Title & ": " & C.Name & " " & C.Bounds.ToString)
                Next
            Next
            Assert.InRange(Wizard.Wizard.CancelButton.Right, Wizard.Wizard.BackButton.Left, Wizard.Wizard.TrailerPanel.Width)
        Finally
            Wizard.Close()
            Teacher.Iface.Destroy()
        End Try
    End Sub

    <Fact>
    Public Sub TeacherSettingsAreSavedAndComeBackAtTheNextStart()
        Dim Config As New Hashtable
        Dim First As New Host(True, Config)
        Try
            Assert.Equal(11, CType(First.PM.PolicyCollections(0), PolicyCollection).Count)
            First.PM.RightSets.Add(New RightSet With {.Name = "Klasse 7", .Info = "nur Lernprogramme"})
            First.PM.ProxyComputer = "10.0.0.5"
            First.PM.ProxySettings.HTTPListenPort = 8081
            First.Soft.OnBeforeConfigSave()
        Finally
            First.Iface.Destroy()
        End Try
        Dim Second As New Host(True, Config)
        Try
            Assert.Equal("nur Lernprogramme", Second.PM.RightSets("Klasse 7").Info)
            Assert.Equal("10.0.0.5", Second.PM.ProxyComputer)
            Assert.Equal(8081, Second.PM.ProxySettings.HTTPListenPort)
            Assert.Equal("Standardvorlage", CType(Second.PM.PolicyCollections(0), PolicyCollection).Name)
        Finally
            Second.Iface.Destroy()
        End Try
    End Sub

End Class
