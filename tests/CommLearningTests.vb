Imports System.Collections.Concurrent
Imports System.IO
Imports System.Net
Imports SolbeLio.CommTeaching.Engine.Networking
Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking
Imports SolbeLio.CommTeaching.GUIExtensions
Imports SolbeLio.CommTeaching.PluginIFace
Imports SolbeLio.CommTeaching.Plugins.CommBase
Imports SolbeLio.CommTeaching.Plugins.CommGroup
Imports SolbeLio.CommTeaching.Plugins.CommLearning
Imports SolbeLio.CommTeaching.Plugins.CommandList
Imports SolbeLio.CommTeaching.Plugins.Logging
Imports SolbeLio.CommTeaching.Plugins.Roomview
Imports SolbeLio.CommTeaching.Plugins.SoftWare
Imports System.Reflection
Imports System.Windows.Forms
Imports SolbeLio.CommTeaching.Plugins.CommLearning.GUI
Imports Xunit

Public Class CommLearningTests

    Private Shared Function Host(ByVal ParamArray Plugins As Plugin()) As PluginInterface
        Dim Iface As New PluginInterface
        For Each P As Plugin In Plugins
            Assert.True(Iface.AddPluginByReference(P), P.Name)
        Next
        Return Iface
    End Function

    ''' <summary>
    ''' A book with one lesson of two pages, the first released; the teacher's saved tree.
    ''' </summary>
    Private Shared Function SavedTree(ByVal Page1 As Unit, ByVal Page2 As Unit) As ListItem
        Dim Root As New ListItem("", Nothing, 0), Book As New ListItem("Buch", New Unit("Buch", Unit.UnitTypeEnum.Book), 0)
        Dim Lesson As New ListItem("Lektion", New Unit("Lektion", Unit.UnitTypeEnum.Unit), 0)
        Root.SubEntries.Add(0, Book)
        Book.SubEntries.Add(0, Lesson)
        Lesson.SubEntries.Add(0, New ListItem(Page1.Name, Page1, 0))
        Lesson.SubEntries.Add(1, New ListItem(Page2.Name, Page2, 1))
        Lesson.SubEntries(0).Checked = True
        Return Root
    End Function

    <Fact>
    Public Sub StartedUnitIsPlayedAndItsStatisticsComeBackOnStop()
        PortServant.DiscoveryGroup = "127.0.0.1"
        PortServant.AuthPort = 25112
        PortServant.StandardPort = 25111
        Dim Page1 As New Unit("Seite 1", Unit.UnitTypeEnum.Page), Page2 As New Unit("Seite 2", Unit.UnitTypeEnum.Page)
        Dim Dir As String = Path.Combine(CommLearningPlugin.CLRoot, "CommLearning")
        Directory.CreateDirectory(Dir)
        Dim Content As Byte() = {8, 0, 0, 0, 0, 0, 0, 0}
        File.WriteAllBytes(Path.Combine(Dir, Page1.DataBaseDirectory.ToString & ".cl"), Content)
        Dim Conf As New SolbeLio.CommTeaching.Extensions.Config.Config
        Dim Tree As ListItem = SavedTree(Page1, Page2)
        Conf.AddConfigPart(CommLearningPlugin.DefaultName, "RestoreData", Tree.Save)
        Conf.SaveToFile(Path.Combine(CommLearningPlugin.CLRoot, "CommLearning.ctl"), True)

        Dim Student As PluginInterface = Host(New SoftPlugin(False, True), New BasePlugin, New LoggingPlugin, New CommGroupPlugin, New CommLearningPlugin)
        ' The teacher's room view must not find the pupil by discovery: only "pc1" is used.
        PortServant.AuthPort = 25113
        Dim TeacherCL As New CommLearningPlugin, TeacherGroups As New CommGroupPlugin
        Dim TeacherSoft As New SoftPlugin(True, False)
        ' As the teacher program does: a key not in its configuration reads as Nothing.
        AddHandler TeacherSoft.OnDoLoadFromConfig, Sub(ByRef Data As Byte(), N As String, K As String) Data = Nothing
        Dim Teacher As PluginInterface = Host(TeacherSoft, New BasePlugin, New LoggingPlugin, New CommandListPlugin, New RoomviewPlugin, TeacherGroups, TeacherCL)
        Dim Events As New BlockingCollection(Of String)
        AddHandler TeacherCL.ElearningStarted, Sub(C) Events.Add("started")
        AddHandler TeacherCL.ElearningStopped, Sub(C) Events.Add("stopped")
        AddHandler TeacherCL.CurUnitForPCChanged, Sub(U, PC) Events.Add(PC & ":" & U)
        Try
            Dim TeacherBase As BasePlugin = Teacher.GetPlugin(BasePlugin.DefaultName)
            Dim Connected As New Threading.ManualResetEvent(False)
            AddHandler TeacherBase.ConnectionStateChanged, Sub(S, EP, IsOn) If IsOn Then Connected.Set()
            TeacherBase.AddComputer("pc1", New IPEndPoint(IPAddress.Loopback, 25111), "")
            Assert.True(Connected.WaitOne(5000))
            Dim PC As CommSocket = TeacherBase.GetComputer("pc1")

            PC.SendSomething(New CommData(TeacherCL.Name, Tree.Save, "StartUnit/False/False/False/0", True, True), PC.StandardRemoteEndPoint, TeacherCL.Name)
            Dim Seen As String = Nothing
            Assert.True(Events.TryTake(Seen, 10000))
            Assert.Equal("started", Seen)
            Assert.True(TeacherCL.ComputersWithELearningStarted.Contains("pc1"))
            Assert.Equal(Content, File.ReadAllBytes(Path.Combine(Dir, Page1.DataBaseDirectory.ToString & ".cl")))

            ' Not freely chosable: the player has opened the first released page by itself.
            PC.SendSomething(New Command("GetCurUnit", "", TeacherCL.Name, False), PC.StandardRemoteEndPoint, TeacherCL.Name)
            Assert.True(Events.TryTake(Seen, 10000))
            Assert.Equal("pc1:Seite 1", Seen)

            ' The pupil's "no member" report has been handled by now: log Anna on at pc1.
            Dim Anna As CommGroupPlugin.Group.Member = TeacherGroups.AddGroup("Klasse").AddMember("Anna")
            Anna.ComputersLoadedOn.Add(PC.OwnKey, PC)

            PC.SendSomething(New Command("StopUnit", "", TeacherCL.Name, False), PC.StandardRemoteEndPoint, TeacherCL.Name)
            Assert.True(Events.TryTake(Seen, 10000))
            Assert.Equal("stopped", Seen)
            Assert.False(TeacherCL.ComputersWithELearningStarted.Contains("pc1"))
            Stats.StatCollection.LoadStats(Anna, Anna.ExtraData.ReadField("CommLearning", "Statistics"), Tree)
            Assert.Equal(1, Page1(Anna).TimesOpened)
            Assert.Equal(0, Page2(Anna).TimesOpened)
        Finally
            Teacher.Destroy()
            Student.Destroy()
            File.Delete(Path.Combine(CommLearningPlugin.CLRoot, "CommLearning.ctl"))
        End Try
    End Sub

    ''' <summary>
    ''' Answers every modal window the e-learning window opens: a file dialog gets FileName,
    ''' any other its default button.
    ''' </summary>
    Private Shared Function Answering(ByVal FileName As String) As Timer
        Dim T As New Timer With {.Interval = 100}
        AddHandler T.Tick, Sub()
                               For Each F As Form In New ArrayList(Application.OpenForms)
                                   If Not F.Modal Then Continue For
                                   For Each C As Control In AllControls(F)
                                       If TypeOf C Is ComboBox AndAlso CType(C, ComboBox).DropDownStyle = ComboBoxStyle.DropDown AndAlso C.Text <> FileName Then C.Text = FileName
                                   Next
                                   If F.AcceptButton IsNot Nothing Then F.BeginInvoke(New MethodInvoker(AddressOf CType(F.AcceptButton, Button).PerformClick)) Else F.DialogResult = DialogResult.Yes
                               Next
                           End Sub
        T.Start()
        Return T
    End Function

    Private Shared Function AllControls(ByVal Parent As Control) As List(Of Control)
        Dim Result As New List(Of Control)
        For Each C As Control In Parent.Controls
            Result.Add(C)
            Result.AddRange(AllControls(C))
        Next
        Return Result
    End Function

    Private Shared Function Member(ByVal Main As CommLearningMain, ByVal Name As String) As Object
        Return GetType(CommLearningMain).GetProperty(Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Main)
    End Function

    Private Shared Function Shape(ByVal Item As ListItem) As String
        Dim S As String = ""
        For Each Child As ListItem In Item.SubEntries
            Dim U As Unit = CType(Child.ConnectedValue, Unit)
            S &= "(" & U.Name & "|" & U.UnitType & "|" & U.DataBaseDirectory.ToString & Shape(Child) & ")"
        Next
        Return S
    End Function

    ''' <summary>
    ''' Ticks a computer with no course in "Durchführen" and in "Test schreiben"; the refusal is
    ''' answered and the box must end unticked, so "Starten" skips it.
    ''' </summary>
    <Fact>
    Public Sub ARefusedTickEndsUnticked()
        Dim Connection As New CommLearningPlugin
        For Each List As ListView In New ListView() {New CommLearningMain(Connection).ComputerListView, New ExamWriter.ExamWriter(Connection).ComputerListView}
            Assert.NotEqual(IntPtr.Zero, List.Handle)
            Dim Item As ListViewItem = List.Items.Add(New ListViewItem(New String() {"pc1", "(Kein Mitglied angemeldet)", "Kurs nicht gestartet"}))
            Dim T As Timer = Answering("")
            Try
                Item.Checked = True
                Application.DoEvents()
            Finally
                T.Dispose()
            End Try
            Assert.Equal(0, List.CheckedItems.Count)
        Next
    End Sub

    <Fact>
    Public Sub ExportThenImportGivesTheSameTree()
        Dim Page1 As New Unit("Seite 1", Unit.UnitTypeEnum.Page), Page2 As New Unit("Seite 2", Unit.UnitTypeEnum.Page)
        Dim Dir As String = Path.Combine(CommLearningPlugin.CLRoot, "CommLearning"), Elu As String = Path.Combine(Dir, "cl.elu")
        Directory.CreateDirectory(Dir)
        File.WriteAllBytes(Path.Combine(Dir, Page1.DataBaseDirectory.ToString & ".cl"), New Byte() {8, 0, 0, 0, 0, 0, 0, 0})
        File.WriteAllBytes(Path.Combine(Dir, Page2.DataBaseDirectory.ToString & ".cl"), New Byte() {8, 0, 0, 0, 0, 0, 0, 0, 7})
        Dim Tree As ListItem = SavedTree(Page1, Page2)
        Dim Source As New CommLearningMain(New CommLearningPlugin), Target As New CommLearningMain(New CommLearningPlugin)
        Source.LoadBinaryRoot(Tree.Save)
        Member(Source, "SaveFileDialog1").InitialDirectory = Dir
        Member(Target, "OpenFileDialog1").InitialDirectory = Dir
        Dim T As Timer = Answering("cl.elu")
        Try
            ' "Exportieren" twice: the first click offers the check boxes, the second writes.
            Member(Source, "ExportCmd").OnClick(EventArgs.Empty)
            CType(Member(Source, "UnitEditorTreeview"), ShiftTreeView).Nodes(0).Checked = True
            Member(Source, "ExportCmd").OnClick(EventArgs.Empty)
            File.Delete(Path.Combine(Dir, Page2.DataBaseDirectory.ToString & ".cl"))
            Member(Target, "ImportCmd").OnClick(EventArgs.Empty)
        Finally
            T.Dispose()
            File.Delete(Elu)
        End Try
        Assert.Equal(Shape(Tree), Shape(Target.GetCurrentUnits))
        Assert.Equal(New Byte() {8, 0, 0, 0, 0, 0, 0, 0, 7}, File.ReadAllBytes(Path.Combine(Dir, Page2.DataBaseDirectory.ToString & ".cl")))
    End Sub

End Class
