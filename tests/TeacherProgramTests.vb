Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports SolbeLio.CommTeaching.AdminSoft
Imports SolbeLio.CommTeaching.Extensions.Config
Imports SolbeLio.CommTeaching.Plugins.SoftWare
Imports Xunit

Public Class TeacherProgramTests

    Private Const AdminKey As String = "Software\SolbeLio\CommTeaching\2.0\Security\MainUser"

    ''' <summary>
    ''' Answers the windows the program opens, in the order given: each answer waits for a shown window of
    ''' its type and runs on it (posted, so it may open further windows). Titles lists the windows answered.
    ''' </summary>
    Private Class Answers
        Private ReadOnly Pending As New Queue(Of KeyValuePair(Of String, Action(Of Form)))
        Private Busy As Boolean, Idle As Integer
        Public ReadOnly Titles As New List(Of String)
        Private WithEvents Clock As New Timer With {.Interval = 50, .Enabled = True}

        Public Function Add(ByVal TypeName As String, ByVal Answer As Action(Of Form)) As Answers
            Pending.Enqueue(New KeyValuePair(Of String, Action(Of Form))(TypeName, Answer))
            Return Me
        End Function

        Public Function Box(ByVal Result As DialogResult) As Answers
            Return Add("MessageBoxForm", Sub(F) F.DialogResult = Result)
        End Function

        Public Function User(ByVal Name As String, ByVal Password As String) As Answers
            Return Add("UserInfo", Sub(F)
                                       CType(F, UserInfo).txtUserName.Text = Name
                                       CType(F, UserInfo).txtPassword.Text = Password
                                       F.DialogResult = DialogResult.OK
                                   End Sub)
        End Function

        ''' <summary>Stops answering; every answer must have been used.</summary>
        Public Sub Done()
            Clock.Stop()
            Assert.Empty(Pending)
        End Sub

        Private Sub Clock_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Clock.Tick
            If Busy Then Return
            Idle += 1
            For Each F As Form In Application.OpenForms.Cast(Of Form).ToArray
                If Not F.Visible OrElse F.GetType Is GetType(Form) Then Continue For
                If Pending.Count > 0 AndAlso F.GetType.Name = Pending.Peek.Key Then
                    Dim Answer As Action(Of Form) = Pending.Dequeue.Value
                    Titles.Add(F.Text)
                    Busy = True
                    Idle = 0
                    F.BeginInvoke(New MethodInvoker(Sub()
                                                        Busy = False
                                                        Answer(F)
                                                    End Sub))
                    Return
                ElseIf F.Modal AndAlso Idle > 100 Then
                    ' A window nobody expected is closed after 5 s, so the test fails instead of waiting.
                    Titles.Add("Unerwartet: " & F.Text)
                    Idle = 0
                    F.DialogResult = DialogResult.Cancel
                    Return
                End If
            Next
        End Sub
    End Class

    ''' <summary>Runs Body on a thread of its own inside a message loop, as the program runs its windows.</summary>
    Private Shared Sub InMessageLoop(ByVal Body As Action)
        Dim Failure As Exception = Nothing
        Dim Worker As New Threading.Thread(Sub()
                                               Dim Host As New Form With {.ShowInTaskbar = False}
                                               ' Posted, so Body runs inside the loop, a program's own one as MasterLauncher.main runs it (under Mono Application.MessageLoop is False in Shown).
                                               AddHandler Host.Shown, Sub() Host.BeginInvoke(New MethodInvoker(Sub()
                                                                                                                   Try
                                                                                                                       Body()
                                                                                                                   Catch ex As Exception
                                                                                                                       Failure = ex
                                                                                                                   End Try
                                                                                                                   Host.Close()
                                                                                                               End Sub))
                                               Application.Run(Host)
                                           End Sub)
        Worker.SetApartmentState(Threading.ApartmentState.STA)
        Worker.IsBackground = True
        Worker.Start()
        If Not Worker.Join(120000) Then Throw New TimeoutException("A window of the program waits for an answer.")
        If Failure IsNot Nothing Then Throw New Exception(Failure.ToString, Failure)
    End Sub

    ''' <summary>A logged-on main window for a new user Name/"geheim" whose files lie in a temporary folder.</summary>
    Private Shared Function StartMain(ByVal Dir As String, ByVal Name As String) As MasterMain
        MasterLauncher.CreateUser(Dir, Name, "geheim")
        Dim Main As New MasterMain
        Main.StartSoftware(Dir & Name & MasterLauncher.CTExt, Dir & "CommTech.ctg", Name)
        Return Main
    End Function

    Private Shared Function TempDir() As String
        Dim Dir As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N")) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(Dir)
        Return Dir
    End Function

    Private Shared Sub SetAdmin(ByVal Name As String, ByVal Password As String)
        Dim Key As RegistryKey = Registry.CurrentUser.CreateSubKey(AdminKey)
        If Name Is Nothing Then
            Key.DeleteValue("UserName", False)
            Key.DeleteValue("UserPassword", False)
        Else
            Key.SetValue("UserName", SolbeLio.CommTeaching.Data.Encryption.EncypherStringToBytes(Name))
            Key.SetValue("UserPassword", SolbeLio.CommTeaching.Data.Encryption.EncypherStringToBytes(Password))
        End If
        Key.Close()
    End Sub

    <Runtime.InteropServices.DllImport("libX11")> Private Shared Function XOpenDisplay(ByVal Name As IntPtr) As IntPtr
    End Function
    <Runtime.InteropServices.DllImport("libX11")> Private Shared Function XCloseDisplay(ByVal Display As IntPtr) As Integer
    End Function
    <Runtime.InteropServices.DllImport("libX11")> Private Shared Function XSetInputFocus(ByVal Display As IntPtr, ByVal Window As IntPtr, ByVal RevertTo As Integer, ByVal Time As IntPtr) As Integer
    End Function
    <Runtime.InteropServices.DllImport("libX11")> Private Shared Function XKeysymToKeycode(ByVal Display As IntPtr, ByVal Keysym As IntPtr) As Byte
    End Function
    <Runtime.InteropServices.DllImport("libX11")> Private Shared Function XSendEvent(ByVal Display As IntPtr, ByVal Window As IntPtr, ByVal Propagate As Boolean, ByVal Mask As IntPtr, ByVal XEvent As Long()) As Integer
    End Function

    ''' <summary>As a window manager does: X gives Window the keyboard, and it becomes the active window.</summary>
    Private Shared Sub Activate(ByVal Window As Form)
        Dim Display As IntPtr = XOpenDisplay(IntPtr.Zero)
        XSetInputFocus(Display, Window.Handle, 1, IntPtr.Zero)
        XCloseDisplay(Display)
        Assert.True(Until(Function() Form.ActiveForm Is Window), "Das Fenster wird nicht aktiv.")
    End Sub

    ''' <summary>
    ''' The user presses the key (an X keysym) in Window, with Ctrl held when asked: X key events, which
    ''' Mono hands to the control with its keyboard focus.
    ''' </summary>
    Private Shared Sub PressKey(ByVal Window As Form, ByVal Keysym As Integer, Optional ByVal Ctrl As Boolean = False)
        Dim Display As IntPtr = XOpenDisplay(IntPtr.Zero)
        ' XKeyEvent as longs: type, serial, send_event, display, window, ..., state (low half) and keycode (high half), same_screen.
        Dim Send = Sub(Type As Integer, Sym As Integer, State As Integer)
                       Dim E(23) As Long
                       E(0) = Type : E(3) = Display.ToInt64 : E(4) = Window.Handle.ToInt64 : E(11) = 1
                       E(10) = State Or (CLng(XKeysymToKeycode(Display, New IntPtr(Sym))) << 32)
                       XSendEvent(Display, Window.Handle, False, New IntPtr(If(Type = 2, 1, 2)), E)
                   End Sub
        If Ctrl Then Send(2, &HFFE3, 0)
        Send(2, Keysym, If(Ctrl, 4, 0))
        Send(3, Keysym, If(Ctrl, 4, 0))
        If Ctrl Then Send(3, &HFFE3, 4)
        XCloseDisplay(Display)
    End Sub

    ''' <summary>Lets the message loop run until Check holds, for at most Seconds.</summary>
    Private Shared Function Until(ByVal Check As Func(Of Boolean), Optional ByVal Seconds As Double = 10) As Boolean
        Dim Limit As Date = Now.AddSeconds(Seconds)
        Do Until Check()
            If Now > Limit Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function

    <Fact>
    Public Sub LogonWindowCreatesUsersSignsInAndComesBackAtLogoff()
        Dim Name As String = "Lehrer" & Guid.NewGuid.ToString("N").Substring(0, 6)
        Dim Root As String = New FileInfo(GetType(MasterLogon).Assembly.Location).DirectoryName & "\"
        SetAdmin("chef", "pw1")
        Try
            InMessageLoop(Sub()
                              MasterLauncher.ShowLogonScreen()
                              Dim Logon As MasterLogon = Application.OpenForms.OfType(Of MasterLogon).Single
                              Dim Anmelden As Button = CType(Logon.DialogControl1.Controls.Find("cmdOK", True)(0), Button)
                              Logon.txtUserName.Text = Name
                              Logon.txtPassword.Text = "geheim"

                              ' "Neuer Benutzer...": a wrong administrator is told so, the right one creates the user.
                              Dim A As Answers = New Answers().User("chef", "falsch").Box(DialogResult.OK)
                              Logon.Button1.PerformClick()
                              Assert.False(MasterLauncher.CheckIfExists(Root, Name))
                              A.User("chef", "pw1").Box(DialogResult.No)
                              Logon.Button1.PerformClick()
                              Assert.True(MasterLauncher.CheckIfExists(Root, Name))

                              ' Anmelden: an empty name and a wrong password are refused, the right password logs on.
                              A.Box(DialogResult.OK).Box(DialogResult.OK)
                              Logon.txtUserName.Text = ""
                              Anmelden.PerformClick()
                              Logon.txtUserName.Text = Name
                              Logon.txtPassword.Text = "Geheim"
                              Anmelden.PerformClick()
                              Assert.Null(MasterLauncher.MyMaster)
                              Logon.txtPassword.Text = "geheim"
                              Anmelden.PerformClick()
                              Dim Main As MasterMain = MasterLauncher.MyMaster
                              Assert.True(Main.Visible)
                              Assert.False(Logon.Visible)
                              Assert.EndsWith("[Angemeldet als: " & Name & "]", Main.Text)
                              Assert.NotNull(Main.PluginInterFace.GetPlugin(Main.Roomview.Name))
                              Assert.NotNull(Main.PluginInterFace.GetPlugin(Main.CommandList.Name))
                              Assert.NotNull(Main.PluginInterFace.GetPlugin(Main.Logging.Name))

                              ' F8 as the window opens: the event log docks at the bottom and is saved with the layout.
                              Main.Logging.EditMnu.OnClick(EventArgs.Empty)
                              ' Datei > Abmelden: the user file is saved on request and the logon window is back.
                              A.Box(DialogResult.Yes)
                              Main.LogoffMenu.OnClick(EventArgs.Empty)
                              Assert.Null(MasterLauncher.MyMaster)
                              Assert.Null(Main.PluginInterFace)
                              Assert.True(Logon.Visible)
                              Dim Saved As New Config
                              Assert.True(Saved.LoadFromFile(Root & Name & MasterLauncher.CTExt))
                              Assert.NotNull(Saved.GetConfigPart(SoftPlugin.DefaultName, "Docking"))

                              ' Anmelden again: the log is back across the window, above it the room view's strip Grafische Ansicht | Listenansicht, also with the log hidden.
                              Logon.txtUserName.Text = Name
                              Logon.txtPassword.Text = "geheim"
                              Anmelden.PerformClick()
                              Main = MasterLauncher.MyMaster
                              Main.Bounds = New Drawing.Rectangle(0, 0, 1280, 1000)
                              Dim Zone As Control = Main.Logging.FrmFehler.DockContent.ParentWindowContent.ParentZone
                              Dim Strip As Control = Main.Controls.Find("tcMain", True)(0)
                              For Each Shown As Boolean In {True, False}
                                  If Not Shown Then Main.Logging.EditMnu.OnClick(EventArgs.Empty)
                                  Until(Function() False, 1)
                                  If Shown Then Assert.Equal(Zone.Parent.ClientSize.Width, Zone.Width)
                                  For Each View As String In {"pnlGraphical", "pnlList"}
                                      Dim Panel As Control = Main.Controls.Find(View, True)(0)
                                      Assert.True(Panel.Bottom <= Strip.Top AndAlso Strip.Top < Strip.Parent.ClientSize.Height, View & " deckt die Leiste: " & Panel.Bounds.ToString & " " & Strip.Bounds.ToString)
                                  Next
                              Next
                              MasterLauncher.StopSoft(True)
                              A.Done()
                              Logon.Hide()
                              Assert.Equal({"Passwortabfrage", "Falsches Passwort oder falscher Benutzername", "Passwortabfrage", "Jetzt anmelden?",
                                            "Kein Benutzername eingegeben", "Falsches Passwort oder falscher Benutzername", "Sichern?"}, A.Titles)
                          End Sub)
        Finally
            SetAdmin(Nothing, Nothing)
            MasterLauncher.DeleteUser(Root, Name)
            File.Delete(Root & "CommTech.ctg")
        End Try
    End Sub

    <Fact>
    Public Sub MainWindowChangesThePasswordLocksAndKeepsItsLayout()
        Dim Dir As String = TempDir()
        InMessageLoop(Sub()
                          Dim Main As MasterMain = StartMain(Dir, "Lehrer")
                          Dim A As New Answers

                          ' Datei > Speichern, Extras > Passwort ändern, Speichern: the new password is in the user file.
                          Main.SaveMnu.OnClick(EventArgs.Empty)
                          A.User("Lehrer", "geheim").User("", "neu").Box(DialogResult.OK)
                          Main.ChangePassMnu.OnClick(EventArgs.Empty)
                          Main.SaveMnu.OnClick(EventArgs.Empty)
                          Dim Saved As New Config
                          Saved.LoadFromFile(Dir & "Lehrer.ctc")
                          Assert.Equal("neu", Saved.UserPassword)

                          ' Extras > Software sperren: hidden until the user's current credentials are given.
                          A.User("Lehrer", "geheim").User("Lehrer", "neu")
                          Main.LockSftMnu.OnClick(EventArgs.Empty)
                          Assert.True(Main.Visible)

                          ' ? > Info
                          A.Add("frmAbout", Sub(F) F.DialogResult = DialogResult.OK)
                          Main.InfoMnu.OnClick(EventArgs.Empty)
                          A.Done()
                          Assert.Equal("Info über SolbeLio CommTeaching", A.Titles.Last)
                          Dim Layout As Byte() = Saved.GetConfigPart(SoftPlugin.DefaultName, "Docking")
                          Main.ShutDownSoftware()
                          Main.Dispose()

                          ' The next logon restores the saved layout as it was.
                          Main = New MasterMain
                          Main.StartSoftware(Dir & "Lehrer.ctc", Dir & "CommTech.ctg", "Lehrer")
                          Main.SaveMnu.OnClick(EventArgs.Empty)
                          Assert.Equal(Layout, Main.MyConfig.GetConfigPart(SoftPlugin.DefaultName, "Docking"))
                          Main.ShutDownSoftware()
                          Main.Dispose()
                      End Sub)
    End Sub

    <Fact>
    Public Sub MenuShortcutsWorkAfterInfoThePasswordQueryAndTheOptions()
        Dim Dir As String = TempDir()
        SetAdmin("chef", "pw1")
        Try
            InMessageLoop(Sub()
                              Dim Main As MasterMain = StartMain(Dir, "Lehrer")
                              Activate(Main)
                              ' ? > Info, then Extras > Optionen: the password query and the options; the keyboard is in each dialog when it closes.
                              Dim ClosedWith = Function(Result As DialogResult) New Action(Of Form)(Sub(F)
                                                                                                        F.SelectNextControl(Nothing, True, True, True, True)
                                                                                                        F.DialogResult = Result
                                                                                                    End Sub)
                              ' F10 while Info is open, with the main window active as a pointer-focus window manager makes it, opens nothing.
                              Dim A As Answers = New Answers().Add("frmAbout", Sub(F)
                                                                                   Activate(Main) : PressKey(Main, &HFFC7) : Until(Function() False, 1)
                                                                                   ClosedWith(DialogResult.OK)(F)
                                                                               End Sub).User("chef", "pw1").Add("frmOptions", ClosedWith(DialogResult.Cancel))
                              Main.InfoMnu.OnClick(EventArgs.Empty)
                              Assert.Single(A.Titles)
                              Main.OptionsMenu.OnClick(EventArgs.Empty)

                              ' F8 shows the event log, Strg+S writes the user file, F10 opens the options.
                              PressKey(Main, &HFFC5)
                              Assert.True(Until(Function() Main.Logging.EditMnu.Checked), "F8 zeigt die Ereignisanzeige nicht.")
                              PressKey(Main, Asc("s"), True)
                              Dim Saved As New Config
                              Assert.True(Until(Function() Saved.LoadFromFile(Dir & "Lehrer.ctc") AndAlso Saved.GetConfigPart(SoftPlugin.DefaultName, "Docking") IsNot Nothing), "Strg+S speichert nicht.")
                              A.User("chef", "pw1").Add("frmOptions", ClosedWith(DialogResult.Cancel))
                              PressKey(Main, &HFFC7)
                              Assert.True(Until(Function() A.Titles.Count = 5), "F10 öffnet die Optionen nicht.")
                              A.Done()
                              Main.ShutDownSoftware()
                              Main.Dispose()
                          End Sub)
        Finally
            SetAdmin(Nothing, Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub TaskTreeStaysAboveAusfuehrenAndScrollsWithTheEventLogDocked()
        InMessageLoop(Sub()
                          Dim Main As MasterMain = StartMain(TempDir(), "Lehrer")
                          ' Maximized on a screen of 1280 x 1024.
                          Main.Bounds = New Drawing.Rectangle(0, 0, 1280, 1000)
                          ' The event log docks at the bottom (F8); the task list is hidden and shown again (F7 twice).
                          Main.Logging.EditMnu.OnClick(EventArgs.Empty)
                          Dim Tree As TreeView = CType(Main.Controls.Find("tvCmds", True)(0), TreeView)
                          Dim Exec As Control = Main.Controls.Find("cmdExec", True)(0)
                          ' Mono's tree keeps its scroll bar outside its Controls.
                          Dim Bar As Control = CType(GetType(TreeView).GetField("vbar", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Tree), Control)
                          For Each Shown As Boolean In {True, False, True}
                              If Not Shown Then Main.CommandList.OpenMnu.OnClick(EventArgs.Empty) : Main.CommandList.OpenMnu.OnClick(EventArgs.Empty)
                              Until(Function() False, 1)
                              Assert.True(Tree.Bottom <= Exec.Top, "Ausführen liegt über den letzten Aufgaben: " & Tree.Bounds.ToString & " " & Exec.Bounds.ToString)
                              Assert.True(Bar.Visible AndAlso Bar.Right = Tree.ClientSize.Width AndAlso Bar.Height > Tree.ClientSize.Height \ 2, "Die Aufgaben zeigen keine Bildlaufleiste: " & Bar.Bounds.ToString)
                          Next
                          Main.ShutDownSoftware()
                          Main.Dispose()
                      End Sub)
    End Sub

    <Fact>
    Public Sub EventLogFloatsWhollyOnTheScreenWithItsHeaderAndDocksBack()
        InMessageLoop(Sub()
                          Dim Main As MasterMain = StartMain(TempDir(), "Lehrer")
                          ' Maximized on a screen of 1280 x 1024.
                          Main.Bounds = New Drawing.Rectangle(0, 0, 1280, 1000)
                          ' F8 three times: shown again, the log floats as large as it was docked.
                          For I As Integer = 1 To 3
                              Main.Logging.EditMnu.OnClick(EventArgs.Empty)
                              Until(Function() False, 0.2)
                          Next
                          Dim Log As Plugins.Logging.frmEreignisanzeige = Main.Logging.FrmFehler
                          Dim HeaderShown = Function() As Boolean
                                                Using Shot As New Drawing.Bitmap(1, 1), G As Drawing.Graphics = Drawing.Graphics.FromImage(Shot)
                                                    G.CopyFromScreen(Log.ListView1.PointToScreen(New Drawing.Point(5, 9)), Drawing.Point.Empty, Shot.Size)
                                                    Return Shot.GetPixel(0, 0).ToArgb <> Log.ListView1.BackColor.ToArgb
                                                End Using
                                            End Function
                          ' A double click on the caption floats the log, another docks it back.
                          For Each Floating As Boolean In {True, False}
                              Dim Caption As Control = Log.DockContent.ParentWindowContent.Controls.OfType(Of Panel).Single(Function(C) C.Dock = DockStyle.Top)
                              GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Caption, {EventArgs.Empty})
                              Dim Window As Form = Log.MainForm.FindForm()
                              Assert.Equal(Floating, Window IsNot Main)
                              Assert.True(Screen.PrimaryScreen.WorkingArea.Contains(Window.Bounds), "Das Fenster liegt nicht ganz auf dem Bildschirm: " & Window.Bounds.ToString)
                              Assert.True(Until(HeaderShown), "Die Spaltenköpfe der Ereignisanzeige fehlen.")
                          Next
                          Main.ShutDownSoftware()
                          Main.Dispose()
                      End Sub)
    End Sub

    Public Class ExtraPlugin
        Inherits SolbeLio.CommTeaching.PluginIFace.Plugin
        Public Overrides ReadOnly Property Name() As String
            Get
                Return "ExtraPlugin"
            End Get
        End Property
    End Class

    <Fact>
    Public Sub OptionsSetTheAdministratorThenAskForItAndManageUsersAndPlugins()
        Dim Dir As String = TempDir()
        SetAdmin(Nothing, Nothing)
        Try
            InMessageLoop(Sub()
                              Dim Main As MasterMain = StartMain(Dir, "Lehrer")
                              Main.PluginInterFace.AddPluginByReference(New ExtraPlugin)
                              Dim Root As String = Main.RootDirectory

                              ' Sicherheit: with no administrator yet the options open at once; the password is set.
                              Dim A As Answers = New Answers().Add("frmOptions", Sub(F)
                                                                                   Dim O As frmOptions = F
                                                                                   O.txtUserName.Text = "chef"
                                                                                   O.txtUserPassword.Text = "pw1"
                                                                                   O.Button1.PerformClick()
                                                                                   O.DialogResult = DialogResult.Cancel
                                                                               End Sub).Box(DialogResult.OK)
                              Main.OptionsMenu.OnClick(EventArgs.Empty)
                              ' Now it is asked for: a wrong one is refused.
                              A.User("chef", "falsch").Box(DialogResult.OK)
                              Main.OptionsMenu.OnClick(EventArgs.Empty)

                              ' The right one opens them: Benutzer hinzufügen and entfernen, Plugin entfernen.
                              A.User("chef", "pw1").Add("frmOptions", Sub(F)
                                                                          Dim O As frmOptions = F
                                                                          O.TabControl1.SelectedTab = O.TabPage3
                                                                          O.Button6.PerformClick()
                                                                          Assert.True(MasterLauncher.CheckIfExists(Root, "Kollege"))
                                                                          O.ListBox2.SelectedItem = "Kollege"
                                                                          O.Button5.PerformClick()
                                                                          O.TabControl1.SelectedTab = O.TabPage2
                                                                          O.ListBox1.SelectedItem = O.ListBox1.Items.Cast(Of String).Single(Function(S) S.EndsWith("[ExtraPlugin]"))
                                                                          O.Button3.PerformClick()
                                                                          O.DialogResult = DialogResult.OK
                                                                      End Sub).User("Kollege", "k1").Box(DialogResult.OK).Box(DialogResult.OK)
                              Main.OptionsMenu.OnClick(EventArgs.Empty)
                              A.Done()
                              Assert.False(MasterLauncher.CheckIfExists(Root, "Kollege"))
                              Assert.False(Main.PluginInterFace.ContainsPlugin("ExtraPlugin"))
                              Assert.Equal({"Optionen", "Passwort erfolgreich gesetzt", "Passwortabfrage", "Falscher Benutzername oder falsches Passwort",
                                            "Passwortabfrage", "Optionen", "Neuen Benutzer erstellen", "Benutzer erfolgreich erstellt", "Löschen erfolgreich"}, A.Titles)
                              Main.ShutDownSoftware()
                              Main.Dispose()
                          End Sub)
        Finally
            SetAdmin(Nothing, Nothing)
        End Try
    End Sub

End Class
