Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports SolbeLio.CommTeaching.Engine.Networking
Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking
Imports SolbeLio.CommTeaching.GUIExtensions
Imports SolbeLio.CommTeaching.PluginIFace
Imports SolbeLio.CommTeaching.Plugins.CommBase
Imports SolbeLio.CommTeaching.Plugins.CommGroup
Imports SolbeLio.CommTeaching.Plugins.CommLearning
Imports SolbeLio.CommTeaching.Plugins.CommLearning.ExamWriter
Imports SolbeLio.CommTeaching.Plugins.CommLearning.FAQCenter
Imports SolbeLio.CommTeaching.Plugins.CommLearning.GUI
Imports SolbeLio.CommTeaching.Plugins.CommandList
Imports SolbeLio.CommTeaching.Plugins.Logging
Imports SolbeLio.CommTeaching.Plugins.Roomview
Imports SolbeLio.CommTeaching.Plugins.SoftWare
Imports Xunit

''' <summary>
''' Exams, the FAQ centre and the upload to a CommLearning server, through CommLearningPlugin on a teacher
''' host and a pupil host (pc1, where Anna of "Klasse" is logged on) linked on 127.0.0.1.
''' </summary>
Public Class CommLearningExamTests

    Private Class Host
        Public Iface As New PluginInterface, Base As New BasePlugin, Group As New CommGroupPlugin, CL As New CommLearningPlugin
        Public Sub New(ByVal Teacher As Boolean)
            Dim Soft As New SoftPlugin(Teacher, Not Teacher)
            AddHandler Soft.OnDoLoadFromConfig, Sub(ByRef Data As Byte(), N As String, K As String) Data = Nothing
            Iface.AddPluginByReference(Soft)
            Iface.AddPluginByReference(Base)
            Iface.AddPluginByReference(New LoggingPlugin)
            If Teacher Then
                Iface.AddPluginByReference(New CommandListPlugin)
                Iface.AddPluginByReference(New RoomviewPlugin)
            End If
            Iface.AddPluginByReference(Group)
            Iface.AddPluginByReference(CL)
        End Sub
    End Class

    Private Shared Function Until(ByVal Check As Func(Of Boolean)) As Boolean
        For I As Integer = 1 To 100
            If Check() Then Return True
            Thread.Sleep(100)
        Next
        Return False
    End Function

    Private Shared Function Field(ByVal Obj As CommLearningPlugin, ByVal Name As String) As Object
        Return GetType(CommLearningPlugin).GetField(Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Obj)
    End Function

    ''' <summary>Shows a window's content as the programs dock it (the player's tab, the teacher's content area).</summary>
    Private Shared Sub Docked(ByVal Content As SolbeLio.CommTeaching.Docking.DockChild)
        Dim Host As New Form
        Host.Controls.Add(Content.MainForm)
        Host.Show()
    End Sub

    Private Shared Function OpenForm(Of T As Form)() As T
        Dim Found As T = Nothing
        Until(Function()
                  Found = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(F) F.Visible)
                  Return Found IsNot Nothing
              End Function)
        Return Found
    End Function

    ''' <summary>
    ''' While the test runs, answers each window of type T once, on its own thread (of the plain type Form:
    ''' only modal ones, such as message boxes).
    ''' </summary>
    Private Shared Function Answering(Of T As Form)(ByVal Answer As Action(Of T)) As Timers.Timer
        Dim Seen As New HashSet(Of Form), Poll As New Timers.Timer(100)
        AddHandler Poll.Elapsed, Sub()
                                     For Each F As T In Application.OpenForms.OfType(Of T).ToArray
                                         If F.Visible AndAlso (F.Modal OrElse GetType(T) IsNot GetType(Form)) AndAlso Seen.Add(F) Then F.BeginInvoke(Answer, F)
                                     Next
                                 End Sub
        Poll.Start()
        Return Poll
    End Function

    ''' <summary>
    ''' Pupil and teacher on one thread with a message loop, as in the programs; Anna signs in at pc1 in the
    ''' logon window of "Kurs starten". Test gets the teacher, the pupil, pc1 and a window of that thread.
    ''' </summary>
    Private Shared Sub Linked(ByVal Port As Integer, ByVal Test As Action(Of Host, Host, CommSocket, LoopWindow))
        Dim UI As LoopWindow = LoopWindow.Start(), Pupil As Host = Nothing, Teacher As Host = Nothing
        Dim Connected As New ManualResetEvent(False), LoggedOn As New ManualResetEvent(False)
        UI.Invoke(Sub()
                      PortServant.DiscoveryGroup = "127.0.0.1"
                      PortServant.StandardPort = Port
                      PortServant.AuthPort = Port + 1
                      Pupil = New Host(False)
                      ' The teacher's room view must not find the pupil by discovery: only "pc1" is used.
                      PortServant.AuthPort = Port + 2
                      Teacher = New Host(True)
                      AddHandler Teacher.Base.ConnectionStateChanged, Sub(S, EP, IsOn) If IsOn Then Connected.Set()
                      AddHandler Teacher.Group.RemoteLogon, Sub(S, M) LoggedOn.Set()
                      CType(Pupil.Iface.GetPlugin(SoftPlugin.DefaultName), SoftPlugin).OnUIStateChanged(True)
                      Teacher.Base.AddComputer("pc1", New IPEndPoint(IPAddress.Loopback, Port), "")
                  End Sub)
        Try
            Assert.True(Connected.WaitOne(5000))
            Dim PC As CommSocket = Teacher.Base.GetComputer("pc1"), PCs As New Extensions.Collections.List
            Dim Grp As CommGroupPlugin.Group = Teacher.Group.AddGroup("Klasse")
            Grp.AddMember("Anna").Password = "geheim"
            PCs.Add("pc1", PC)
            Using Answering(Of SolbeLio.CommTeaching.Plugins.CommGroup.GUI.CommLogon)(Sub(F)
                                                                                         CType(F.Controls.Find("cboUser", True)(0), ComboBox).SelectedIndex = 0
                                                                                         F.Controls.Find("txtPassword", True)(0).Text = "geheim"
                                                                                         CType(F.AcceptButton, Button).PerformClick()
                                                                                     End Sub)
                UI.Invoke(Sub() Teacher.Group.LogonGroup(Grp, PCs, False))
                Assert.True(LoggedOn.WaitOne(10000))
            End Using
            Test(Teacher, Pupil, PC, UI)
        Finally
            UI.Invoke(Sub()
                          Teacher.Iface.Destroy()
                          Pupil.Iface.Destroy()
                      End Sub)
            UI.Quit()
        End Try
    End Sub

    ''' <summary>Whether Box shows the word "fett" bold and "schief" italic, as the teacher wrote them.</summary>
    Private Shared Function Formatted(ByVal Box As RichTextBox) As Boolean
        Box.Select(Box.Text.IndexOf("fett"), 4)
        Dim Bold As Boolean = Box.SelectionFont.Bold
        Box.Select(Box.Text.IndexOf("schief"), 6)
        Return Bold AndAlso Box.SelectionFont.Italic
    End Function

    <Fact>
    Public Sub ExamHandedInArrivesInTheResultFolder()
        Dim Folder As String = Path.Combine(Path.GetTempPath, "clexam-" & Guid.NewGuid.ToString), Work As String = Path.Combine(Folder, "Antwort.txt")
        Directory.CreateDirectory(Folder)
        File.WriteAllText(Work, "42")
        Linked(26011, Sub(Teacher, Pupil, PC, UI)
                          ' The folder chosen in "Test schreiben"; the exam as "Test starten" sends it: no time limit, a size
                          ' limit of 5120 MB (the pupil's fallback), in bytes beyond an Integer.
                          Teacher.CL.ExamWriterPath = Folder
                          PC.SendSomething(New CommData(Teacher.CL.Name, Text.Encoding.Unicode.GetBytes("{\rtf1\ansi{\fonttbl{\f0 Arial;}}\f0 Aufgabe 1 \b fett\b0  und \i schief\i0\par}"), "WriteExam~[]~False~[]~0~[]~" & Folder & "~[]~True~[]~5120", True, True), PC.StandardRemoteEndPoint, Teacher.CL.Name)
                          Assert.True(Until(Function() Teacher.CL.ComputersWritingExam.Contains("pc1")))
                          Dim Task As Question = OpenForm(Of Question)()
                          Assert.Contains("Aufgabe 1", Task.RichTextBox1.Text)
                          Assert.True(UI.Invoke(Function() Formatted(Task.RichTextBox1)), "Aufgabe erhalten: formatting lost")
                          ' The tray icon opens the hand-in; "Abgeben", then no further files.
                          UI.Invoke(Sub() GetType(CommLearningPlugin).GetMethod("ExamNotify_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Pupil.CL, {Nothing, EventArgs.Empty}))
                          Dim Hand As Reply = OpenForm(Of Reply)()
                          Assert.True(UI.Invoke(Function() Formatted(Hand.RichTextBox1)), "Abgabe der Resultate: formatting lost")
                          Using Answering(Of Form)(Sub(F) F.DialogResult = DialogResult.No)
                              UI.Invoke(Sub()
                                            Hand.ListBox1.Items.Add(Work)
                                            CType(Hand.AcceptButton, Button).PerformClick()
                                        End Sub)
                              Assert.True(Until(Function() Not Teacher.CL.ComputersWritingExam.Contains("pc1")))
                          End Using
                          Assert.Equal("42", File.ReadAllText(Path.Combine(Folder, "Anna", "Antwort.txt")))
                          UI.Invoke(Sub() Teacher.CL.ResultsCommand.RaiseExecEvent())
                          Assert.Equal("Antwort.txt", Teacher.CL.ResultsForm.Results.Nodes(0).Nodes(0).Text)
                          ' Statistics and protocol that a pupil sends before the e-learning window was ever opened here are kept with its member.
                          For Each Kind As String In {"Stats", "Protocol"}
                              UI.Invoke(Sub() Teacher.CL.ItemArrival(New CommData(Teacher.CL.Name, New Byte() {7}, "Update" & Kind), PC))
                          Next
                          Assert.Equal(New Byte() {7}, Teacher.Group.GetMemberForComputer(PC).ExtraData.ReadField("CommLearning", "Statistics"))
                          Assert.Equal(New Byte() {7}, Teacher.Group.GetMemberForComputer(PC).ExtraData.ReadField("CommLearning", "Protocol"))
                          ' With no member logged on and no folder set here, a result goes to the program's folder under the
                          ' computer's name, not to the folder that the result names.
                          Dim Grp As CommGroupPlugin.Group = Teacher.Group.GetMemberForComputer(PC).Parent
                          UI.Invoke(Sub() Teacher.Group.LogoffGroup(Grp))
                          Assert.True(Until(Function() Not Teacher.Group.ComputersWithMemberLoggedOn.Contains("pc1")))
                          Teacher.CL.ExamWriterPath = Nothing
                          UI.Invoke(Sub() Teacher.CL.ItemArrival(New CommData(Teacher.CL.Name, Text.Encoding.ASCII.GetBytes("43"), "ExamResult?" & Folder & "?\Antwort.txt"), PC))
                          Assert.Equal("43", File.ReadAllText(Path.Combine(Environment.CurrentDirectory, "pc1", "Antwort.txt")))
                          Assert.False(Directory.Exists(Path.Combine(Folder, "pc1")))
                      End Sub)
        Directory.Delete(Folder, True)
        Directory.Delete(Path.Combine(Environment.CurrentDirectory, "pc1"), True)
    End Sub

    <Fact>
    Public Sub PupilsQuestionReachesTheTeacherAndTheAnswerThePupil()
        Linked(26021, Sub(Teacher, Pupil, PC, UI)
                          Dim Asked As StudentFAQCenter = Field(Pupil.CL, "StudentFAQCenterForm"), Center As SolbeLio.CommTeaching.Plugins.CommLearning.FAQCenter.FAQCenter = Nothing
                          ' The player's tab "Problemzentrale"; Anna adds the category "Drucker", then in it "Papierstau".
                          UI.Invoke(Sub() Docked(Asked))
                          Dim Names As New Queue(Of String)({"Drucker", "Papierstau"})
                          Using Answering(Of AddTopic)(Sub(F)
                                                           F.NewName.Text = Names.Dequeue
                                                           CType(F.AcceptButton, Button).PerformClick()
                                                       End Sub)
                              UI.Invoke(Sub() Asked.cmdReply.PerformClick())
                              Assert.True(Until(Function()
                                                    Center = Field(Teacher.CL, "FAQCenterForm")
                                                    Return Center IsNot Nothing AndAlso Center.FAQList.Items.Count = 1
                                                End Function))
                              UI.Invoke(Sub() Asked.RefreshFAQ())
                              Assert.True(Until(Function() Asked.FAQList.Items.Count = 1))
                              UI.Invoke(Sub()
                                            Asked.FAQList.SelectedItem = Asked.FAQList.Items(0)
                                            Asked.cmdReply.PerformClick()
                                        End Sub)
                              ' the problem shows below its topic without a click
                              Assert.True(Until(Function() CType(Center.FAQList, ListView).Items.Count = 2))
                          End Using
                          Dim Asking As FAQTopic = Center.FAQList.Items(0).Items(0).Tag
                          Assert.Equal("Papierstau", Asking.Topic)
                          Assert.Equal("Anna", Asking.Author)
                          ' The teacher answers and marks it done; the pupil's list has it at the next refresh.
                          UI.Invoke(Sub()
                                        Docked(Center)
                                        Center.FAQList.SelectedItem = Center.FAQList.Items(0).Items(0)
                                        Center.txtReply.Text = "Papier nachlegen"
                                        Center.txtStatus.Text = "Erledigt"
                                        Center.FAQList.SelectedItem = Nothing
                                        Asked.RefreshFAQ()
                                    End Sub)
                          Assert.True(Until(Function() Asked.FAQList.Items(0).Items.Count = 1 AndAlso CType(Asked.FAQList.Items(0).Items(0).Tag, FAQTopic).Completed))
                          Assert.Equal("Papier nachlegen", CType(Asked.FAQList.Items(0).Items(0).Tag, FAQTopic).Reply)
                      End Sub)
    End Sub

    <Fact>
    Public Sub UploadWithAWrongPasswordAnswersFalsePassAndWithTheRightOneStoresThePages()
        Dim Store As String = Path.Combine(Path.GetTempPath, "clserver-" & Guid.NewGuid.ToString)
        Dim Server As New Thread(Sub() CommLearningServer.Main({"26031", Store}))
        Server.IsBackground = True
        Server.Start()
        ' A book with a lesson of one page and the page's content.
        Dim Page As New Unit("Seite 1", Unit.UnitTypeEnum.Page), Root As New ListItem("", Nothing, 0)
        Dim Book As New ListItem("Buch", New Unit("Buch", Unit.UnitTypeEnum.Book), 0), Lesson As New ListItem("Lektion", New Unit("Lektion", Unit.UnitTypeEnum.Unit), 0)
        Root.SubEntries.Add(0, Book)
        Book.SubEntries.Add(0, Lesson)
        Lesson.SubEntries.Add(0, New ListItem(Page.Name, Page, 0))
        Directory.CreateDirectory(Path.Combine(CommLearningPlugin.CLRoot, "CommLearning"))
        File.WriteAllBytes(Path.Combine(CommLearningPlugin.CLRoot, "CommLearning", Page.DataBaseDirectory.ToString & ".cl"), {8, 0, 0, 0, 1, 2, 3, 4})
        Dim Main As New CommLearningMain(New CommLearningPlugin), Password As String = "falsch", Titles As New List(Of String)
        Main.LoadBinaryRoot(Root.Save)
        ' "Mehr >>", "Inhalt auf CommLearning- Server stellen..." twice (check boxes, then the upload) for each password.
        Using Answering(Of Form)(Sub(F)
                                     Dim Login As CLServerUpload = TryCast(F, CLServerUpload)
                                     If Login Is Nothing Then
                                         Titles.Add(F.Text)
                                         F.DialogResult = DialogResult.OK
                                         Return
                                     End If
                                     Login.txtIP.Text = "http://127.0.0.1:26031/CommLearning"
                                     Login.txtUserName.Text = "admin"
                                     Login.txtPassword.Text = Password
                                     CType(Login.AcceptButton, Button).PerformClick()
                                 End Sub)
            For Each Password In {"falsch", "admin"}
                Main.UploadToCLServer.OnClick(EventArgs.Empty)
                Main.UnitEditorTreeview.Nodes(0).Checked = True
                Main.UploadToCLServer.OnClick(EventArgs.Empty)
            Next
        End Using
        Assert.Equal({"Falsche Login- Daten", "Hochladen erfolgreich"}, Titles.Where(Function(T) Not T.StartsWith("Bitte")))
        Assert.Equal(New Byte() {8, 0, 0, 0, 1, 2, 3, 4}, File.ReadAllBytes(Path.Combine(Store, Page.DataBaseDirectory.ToString & ".cl")))
        Assert.Equal(Page.DataBaseDirectory.ToString & vbTab & "Buch" & vbTab & "Lektion" & vbTab & "Seite 1" & vbLf, File.ReadAllText(Path.Combine(Store, "units.txt")))
        Directory.Delete(Store, True)
    End Sub

End Class
