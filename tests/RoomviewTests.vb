Imports System.Drawing
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports SolbeLio.CommTeaching.Engine.Networking
Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking
Imports SolbeLio.CommTeaching.GUIExtensions
Imports SolbeLio.CommTeaching.PluginIFace
Imports SolbeLio.CommTeaching.Plugins.CommBase
Imports SolbeLio.CommTeaching.Plugins.CommandList
Imports SolbeLio.CommTeaching.Plugins.Logging
Imports SolbeLio.CommTeaching.Plugins.Roomview
Imports SolbeLio.CommTeaching.Plugins.Roomview.GUI
Imports SolbeLio.CommTeaching.Plugins.SoftWare
Imports Xunit

''' <summary>
''' The teacher program's plugins as MasterMain joins them and a pupil with the student service's
''' plugins, on one thread with a message loop, on 127.0.0.1: the teacher puts the computer "pc1"
''' into the room "Raum A" and connects it.
''' </summary>
Public Class RoomviewTests

    Private UI As LoopWindow
    Private Teacher, Pupil As PluginInterface
    Private RV As RoomviewPlugin
    Private Config As New Hashtable, PupilConfig As New Hashtable

    Private Function Until(ByVal Check As Func(Of Boolean)) As Boolean
        For I As Integer = 1 To 100
            If CBool(UI.Invoke(Check)) Then Return True
            Thread.Sleep(50)
        Next
        Return False
    End Function

    Private Function Host(ByVal IsTeacher As Boolean) As PluginInterface
        Dim Soft As New SoftPlugin(IsTeacher, Not IsTeacher), Iface As New PluginInterface
        Soft.CurrentUser = "anna"
        AddHandler Soft.OnDoSaveIntoConfig, Sub(N As String, K As String, D As Byte()) Config(N & K) = D
        AddHandler Soft.OnDoLoadFromConfig, Sub(ByRef D As Byte(), N As String, K As String) D = CType(Config(N & K), Byte())
        AddHandler Soft.OnDoSaveIntoGlobalConfig, Sub(N As String, K As String, D As Byte()) PupilConfig(K) = D
        Iface.AddPluginByReference(Soft)
        Iface.AddPluginByReference(New BasePlugin)
        Iface.AddPluginByReference(New LoggingPlugin)
        If IsTeacher Then
            RV = New RoomviewPlugin
            Iface.AddPluginByReference(RV)
            Iface.AddPluginByReference(New CommandListPlugin)
        End If
        Return Iface
    End Function

    Private Sub Linked(ByVal Port As Integer, ByVal Test As Action(Of Computer))
        Dim PC As Computer = Nothing
        UI = LoopWindow.Start()
        ' The pupil answers the teacher's discovery with the name the teacher connects to.
        Environment.SetEnvironmentVariable("COMMTEACHING_HOSTNAME", "127.0.0.1")
        PortServant.StandardPort = Port : PortServant.AuthPort = Port + 1 : PortServant.DiscoveryGroup = "127.0.0.1"
        UI.Invoke(Sub()
                      Pupil = Host(False)
                      ' Logged while no teacher is there, so it waits in the pupil's queue.
                      CType(Pupil.GetPlugin(LoggingPlugin.DefaultName), LoggingPlugin).Log(LoggingPlugin.ErrorImportance.Important, _
                          LoggingPlugin.ErrorType.Laufzeitfehler, LoggingPlugin.ErrorSource.Plugin, "Absturz", "", 7, "Test", "")
                      Teacher = Host(True)
                      Dim Room As New Room(RV)
                      RV.AddContainer("Raum A", Room, RV.RootContainer, New Point(16, 16))
                      PC = RV.AddComputer("pc1", New ConnectionInfo("127.0.0.1", Port, Nothing), Room, New Point(32, 48))
                      ' At once, as when a pupil answers the discovery during the logon.
                      RV.ConnectComputerManually(PC)
                  End Sub)
        Try
            Assert.True(Until(Function() PC.ComputerIsOn AndAlso PC.UserLoggedOn))
            Test(PC)
        Finally
            UI.Invoke(Sub()
                          Teacher.Destroy()
                          Pupil.Destroy()
                      End Sub)
            UI.Quit()
        End Try
    End Sub

    <Fact>
    Public Sub RenamedComputerIsReconnectedAndStaysConnected()
        Linked(25851, Sub(PC)
                          Dim Base As BasePlugin = Teacher.GetPlugin(BasePlugin.DefaultName), Errors As New ArrayList
                          UI.Invoke(Sub()
                                        AddHandler Base.EngineError, Sub(S, EP, Code) Errors.Add(Code)
                                        RV.UpdateComputer(PC, "pc2", New ConnectionInfo("127.0.0.1", PC.Connection.Port, Nothing))
                                    End Sub)
                          Assert.True(Until(Function() PC.ComputerIsOn AndAlso Base.ContainsComputer("pc2")))
                          Thread.Sleep(1000)
                          Assert.True(Until(Function() PC.ComputerIsOn AndAlso Base.ContainsComputer("pc2") AndAlso Base.GetComputer("pc2").UserLoggedOn = "anna"))
                          Assert.False(Errors.Contains(WinsockErrorCodeConstants.AnotherTeacherConnected))
                          ' The pupil's answer to the discovery names the computer already there.
                          Assert.Equal(1, RV.GetAllComputers().Count)
                      End Sub)
    End Sub

    <Fact>
    Public Sub LayoutComesBackAtTheNextLogon()
        Linked(25853, Sub(PC)
                          Dim Place As Point = PC.Location, Again As Computer = Nothing
                          UI.Invoke(Sub()
                                        CType(Teacher.GetPlugin(SoftPlugin.DefaultName), SoftPlugin).OnBeforeConfigSave()
                                        Teacher.Destroy()
                                        Teacher = Host(True)
                                        Again = RV.Children.GetByComputerName("pc1")
                                    End Sub)
                          Assert.Equal("Raum A", Again.ParentContainer.Name)
                          Assert.Equal(Place, Again.Location)
                          UI.Invoke(Sub() RV.ConnectComputerManually(Again))
                          Assert.True(Until(Function() Again.ComputerIsOn))
                      End Sub)
    End Sub

    <Fact>
    Public Sub SecurityDialogSendsTheNewCertificateAndItsEndToTheConnectedPupil()
        Linked(25855, Sub(PC)
                          Dim Sock As CommSocket = CType(Pupil.GetPlugin(BasePlugin.DefaultName), BasePlugin).GetComputer("Teacher")
                          ' "Zertifikat generieren", then "Zertifizierung beenden".
                          For Each Ending As Boolean In {False, True}
                              UI.BeginInvoke(New MethodInvoker(Sub() RV.ctx_Security.OnClick(EventArgs.Empty)))
                              Dim Dialog As SecurityForm = Nothing
                              Assert.True(Until(Function()
                                                    Dialog = Application.OpenForms.OfType(Of SecurityForm).FirstOrDefault()
                                                    Return Dialog IsNot Nothing
                                                End Function))
                              UI.Invoke(Sub()
                                            CType(If(Ending, Dialog.Button4, Dialog.Button1), Button).PerformClick()
                                            Dialog.DialogControl1.cmdOK.PerformClick()
                                        End Sub)
                              Assert.True(Until(Function() (RV.Certificate = "") = Ending AndAlso Sock.Certificate = RV.Certificate AndAlso PupilConfig.ContainsKey("Certificate") AndAlso _
                                                    System.Text.Encoding.Unicode.GetString(CType(PupilConfig("Certificate"), Byte())) = RV.Certificate))
                          Next
                      End Sub)
    End Sub

    <Fact>
    Public Sub TaskDroppedOnATileGetsTheSocketOfItsComputer()
        Linked(25857, Sub(PC)
                          Dim Engine As New DragDropEngine, Dropped As CommSocketList = Nothing
                          AddHandler Engine.Dropped, Sub(Target, Data) Dropped = CType(Data, CommSocketList)
                          UI.Invoke(Sub()
                                        RV.SelectedItems.SetSingleSelection(RV.RootContainer)
                                        ' What Windows Forms calls when a task is dragged over the tile's screen and let go.
                                        Dim Args As New DragEventArgs(New DataObject(Engine), 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
                                        For Each Name As String In {"OnDragOver", "OnDragDrop"}
                                            GetType(Control).GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(PC.Controls(0), {Args})
                                        Next
                                    End Sub)
                          Assert.Equal(1, Dropped.Count)
                          Assert.Same(CType(Teacher.GetPlugin(BasePlugin.DefaultName), BasePlugin).GetComputer("pc1"), Dropped("pc1"))
                      End Sub)
    End Sub

    <Fact>
    Public Sub PupilErrorQueuedBeforeTheLinkArrivesInItsRoomAndIsExported()
        Linked(25859, Sub(PC)
                          Dim Log As LoggingPlugin = Teacher.GetPlugin(LoggingPlugin.DefaultName), File As String = IO.Path.GetTempFileName()
                          Assert.True(Until(Function()
                                                Log.WriteTXTLog(File)
                                                Return IO.File.ReadAllText(File).Contains("<td>Critical</td><td>7</td><td>pc1</td><td>Absturz</td><td></td><td>Test</td><td>Raum A</td>")
                                            End Function))
                          IO.File.Delete(File)
                      End Sub)
    End Sub

    ''' <summary>
    ''' A room the teacher adds is the one selected, and renaming it to the name it already has is no clash.
    ''' </summary>
    <Fact>
    Public Sub NewRoomIsSelectedAndKeepsItsOwnName()
        UI = LoopWindow.Start()
        PortServant.StandardPort = 25861 : PortServant.AuthPort = 25862 : PortServant.DiscoveryGroup = "127.0.0.1"
        Try
            UI.Invoke(Sub()
                          Teacher = Host(True)
                          Dim Room As New Room(RV)
                          RV.AddContainer("Raum B", Room, RV.RootContainer, New Point(16, 16))
                          Assert.Equal(1, RV.SelectedItems.Count)
                          Assert.True(RV.SelectedItems.Contains(Room))
                          RV.UpdateContainer(Room, "Raum B")
                          Assert.Equal("Raum B", Room.Name)
                      End Sub)
        Finally
            UI.Invoke(Sub() If Teacher IsNot Nothing Then Teacher.Destroy())
            UI.Quit()
        End Try
    End Sub

    ''' <summary>
    ''' On a pupil's computer the task list has no menu entry "Aufgaben anzeigen"; the program being
    ''' reported loaded passes over it.
    ''' </summary>
    <Fact>
    Public Sub TaskListOnAPupilsComputerTakesTheProgramLoaded()
        UI = LoopWindow.Start()
        PortServant.StandardPort = 25863 : PortServant.AuthPort = 25864 : PortServant.DiscoveryGroup = "127.0.0.1"
        Try
            UI.Invoke(Sub()
                          Pupil = Host(False)
                          Pupil.AddPluginByReference(New CommandListPlugin)
                          CType(Pupil.GetPlugin(SoftPlugin.DefaultName), SoftPlugin).OnSoftwareLoaded()
                      End Sub)
        Finally
            UI.Invoke(Sub() If Pupil IsNot Nothing Then Pupil.Destroy())
            UI.Quit()
        End Try
    End Sub

End Class
