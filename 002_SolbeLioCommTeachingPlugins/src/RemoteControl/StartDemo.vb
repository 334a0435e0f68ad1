' Lets the user pick a demonstrating or remotely controlled computer, its viewers and an optional
' controlling computer from the connected machines, then checks the choice and hands it on through
' the StartDemo event. StartDemo_Load and PCadded/PCremoved fill three list boxes from the
' plugin's connections. UpdateUI switches the form between demo mode and remote-control mode from
' the DoDemo checkbox. cmdStart_Click turns the selected list texts back into CommSocket objects
' and flags in public fields, which handlers of StartDemo read after the event is raised.
Imports SolbeLio.CommTeaching.Docking
Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking
Namespace RemoteControl
Friend NotInheritable Class StartDemo

    ''' <summary>
    ''' Adds a newly seen computer to all three lists, skipping any list that already holds the name
    ''' so repeated notices cause no duplicates. Unlike StartDemo_Load, there is no logged-on check
    ''' here, so the computer also becomes a possible viewer and controller.
    ''' </summary>
    Public Sub PCadded(ByVal Name As String)
        If Me.DemoChildren.Items.Contains(name) = False Then Me.DemoChildren.Items.Add(name)
        If Me.DemoMaster.Items.Contains(name) = False Then Me.DemoMaster.Items.Add(name)
        If Me.RemoteControl.Items.Contains(name) = False Then Me.RemoteControl.Items.Add(name)
    End Sub

    ''' <summary>
    ''' Removes the name from every list that holds it; names absent from a list are ignored.
    ''' </summary>
    Public Sub PCremoved(ByVal Name As String)
        If Me.DemoChildren.Items.Contains(name) Then Me.DemoChildren.Items.Remove(name)
        If Me.DemoMaster.Items.Contains(name) Then Me.DemoMaster.Items.Remove(name)
        If Me.RemoteControl.Items.Contains(name) Then Me.RemoteControl.Items.Remove(name)
    End Sub

    ''' <summary>
    ''' Copies the three demo options into the advanced dialog and copies them back only when the
    ''' user confirms with OK, so Cancel keeps the current values.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdErweitert.Click
        Dim XStartDemoEx As New StartDemoEx
        XStartDemoEx.DemoimVollbildmodusstarten = Me.DemoimVollbildmodusstarten
        XStartDemoEx.DieDemonehmerDürfenAusDerDemoAussteigen = Me.DieDemonehmerDürfenAusDerDemoAussteigen
        XStartDemoEx.DieDemonehmerDürfenInDenVollbild_OderFenstermodusWechseln = Me.DieDemonehmerDürfenInDenVollbild_OderFenstermodusWechseln
        XStartDemoEx.LoadValues()
        If XStartDemoEx.ShowDialog = DialogResult.OK Then
            'muss Wert neu eingelesen werden:
            Me.DemoimVollbildmodusstarten = XStartDemoEx.DemoimVollbildmodusstarten
            Me.DieDemonehmerDürfenAusDerDemoAussteigen = XStartDemoEx.DieDemonehmerDürfenAusDerDemoAussteigen
            Me.DieDemonehmerDürfenInDenVollbild_OderFenstermodusWechseln = XStartDemoEx.DieDemonehmerDürfenInDenVollbild_OderFenstermodusWechseln

        End If


    End Sub

    ''' <summary>
    ''' Rebuilds all lists from scratch, with the local computer first in each. Every connection may
    ''' demonstrate, but only connections with a logged-on user may watch or control; the others are
    ''' gathered, separated by ";", into one warning.
    ''' </summary>
    Sub StartDemo_Load()
        Me.DemoChildren.Items.Clear()
        Me.DemoMaster.Items.Clear()
        Me.RemoteControl.Items.Clear()
        DemoChildren.Items.Add(LocalPCText)
        DemoMaster.Items.Add(LocalPCText)
        Me.RemoteControl.Items.Add(LocalPCText)
        Dim strErrors As String
        For Each cls As CommSocket In MyConnection.BasePlug.Connections
            Dim PCString As String = cls.OwnKey
            DemoMaster.Items.Add(PCString)
            If MyConnection.BasePlug.ComputerLoggedOn(cls) = False Then
                'keine Zuschauer, weil kein Benutzer angemeldet war
                strErrors &= cls.OwnKey & ";"
            Else
                DemoChildren.Items.Add(PCString)
                Me.RemoteControl.Items.Add(PCString)
            End If

        Next

        If strErrors <> "" Then
            MsgBox("Die folgenden Computer wurden nicht zur Liste der möglichen Zuschauer hinzugefügt, weil kein Benutzer auf ihnen angemeldet war: " & strErrors, MsgBoxStyle.Exclamation, "Nicht alle Computer in Liste")
        End If
        ' MultiExtended lets several viewers be selected with Shift and Ctrl.
        Me.DemoChildren.SelectionMode = SelectionMode.MultiExtended

    End Sub
    ''' <summary>
    ''' The connection is stored before InitializeComponent, so the plugin is already set when the
    ''' controls are created.
    ''' </summary>
    Sub New(ByVal Connection As RemoteControlPlugin)
        MyBase.New()
        Me.MyConnection = Connection

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie jeglichen Initialisierungscode nach dem InitializeComponent()-Aufruf hinzu.

    End Sub
    Dim MyConnection As RemoteControlPlugin

    Public Sub Reset()
        UpdateUI()
    End Sub
    Friend Event StartDemo()
    ''' <summary>
    ''' Defaults: start in full screen, viewers may switch between full screen and window, and may
    ''' not leave the demo.
    ''' </summary>
    Friend DemoimVollbildmodusstarten As Boolean = True
    Friend DieDemonehmerDürfenAusDerDemoAussteigen As Boolean
    Friend DieDemonehmerDürfenInDenVollbild_OderFenstermodusWechseln As Boolean = True
    Public DemoUsers As New ArrayList
    Public DemoTeacher As CommSocket
    Public RemoteControlClient As CommSocket
    Public LocalPCIsDemoGeberWasChosen As Boolean
    Public LocalPCIsDemoViewerWasChosen As Boolean
    Public LocalPCIsRemoteControlClientWasChosen As Boolean
    ''' <summary>
    ''' Marks the local machine in the lists; cmdStart_Click checks for this text instead of looking
    ''' up a connection.
    ''' </summary>
    Public Const LocalPCText As String = "(lokaler Computer)"
    Public Const NOPCText As String = "(kein Computer)"
    Public IsStarted As Boolean
    ''' <summary>
    ''' Each failed check resets IsStarted to False, refreshes the UI and leaves, so StartDemo is
    ''' raised only when every check passes.
    ''' </summary>
    Private Sub cmdStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStart.Click

        'check if everything is selected
        Me.IsStarted = True
        UpdateUI()
        ' A fresh list on each attempt keeps viewers from an earlier start from carrying over.
        DemoUsers = New ArrayList

        If Me.DemoMaster.SelectedItem Is Nothing Then
            MsgBox("Bitte wählen Sie einen Computer aus, der ferngesteurt werden soll oder eine Demonstration starten soll.", MsgBoxStyle.Exclamation, "Kein Computer gewählt")
            Me.IsStarted = False
            UpdateUI()
            Exit Sub
        End If
        If DemoChildren.SelectedItems.Contains(DemoMaster.SelectedItem) Then
            MsgBox("Sie haben denselben Computer als Zuschauer und Demonstrator gewählt. Bitte wählen Sie unterschiedliche Computer aus.", MsgBoxStyle.Exclamation, "Ungültige Auswahl")
            Me.IsStarted = False
            UpdateUI()
            Exit Sub
        End If
        ' AndAlso binds tighter than Or, so the second part means no viewer while RemoteControl is
        ' disabled. UpdateUI disables it in demo mode, so a demo needs at least one viewer while
        ' viewers are optional for remote control.
        If DemoMaster.SelectedIndex = -1 Or DemoChildren.SelectedItems.Count = 0 AndAlso Not RemoteControl.Enabled Then
            MsgBox("Bitte treffen Sie eine gültige Auswahl!", MsgBoxStyle.Exclamation, "Ungültige Auswahl")
            Me.IsStarted = False
            UpdateUI()
            Exit Sub
        End If

        ' Applies only in remote-control mode with a controller chosen; demonstrator and
        ' controller must differ.
        If Me.RemoteControl.SelectedItem IsNot Nothing AndAlso Me.RemoteControl.Enabled AndAlso Me.DoDemo.Checked = False Then
            If Me.DemoMaster.SelectedItem.ToString = Me.RemoteControl.SelectedItem.ToString Then
                'Fernsteuerung und Demo am selben Computer
                MsgBox("Der fernzusteuernde Computer und der fernsteuernde Computer dürfen nicht dieselben Computer sein.", MsgBoxStyle.Critical, "Falsche Auswahl")
                Me.IsStarted = False
                UpdateUI()
                Exit Sub

            End If

        End If

        Me.IsStarted = True
        UpdateUI()


        ' The flags are cleared first so values from an earlier start do not remain.
        Me.LocalPCIsDemoViewerWasChosen = False
        Me.LocalPCIsDemoGeberWasChosen = False
        Me.LocalPCIsRemoteControlClientWasChosen = False
        For Each str As String In DemoChildren.SelectedItems
            ' Remote viewers are looked up in Connections by the same text shown in the list; the
            ' local entry only sets a flag.
            If str <> LocalPCText Then DemoUsers.Add(MyConnection.BasePlug.Connections.Item(str))
            If str = LocalPCText Then Me.LocalPCIsDemoViewerWasChosen = True
        Next
        ' A local demonstrator leaves DemoTeacher as Nothing and is reported through
        ' LocalPCIsDemoGeberWasChosen instead.
        If CStr(DemoMaster.SelectedItem) <> LocalPCText Then
            DemoTeacher = DirectCast(MyConnection.BasePlug.Connections.Item(DemoMaster.SelectedItem.ToString), CommSocket)
        Else
            DemoTeacher = Nothing
            Me.LocalPCIsDemoGeberWasChosen = True
        End If
        ' "(kein Computer)" means no controller. A local controller also counts as a local viewer.
        ' A remote controller is also added to DemoUsers so that it receives the demonstration
        ' too.
        If Me.RemoteControl.SelectedIndex > -1 AndAlso Me.RemoteControl.Enabled AndAlso Me.DoDemo.Checked = False Then
            'RC is selected
            If RemoteControl.SelectedItem.ToString = NOPCText Then
                Me.LocalPCIsRemoteControlClientWasChosen = False
                RemoteControlClient = Nothing

            ElseIf Me.RemoteControl.SelectedItem.ToString = LocalPCText Then
                Me.LocalPCIsRemoteControlClientWasChosen = True
                Me.LocalPCIsDemoViewerWasChosen = True
                RemoteControlClient = Nothing

            Else
                RemoteControlClient = DirectCast(MyConnection.BasePlug.Connections.Item(Me.RemoteControl.SelectedItem.ToString), CommSocket)
                Try
                    DemoUsers.Add(DirectCast(MyConnection.BasePlug.Connections.Item(Me.RemoteControl.SelectedItem.ToString), CommSocket))
                Catch ex As Exception

                End Try
            End If
        Else
            ' Outside remote-control mode, or with nothing selected, no controller is kept.
            RemoteControlClient = Nothing
        End If
        RaiseEvent StartDemo()

    End Sub

    ''' <summary>
    ''' Starts from the base class's docking info and changes it to dock on the left inside the
    ''' current row or column, without opening a new one, and with closing allowed.
    ''' </summary>
    Public Overrides ReadOnly Property DockingInfo() As SolbeLio.CommTeaching.Docking.DockChild.DockInfo
        Get
            Dim XDI As DockInfo = MyBase.DockingInfo
            XDI.Dockposition = System.Windows.Forms.DockStyle.Left
            XDI.AttachInRowOrColumn = True
            XDI.PlaceinNextColumnOrRow = False
            XDI.DisableClose = False
            Return XDI
        End Get
    End Property


    ''' <summary>
    ''' The text frame fills the main form's height less 128 pixels, and in remote-control mode less
    ''' the visible Panel1 as well. With a form height of 700 and a panel height of 100, that gives
    ''' 572 in demo mode and 472 in remote-control mode.
    ''' </summary>
    Public Sub UpdateUI()

        If Me.DoDemo.Checked Then
            'M oDe = also Demo mode is enabled
            Me.TextBoxCommFrame1.Height = MainForm.Height - 120 - 8
            Label1.Text = "Vorführender Computer:"
            Label2.Text = "Zuschauer:"
            DemoMaster.Enabled = True
            DemoChildren.Enabled = True
            Label3.Enabled = False
            RemoteControl.Enabled = False
            Me.Panel1.Visible = False
        Else
            Me.TextBoxCommFrame1.Height = MainForm.Height - 120 - Me.Panel1.Height - 8
            Me.Panel1.Visible = True
            Label1.Text = "Fernzusteuernder Computer:"
            Label2.Text = "Weitere Zuschauer (optional):"
            Me.DemoMaster.Enabled = True
            Me.DemoChildren.Enabled = True
            Me.Label3.Enabled = True
            Me.RemoteControl.Enabled = True


        End If
        ' Both buttons are enabled again after any mode change.
        Me.cmdStart.Enabled = True
        Me.cmdErweitert.Enabled = True
    End Sub

    Private Sub TabControl1_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        UpdateUI()

    End Sub

    Private Sub DoDemo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DoDemo.CheckedChanged
        UpdateUI()
    End Sub

    Private Sub DoRC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DoRC.CheckedChanged
        UpdateUI()

    End Sub

    ''' <summary>
    ''' Shows the help page for this form through the help plugin, or a notice if that plugin is not
    ''' loaded.
    ''' </summary>
    Private Sub HelpControl1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpControl1.Click
        If MyConnection.HelpPlug Is Nothing Then
            MsgBox("Die Hilfe ist nicht verfügbar, bitte wenden Sie sich an Ihren Administrator oder fügen Sie das Hilfe- Plugin mit dem Pluginmanager unter ""Extras"", ""Optionen..."" unter ""Plugins"" ein.", MsgBoxStyle.Critical, "Hilfe nicht verfügbar")
        Else
            MyConnection.HelpPlug.ShowContent(MyConnection.RCPStartDemo)
        End If
    End Sub
End Class
End Namespace
