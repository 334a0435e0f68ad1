Imports System.Net
Imports System.Threading
Imports System.Windows.Forms
Imports SolbeLio.CommTeaching.PluginIFace
Imports SolbeLio.CommTeaching.Engine.Networking
Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking
Imports SolbeLio.CommTeaching.Plugins.CommBase
Imports SolbeLio.CommTeaching.Plugins.CommandList
Imports SolbeLio.CommTeaching.Plugins.CommGroup
Imports SolbeLio.CommTeaching.Plugins.Roomview
Imports SolbeLio.CommTeaching.Plugins.SoftWare
Imports Xunit

''' <summary>
''' Groups and courses through CommGroupPlugin on a teacher host (with room view and task list) and a
''' pupil host, as the programs join them, linked on 127.0.0.1.
''' </summary>
Public Class CommGroupTests

    Private Class Host
        Public Iface As New PluginInterface
        Public Soft As SoftPlugin
        Public Base As New BasePlugin
        Public Group As New CommGroupPlugin
        Public Sub New(ByVal Teacher As Boolean, ByVal Config As Dictionary(Of String, Byte()))
            Soft = New SoftPlugin(Teacher, Not Teacher)
            AddHandler Soft.OnDoSaveIntoConfig, Sub(Name As String, Key As String, Data As Byte()) Config(Key) = Data
            AddHandler Soft.OnDoLoadFromConfig, Sub(ByRef Data As Byte(), Name As String, Key As String) Config.TryGetValue(Key, Data)
            Iface.AddPluginByReference(Soft)
            Iface.AddPluginByReference(Base)
            If Teacher Then
                Iface.AddPluginByReference(New CommandListPlugin)
                Iface.AddPluginByReference(New RoomviewPlugin)
            End If
            Iface.AddPluginByReference(Group)
        End Sub
    End Class

    ''' <summary>The visible window titled Title other than Except, once it is open.</summary>
    Private Shared Function WaitForForm(ByVal Title As String, Optional ByVal Except As Form = Nothing) As Form
        For I As Integer = 1 To 100
            Try
                For Each F As Form In Application.OpenForms
                    If F.Text = Title AndAlso F IsNot Except AndAlso F.Visible AndAlso Not F.IsDisposed Then Return F
                Next
            Catch ex As InvalidOperationException
            End Try
            Thread.Sleep(100)
        Next
        Return Nothing
    End Function

    ''' <summary>Picks the first name in the pupil's logon dialog, types the password and clicks OK.</summary>
    Private Shared Sub SignIn(ByVal Logon As Form, ByVal Password As String)
        Assert.NotNull(Logon)
        LoopWindow.InvokeOn(Logon, New MethodInvoker(Sub()
                                           CType(Logon.Controls.Find("cboUser", True)(0), ComboBox).SelectedIndex = 0
                                           Logon.Controls.Find("txtPassword", True)(0).Text = Password
                                           CType(Logon.Controls.Find("cmdOK", True)(0), Button).PerformClick()
                                       End Sub))
    End Sub

    <Fact>
    Public Sub GroupsAreSavedAndRestoredAtTheNextStart()
        Dim Config As New Dictionary(Of String, Byte())
        Dim First As New Host(True, Config)
        Try
            First.Group.AddGroup("7a").AddMember("anna").Password = "geheim"
            First.Group.AddGroup("7b")
            First.Group.GetGroup("7a").AddMemberData("anna", "CommLearning", "Statistics", New Byte() {1, 2, 3})
            First.Group.RenameGroup("7b", "8b")
            First.Soft.OnBeforeConfigSave()
        Finally
            First.Iface.Destroy()
        End Try

        Dim Second As New Host(True, Config)
        Try
            Assert.Equal(New String() {"7a", "8b"}, Second.Group.Groups.Keys.Cast(Of String).OrderBy(Function(K) K).ToArray)
            Assert.Equal("geheim", Second.Group.GetGroup("7a").GetMember("anna").Password)
            Assert.Equal(New Byte() {1, 2, 3}, Second.Group.GetGroup("7a").GetMemberData("anna", "CommLearning", "Statistics"))
        Finally
            Second.Iface.Destroy()
        End Try
    End Sub

    <Fact>
    Public Sub CourseLogonRefusesAWrongPasswordTakesTheRightOneAndEndsWithLogoff()
        PortServant.StandardPort = 25211
        PortServant.AuthPort = 25221
        PortServant.DiscoveryGroup = "127.0.0.1"
        Dim Pupil As New Host(False, New Dictionary(Of String, Byte())), Teacher As New Host(True, New Dictionary(Of String, Byte()))
        Dim LoggedOn As New ManualResetEvent(False), LoggedOff As New ManualResetEvent(False), Connected As New ManualResetEvent(False)
        AddHandler Teacher.Base.ConnectionStateChanged, Sub(S As CommSocket, EP As IPEndPoint, IsConnected As Boolean) If IsConnected Then Connected.Set()
        AddHandler Teacher.Group.RemoteLogon, Sub(PC As CommSocket, M As CommGroupPlugin.Group.Member) LoggedOn.Set()
        AddHandler Teacher.Group.RemoteLogoff, Sub(PC As CommSocket, M As CommGroupPlugin.Group.Member, Available As Boolean) LoggedOff.Set()
        Try
            Pupil.Soft.OnUIStateChanged(True)
            Teacher.Base.AddComputer("pc1", New IPEndPoint(IPAddress.Loopback, 25211), "")
            Assert.True(Connected.WaitOne(5000))
            Dim Grp As CommGroupPlugin.Group = Teacher.Group.AddGroup("7a")
            Grp.AddMember("anna").Password = "geheim"
            Dim PCs As New Extensions.Collections.List
            PCs.Add("pc1", Teacher.Base.GetComputer("pc1"))
            Teacher.Group.LogonGroup(Grp, PCs, False)

            ' A wrong password: a warning, then the logon dialog again.
            Dim Logon As Form = WaitForForm("Anmeldung")
            SignIn(Logon, "falsch")
            Dim Warning As Form = WaitForForm("Passwort falsch")
            Assert.NotNull(Warning)
            Assert.Equal(0, Grp.GetMember("anna").ComputersLoadedOn.Count)
            LoopWindow.InvokeOn(Warning, New MethodInvoker(AddressOf Warning.Close))
            SignIn(WaitForForm("Anmeldung", Logon), "geheim")

            Assert.True(LoggedOn.WaitOne(5000))
            Assert.Same(Grp.GetMember("anna"), Teacher.Group.GetMemberForComputer(Teacher.Base.GetComputer("pc1")))
            Assert.Equal("anna±7a", Teacher.Group.ComputersWithMemberLoggedOn("pc1"))
            For I As Integer = 1 To 50
                If Pupil.Group.LocalLoggedOn Then Exit For
                Thread.Sleep(100)
            Next
            Assert.Equal("anna", Pupil.Group.LocalMember.Name)
            Assert.Equal("7a", Pupil.Group.LocalMember.Parent.Name)

            Teacher.Group.LogoffGroup(Grp)
            Assert.True(LoggedOff.WaitOne(5000))
            Assert.Equal(0, Grp.GetMember("anna").ComputersLoadedOn.Count)
            Assert.False(Pupil.Group.LocalLoggedOn)
        Finally
            Teacher.Iface.Destroy()
            Pupil.Iface.Destroy()
        End Try
    End Sub

End Class
