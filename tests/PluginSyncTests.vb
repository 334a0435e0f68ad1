Imports System.Net
Imports System.Threading
Imports SolbeLio.CommTeaching.Engine.Networking
Imports SolbeLio.CommTeaching.PluginIFace
Imports SolbeLio.CommTeaching.Plugins.CommBase
Imports SolbeLio.CommTeaching.Plugins.CommBase.PluginPrototypes
Imports SolbeLio.CommTeaching.Plugins.SoftWare
Imports Xunit

Public Class PluginSyncTests

    ''' <summary>
    ''' Only the teacher has it; the sync has to push it to the student.
    ''' </summary>
    Public Class PushedPlugin
        Inherits CommPluginPrototype
        Public Overrides ReadOnly Property Name() As String
            Get
                Return "Test.Pushed"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Only the student has it; the teacher's list does not name it, so it goes.
    ''' </summary>
    Public Class StalePlugin
        Inherits PushedPlugin
        Public Overrides ReadOnly Property Name() As String
            Get
                Return "Test.Stale"
            End Get
        End Property
    End Class

    Private Shared Function Host(ByVal Soft As SoftPlugin, ByVal ParamArray Others As Plugin()) As PluginInterface
        Dim Iface As New PluginInterface
        Iface.AddPluginByReference(Soft)
        Iface.AddPluginByReference(New BasePlugin)
        For Each P As Plugin In Others
            Iface.AddPluginByReference(P)
        Next
        Return Iface
    End Function

    <Fact>
    Public Sub StudentTakesTheTeachersPluginList()
        PortServant.DiscoveryGroup = "127.0.0.1"
        PortServant.AuthPort = 24602
        PortServant.StandardPort = 24601
        Dim Student As PluginInterface = Host(New SoftPlugin(False, True), New StalePlugin)
        Dim TeacherSoft As New SoftPlugin(True, False)
        Dim Teacher As PluginInterface = Host(TeacherSoft, New PushedPlugin)
        Dim TeacherBase As BasePlugin = Teacher.GetPlugin(BasePlugin.DefaultName)
        Dim Updated As New Concurrent.BlockingCollection(Of String)
        AddHandler TeacherSoft.InstallSuccess, AddressOf Updated.Add
        Try
            Dim Connected As New ManualResetEvent(False)
            AddHandler TeacherBase.ConnectionStateChanged, Sub(S, EP, IsOn) If IsOn Then Connected.Set()
            TeacherBase.AddComputer("pc1", New IPEndPoint(IPAddress.Loopback, 24601), "")
            Assert.True(Connected.WaitOne(5000))

            TeacherSoft.DistributePlugins(Teacher)
            Dim Key As String = Nothing
            Assert.True(Updated.TryTake(Key, 10000))
            Assert.Equal("pc1", Key)
            Assert.IsType(Of PushedPlugin)(Student.GetPlugin("Test.Pushed"))
            Assert.False(Student.ContainsPlugin("Test.Stale"))
            Assert.True(Student.ContainsPlugin(BasePlugin.DefaultName))

            ' Nothing missing any more: the student answers at once and nothing is pushed.
            TeacherSoft.DistributePlugins(Teacher)
            Assert.True(Updated.TryTake(Key, 10000))
            Assert.Equal("pc1", Key)
        Finally
            Teacher.Destroy()
            Student.Destroy()
        End Try
    End Sub

    ''' <summary>
    ''' A plugin file that arrives over an older, longer one of the same name replaces it whole. The bytes
    ''' are no assembly, so loading them fails afterwards.
    ''' </summary>
    <Fact>
    Public Sub PluginFileArrivingOverALongerOneReplacesIt()
        PortServant.DiscoveryGroup = "127.0.0.1"
        PortServant.AuthPort = 24604
        PortServant.StandardPort = 24603
        Dim Soft As New SoftPlugin(False, True)
        Dim Student As PluginInterface = Host(Soft)
        ' The name as the student's SoftPlugin builds it.
        Dim Dest As String = New IO.FileInfo(GetType(SoftPlugin).Assembly.Location).DirectoryName & "\" & "Test.Arriving.dll"
        IO.File.WriteAllBytes(Dest, New Byte(99) {})
        Try
            Dim Sent As Byte() = {1, 2, 3, 4, 5, 6, 7, 8, 9, 10}
            Try
                Soft.ItemArrival(New CommNetworking.CommData(Soft.Name, Sent, "Test.Arriving-#-Test.Arriving.dll") With {.SenderPlugin = Soft.Name}, Nothing)
            Catch ex As BadImageFormatException
            End Try
            Assert.Equal(Sent, IO.File.ReadAllBytes(Dest))
        Finally
            Student.Destroy()
            IO.File.Delete(Dest)
        End Try
    End Sub

    ''' <summary>
    ''' Plugin files and lists go from the teacher to the pupils only: the teacher program writes no file and drops
    ''' no plugin that a pupil's PC sends.
    ''' </summary>
    <Fact>
    Public Sub TeacherTakesNoPluginFileOrListFromAPupil()
        PortServant.DiscoveryGroup = "127.0.0.1"
        PortServant.AuthPort = 24606
        PortServant.StandardPort = 24605
        Dim Soft As New SoftPlugin(True, False)
        Dim Teacher As PluginInterface = Host(Soft, New PushedPlugin)
        Dim Dest As String = New IO.FileInfo(GetType(SoftPlugin).Assembly.Location).DirectoryName & "\" & "Test.FromPupil.dll"
        Try
            Try
                Soft.ItemArrival(New CommNetworking.CommData(Soft.Name, New Byte() {1, 2, 3}, "Test.FromPupil-#-Test.FromPupil.dll") With {.SenderPlugin = Soft.Name}, Nothing)
            Catch ex As BadImageFormatException
            End Try
            Assert.False(IO.File.Exists(Dest))
            Soft.ItemArrival(CommNetworking.Command.FromData("ApplyList", "", Soft.Name, Now, CommNetworking.Args.FromData(New CommNetworking.Argument() {CommNetworking.Argument.FromData("Plugins", "")}), True, ""), Nothing)
            Assert.True(Teacher.ContainsPlugin("Test.Pushed"))
        Finally
            Teacher.Destroy()
            IO.File.Delete(Dest)
        End Try
    End Sub

End Class
