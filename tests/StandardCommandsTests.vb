Imports System.Net
Imports System.Threading
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports SolbeLio.CommTeaching.Engine.Networking
Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking
Imports SolbeLio.CommTeaching.PluginIFace
Imports SolbeLio.CommTeaching.Plugins.CommBase
Imports SolbeLio.CommTeaching.Plugins.CommandList
Imports SolbeLio.CommTeaching.Plugins.CommGroup
Imports SolbeLio.CommTeaching.Plugins.Roomview
Imports SolbeLio.CommTeaching.Plugins.SoftWare
Imports SolbeLio.CommTeaching.Plugins.StandardCommands
Imports Xunit

''' <summary>
''' StandardCommands in the teacher program (room view with pc1 selected, task list, groups) and in
''' anna's service on pc1, linked on 127.0.0.1. All plugins live on one thread with a message loop.
''' </summary>
Public Class StandardCommandsTests

    Private UI As LoopWindow
    Private CmdList As CommandListPlugin
    Private Group As CommGroupPlugin
    Private PC As CommSocket

    Private Function Host(ByVal IsTeacher As Boolean) As PluginInterface
        Dim Soft As New SoftPlugin(IsTeacher, Not IsTeacher), Iface As New PluginInterface
        Soft.CurrentUser = "anna"
        AddHandler Soft.OnCheckAdminPassword, Sub(ByRef Ok As Boolean) Ok = True
        Iface.AddPluginByReference(Soft)
        Iface.AddPluginByReference(New BasePlugin)
        Iface.AddPluginByReference(New Plugins.Logging.LoggingPlugin)
        If IsTeacher Then
            CmdList = New CommandListPlugin
            Group = New CommGroupPlugin
            Iface.AddPluginByReference(CmdList)
            Iface.AddPluginByReference(New RoomviewPlugin)
            Iface.AddPluginByReference(Group)
        End If
        Iface.AddPluginByReference(New StandardCommands)
        Return Iface
    End Function

    Private Function Until(ByVal Check As Func(Of Boolean)) As Boolean
        For I As Integer = 1 To 100
            If CBool(UI.Invoke(Check)) Then Return True
            Thread.Sleep(50)
        Next
        Return False
    End Function

    ''' <summary>Runs the task list's task Name as a click does, fills its panel, then clicks OK.</summary>
    Private Sub RunTask(ByVal Name As String, ByVal Fill As Action(Of Control), ByVal OK As String)
        Dim Cmd As CommandListPlugin.Command = Nothing
        For Each Cat As CommandListPlugin.Category In CmdList.Categories
            For Each C As CommandListPlugin.Command In Cat.Commands
                If C.Name = Name Then Cmd = C
            Next
        Next
        UI.BeginInvoke(New MethodInvoker(Sub() CmdList.ExecuteCommand(Cmd)))
        Assert.True(Until(Function() TypeOf Cmd.ExtPanel.FindForm() Is GUIExtensions.Balloon AndAlso Cmd.ExtPanel.FindForm().Visible))
        UI.Invoke(Sub()
                      Fill(Cmd.ExtPanel)
                      CType(Cmd.ExtPanel.Controls.Find(OK, True)(0), Button).PerformClick()
                  End Sub)
    End Sub

    ''' <summary>Picks the member task Name in the group manager for anna (7a, on pc1), fills its dialog, clicks OK.</summary>
    Private Sub RunMemberTask(ByVal Name As String, ByVal Fill As Action(Of Control), ByVal OK As String)
        Dim Manager As GUI.GroupMain = Nothing
        AddHandler CType(Group.PluginInterface.GetPlugin(SoftPlugin.DefaultName), SoftPlugin).OnDoAddContent, Sub(T As SoftPlugin.ContentTypeEnum, Content As Object) Manager = TryCast(Content, GUI.GroupMain)
        Dim Anna As CommGroupPlugin.Group.Member = Group.AddGroup("7a").AddMember("anna")
        Anna.ComputersLoadedOn.Add(PC, "pc1")
        UI.Invoke(Sub()
                      Group.ShowGroupManager()
                      Manager.Show()
                      Manager.SelectMembers(Anna.Parent, New ArrayList({Anna}))
                  End Sub)
        UI.BeginInvoke(New MethodInvoker(Sub() Manager.MembersTaskMenu.MenuCommands.Cast(Of Crownwood.Magic.Menus.MenuCommand).First(Function(M) M.Text = Name).OnClick(EventArgs.Empty)))
        Dim Dialog As Form = Nothing
        Assert.True(Until(Function()
                              Dialog = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(F) TypeOf F Is Docking.DockChild AndAlso F IsNot Manager AndAlso F.Visible)
                              Return Dialog IsNot Nothing
                          End Function))
        UI.Invoke(Sub()
                      Fill(Dialog)
                      CType(Dialog.Controls.Find(OK, True)(0), Button).PerformClick()
                  End Sub)
    End Sub

    Private Sub Linked(ByVal Port As Integer, ByVal Test As Action)
        Dim Teacher As PluginInterface = Nothing, Pupil As PluginInterface = Nothing
        UI = LoopWindow.Start()
        PortServant.DiscoveryGroup = "127.0.0.1"
        Dim Base As BasePlugin = Nothing
        UI.Invoke(Sub()
                      PortServant.StandardPort = Port : PortServant.AuthPort = Port + 20
                      Teacher = Host(True)
                      Pupil = Host(False)
                      Base = Teacher.GetPlugin(BasePlugin.DefaultName)
                      Dim RV As RoomviewPlugin = Teacher.GetPlugin(RoomviewPlugin.DefaultName)
                      RV.AddComputer("pc1", New ConnectionInfo("127.0.0.1", Port, IPAddress.Loopback), RV.RootContainer, New Drawing.Point(20, 20))
                      Base.AddComputer("pc1", New IPEndPoint(IPAddress.Loopback, Port), "")
                  End Sub)
        Try
            Assert.True(Until(Function() Base.ComputerLoggedOn(Base.GetComputer("pc1"))))
            PC = Base.GetComputer("pc1")
            Test()
        Finally
            UI.Invoke(Sub()
                          Teacher.Destroy()
                          Pupil.Destroy()
                      End Sub)
            UI.Quit()
        End Try
    End Sub

    ''' <summary>Whether a message balloon on the pupil shows Text.</summary>
    Private Shared Function Shown(ByVal Text As String) As Boolean
        Return Application.OpenForms.Cast(Of Form).Any(Function(F) F.Text.StartsWith("Meldung vom") AndAlso F.Visible AndAlso FindRtf(F).Text.TrimEnd() = Text)
    End Function

    Private Shared Function FindRtf(ByVal C As Control) As Control
        If TypeOf C Is RichTextBox Then Return C
        For Each Child As Control In C.Controls
            Dim R As Control = FindRtf(Child)
            If R IsNot Nothing Then Return R
        Next
        Return Nothing
    End Function

    ''' <summary>The user name and password the pupil stored under Security\MainUser, as "name/password".</summary>
    Private Shared Function Stored() As String
        Using Key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\SolbeLio\CommTeaching\2.0\Security\MainUser")
            If Key Is Nothing OrElse Key.GetValue("UserName") Is Nothing Then Return Nothing
            Return Data.Encryption.DecypherBytesToString(Key.GetValue("UserName")) & "/" & Data.Encryption.DecypherBytesToString(Key.GetValue("UserPassword"))
        End Using
    End Function

    ''' <summary>
    ''' Types Text into the task's editor and then, as a click does, puts the caret into its last line, one
    ''' the first paragraph wrapped to, and types on there; there it formats what it typed with each template
    ''' that aligns, the first heading last, and each alignment button, centred last, which it must then be.
    ''' </summary>
    Private Shared Sub TypeWrapped(ByVal Task As Control, ByVal Text As String, ByVal More As String)
        Dim Editor As GUIExtensions.RTFEditor = Task.Controls.Find("Label1", True)(0), Box As RichTextBox = Editor.RTFControl
        Box.Text = Text
        Box.Select(Text.Length, 0)
        Box.SelectedText = More
        Dim Click As Reflection.MethodInfo = GetType(ToolBar).GetMethod("OnButtonClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        For Each Command As Object In {Editor.mnH2, Editor.mnH3, Editor.mnText, Editor.mnH1, Editor.tlbFmt_btnAR, Editor.tlbFmt_btnAL, Editor.tlbFmt_btnAC}
            Box.Select(Text.Length, More.Length)
            If TypeOf Command Is ToolBarButton Then Click.Invoke(Editor.tlbFmt, {New ToolBarButtonClickEventArgs(Command)}) Else Command.OnClick(EventArgs.Empty)
        Next
        Box.Select(Text.Length + 3, 5)
        Assert.True(Box.SelectionFont.Bold AndAlso Box.SelectionColor.ToArgb = Drawing.Color.DarkBlue.ToArgb, "Überschrift 1 not applied")
        Box.Select(0, 0)
        Assert.Equal(HorizontalAlignment.Center, Box.SelectionAlignment)
    End Sub

    ''' <summary>
    ''' In the message editor a click on Fett, which Mono's tool bar takes with the keyboard, leaves the keys with the
    ''' text: the next letter goes in at the caret, bold.
    ''' </summary>
    <Fact>
    Public Sub MessageEditorTakesTheNextKeyAfterAToolBarClick()
        Dim Host As New Form, Editor As New MessageEditor(Nothing)
        Host.Controls.Add(Editor.MainForm)
        Host.Show()
        Dim Box As RichTextBox = Editor.Label1.RTFControl, Bar As ToolBar = Editor.Label1.tlbFmt
        Box.Text = "Hebel"
        Box.Focus()
        Keyboard.Press(Keys.End)
        Dim At As Drawing.Point = Editor.Label1.tlbFmt_btnB.Rectangle.Location + New Drawing.Size(5, 5)
        ' the button's press and release, as X hands them to the bar
        For Each Mouse As Integer In {&H201, &H202}
            GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Bar, {System.Windows.Forms.Message.Create(Bar.Handle, Mouse, New IntPtr(1), New IntPtr(At.Y << 16 Or At.X))})
        Next
        Keyboard.Press(Keys.X)
        Dim Typed As String = Box.Rtf
        Host.Dispose()
        Assert.Contains("Hebel\b x", Typed)
    End Sub

    ''' <summary>
    ''' In the message editor Überschrift 1, chosen with nothing selected, leaves the caret where it was and goes on the
    ''' letters typed next there.
    ''' </summary>
    <Fact>
    Public Sub MessageEditorTemplateAtTheCaretFormatsTheNextKeys()
        Dim Host As New Form, Editor As New MessageEditor(Nothing)
        Host.Controls.Add(Editor.MainForm)
        Host.Show()
        Dim Box As RichTextBox = Editor.Label1.RTFControl
        Box.Text = "Hallo"
        Box.Focus()
        Keyboard.Press(Keys.End)
        Editor.Label1.mnH1.OnClick(EventArgs.Empty)
        Keyboard.Press(Keys.X)
        Keyboard.Press(Keys.Y)
        Dim Typed As String = Box.Text
        Box.Select(5, 2)
        Dim Heading As Drawing.Font = Box.SelectionFont
        Host.Dispose()
        Assert.Equal("Halloxy", Typed)
        Assert.True(Heading IsNot Nothing AndAlso Heading.Bold AndAlso Heading.SizeInPoints = 13, "Überschrift 1 not on the typed text")
    End Sub

    ''' <summary>
    ''' Vorlagen in the task's modal balloon while no form is active, as where the window manager gave the balloon no
    ''' focus: the menu takes the keys, Überschrift 1 goes on the text and the click returns.
    ''' </summary>
    <Fact>
    Public Sub MessageEditorTemplatesWorkInTheModalBalloonWithNoActiveForm()
        UI = LoopWindow.Start()
        Dim Editor As MessageEditor = Nothing, Balloon As GUIExtensions.Balloon = Nothing
        Try
            UI.Invoke(Sub()
                          UI.Show()
                          Editor = New MessageEditor(Nothing)
                          Balloon = New GUIExtensions.Balloon(Editor.MainForm, "Nachricht senden")
                      End Sub)
            UI.BeginInvoke(New MethodInvoker(Sub() Balloon.ShowDialog()))
            Assert.True(Until(Function() Balloon.Visible AndAlso Form.ActiveForm Is Nothing AndAlso Not UI.Enabled))
            UI.Invoke(Sub()
                          Editor.Label1.RTFControl.Text = "Hebel"
                          Editor.Label1.RTFControl.Focus()
                      End Sub)
            Dim Templates As Reflection.MethodInfo = GetType(ToolBar).GetMethod("OnButtonClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Dim Clicked As IAsyncResult = UI.BeginInvoke(New MethodInvoker(Sub() Templates.Invoke(Editor.Label1.tlbFmt, {New ToolBarButtonClickEventArgs(Editor.Label1.tlbFmt_Templates)})))
            ' the keys go to the balloon's focused window, which the menu's own loop reads once it is open
            Keyboard.Press(Keys.Down)
            Keyboard.Press(Keys.Enter)
            Assert.True(Clicked.AsyncWaitHandle.WaitOne(10000), "Das Menü nimmt keine Eingabe.")
            Dim Heading As Drawing.Font = CType(UI.Invoke(Function() Editor.Label1.RTFControl.SelectionFont), Drawing.Font)
            Assert.True(Heading.Bold AndAlso Heading.SizeInPoints = 13)
        Finally
            UI.BeginInvoke(New MethodInvoker(Sub() Balloon.Close()))
            UI.Quit()
        End Try
    End Sub

    <Fact>
    Public Sub MessageIsShownInABalloonOnThePupil()
        Dim Message As String = "Bitte speichert jetzt alle eure Dateien im Ordner der Klasse, schliesst danach jedes offene Programm und wartet, bis die Stunde zu Ende ist und der Rechner gesperrt wird"
        Linked(25651, Sub()
                          RunTask("Nachricht senden", Sub(P) TypeWrapped(P, Message, " - danke"), "Button2")
                          Assert.True(Until(Function() Shown(Message & " - danke")))
                          Dim Align As HorizontalAlignment
                          UI.Invoke(Sub()
                                        Dim Box As RichTextBox = FindRtf(Application.OpenForms.Cast(Of Form).First(Function(F) F.Text.StartsWith("Meldung vom")))
                                        Box.Select(0, 0)
                                        Align = Box.SelectionAlignment
                                    End Sub)
                          Assert.Equal(HorizontalAlignment.Center, Align)
                          RunMemberTask("Meldung an Mitglied senden", Sub(F) CType(F.Controls.Find("Label1", True)(0), GUIExtensions.RTFEditor).RTFControl.Text = "Anna, bitte", "Button2")
                          Assert.True(Until(Function() Shown("Anna, bitte")))
                      End Sub)
    End Sub

    <Fact>
    Public Sub SecurityPasswordIsStoredEncryptedOnThePupilFromTheTaskAndForAMember()
        ' Teacher and pupil share this user's registry here: what was there before is put back.
        Dim Key As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\SolbeLio\CommTeaching\2.0\Security\MainUser")
        Dim Names As String() = {"UserName", "UserPassword"}, Saved As Object() = {Key.GetValue(Names(0)), Key.GetValue(Names(1))}
        Try
            Linked(25653, Sub()
                              RunTask("Sicherheitspasswort ändern", Sub(P)
                                                                         P.Controls.Find("txtUserName", True)(0).Text = "lehrer"
                                                                         P.Controls.Find("txtPass", True)(0).Text = "geheim"
                                                                     End Sub, "Button2")
                              Assert.True(Until(Function() Stored() = "lehrer/geheim"))
                              RunMemberTask("Sicherheitspasswort für Mitglied ändern", Sub(F)
                                                                                           F.Controls.Find("txtUserName", True)(0).Text = "admin"
                                                                                           F.Controls.Find("txtPass", True)(0).Text = "neu"
                                                                                       End Sub, "Button2")
                              Assert.True(Until(Function() Stored() = "admin/neu"))
                          End Sub)
        Finally
            ' Opened again: Mono at times marks the handle above as deleted once the service wrote the key through its own.
            Key.Close()
            Key = Registry.CurrentUser.CreateSubKey("Software\SolbeLio\CommTeaching\2.0\Security\MainUser")
            For I As Integer = 0 To 1
                If Saved(I) Is Nothing Then Key.DeleteValue(Names(I), False) Else Key.SetValue(Names(I), Saved(I))
            Next
            Key.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ForcedShutdownReachesThePupilsWindowsController()
        Dim Requested As String = Nothing
        Dim Handler As WindowsController.ExitRequestedEventHandler = Sub(How As RestartOptions, Force As Boolean) Requested = How.ToString & " " & Force.ToString
        AddHandler WindowsController.ExitRequested, Handler
        Try
            Linked(25655, Sub()
                              RunTask("Computer ausschalten", Sub(P)
                                                                   CType(P.Controls.Find("rbShutdown", True)(0), RadioButton).Checked = True
                                                                   CType(P.Controls.Find("chkForce", True)(0), CheckBox).Checked = True
                                                               End Sub, "Button1")
                              Assert.True(Until(Function() Requested IsNot Nothing))
                              Assert.Equal("ShutDown, PowerOff True", Requested)
                          End Sub)
        Finally
            RemoveHandler WindowsController.ExitRequested, Handler
        End Try
    End Sub

End Class
