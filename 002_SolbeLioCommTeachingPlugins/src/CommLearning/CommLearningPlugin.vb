Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking
Imports SolbeLio.CommTeaching.Extensions
Imports SolbeLio.CommTeaching.GUIExtensions
Imports SolbeLio.CommTeaching.Plugins.CommBase
Imports SolbeLio.CommTeaching.Plugins.CommGroup.CommGroupPlugin
Imports SolbeLio.CommTeaching.Plugins.CommLearning.ExamWriter
Imports SolbeLio.CommTeaching.Plugins.CommLearning.FAQCenter
Imports SolbeLio.CommTeaching.Plugins.CommLearning.GUI
Imports SolbeLio.CommTeaching.Plugins.CommLearning.Student
Imports SolbeLio.CommTeaching.Plugins.CommLearning.Stats
Imports SolbeLio.CommTeaching.Plugins.CommLearning
Imports SolbeLio.CommTeaching.Plugins.Help
Imports SolbeLio.CommTeaching.Plugins.Logging
Imports SolbeLio.CommTeaching.PluginIFace
Imports SolbeLio.CommTeaching.Plugins.SoftWare
Imports SolbeLio.CommTeaching.Plugins.CommandList
Imports SolbeLio.CommTeaching.Plugins.Roomview

Imports SolbeLio.CommTeaching.Plugins.CommGroup
Imports SolbeLio.CommTeaching.Plugins.CommGroup.CommGroupPlugin.Group
Imports System.IO
Imports SolbeLio.CommTeaching.Plugins.Chat2
Imports SolbeLio.CommTeaching.Plugins.RemoteControl
Imports System.Text.RegularExpressions

Namespace CommLearning

    ''' <summary>
    ''' Runs the e-learning, exam and problem-centre features on both ends of a classroom link.
    ''' OnInsert splits on SoftPlugin.IsAdminSoftware: the teacher side registers commands, a
    ''' Roomview panel and two socket lists, and the student side restores its cached unit tree.
    ''' Everything received enters through ItemArrival, dispatched on Command.CommandCode or
    ''' CommData.ExtraInfo. A lesson starts through a chain of replies: StartUnit data makes the
    ''' student answer UpdateStats and MissingUnits, and the teacher answers UnitData built by
    ''' GetUnitBuffer. The student then writes .cl files under CLRoot, starts StudentCentral and
    ''' answers ItsStarted. Exams follow WriteExam, ExamStarted, ExamResult and ExamStopped, and
    ''' problem-centre edits end in a CurView broadcast.
    ''' </summary>
    Public NotInheritable Class CommLearningPlugin
        Inherits CommBase.PluginPrototypes.CommPluginPrototype

        'Events
        Public Event ExamStarted(ByVal Computer As CommSocket)
        ''' <summary>
        ''' Raised from the GetCurUnitReply branch with the reported unit string and the sender's
        ''' OwnKey; the string is empty when that computer had no lesson running.
        ''' </summary>
        Public Event CurUnitForPCChanged(ByVal CurUnit As String, ByVal PC As String)
        ''' <summary>
        ''' Raised when a listed computer reports ExamStopped, and also when CommGroup_RemoteLogoff
        ''' drops a computer that was still writing an exam.
        ''' </summary>
        Public Event ExamStopped(ByVal Computer As CommSocket)
        ''' <summary>
        ''' Raised only the first time ItsStarted arrives from a computer; later ItsStarted messages
        ''' from the same OwnKey just replace the stored socket.
        ''' </summary>
        Public Event ElearningStarted(ByVal Computer As CommSocket)
        ''' <summary>
        ''' Raised from the ElearningStopped branch and from CommGroup_RemoteLogoff, in both cases
        ''' after the computer has been taken out of ComputersWithELearningStarted.
        ''' </summary>
        Public Event ElearningStopped(ByVal Computer As CommSocket)

        ''' <summary>
        ''' All CommandListPlugin.Command fields are created only in the teacher branch of OnInsert;
        ''' on a student they stay Nothing, so no WithEvents handler for them is hooked there.
        ''' </summary>
        Friend WithEvents NachbereitenCommand As CommandListPlugin.Command
        Friend WithEvents ResultsCommand As CommandListPlugin.Command
        ''' <summary>
        ''' Created anew for each timed exam in StartExamProc with a 15-second period; every tick
        ''' takes 0.25 minutes off SessionTime.
        ''' </summary>
        Private WithEvents ExamTimer As Timers.Timer
        ''' <summary>
        ''' Both reset tasks are created and added to CommGroup only on the teacher side when that
        ''' plugin arrives, and removed again in OnOtherPluginBeforeRemove.
        ''' </summary>
        Private WithEvents GroupStatReset As CommGroupTask
        Private WithEvents MemberStatReset As CommGroupTask
        Private WithEvents FAQCenterCommand As CommandListPlugin.Command
        ''' <summary>
        ''' Tray icon shown while an exam runs; each timer tick writes the remaining minutes into
        ''' its text, and clicking it opens the hand-in window.
        ''' </summary>
        Private WithEvents ExamNotify As NotifyIcon
        Friend WithEvents ExamWriterCommand As CommandListPlugin.Command
        ''' <summary>
        ''' Supplies TeacherIsAvailable and the Teacher endpoint that every student-side report is
        ''' sent to, and raises TeacherAvailable when that changes.
        ''' </summary>
        Friend WithEvents BasePlugin As BasePlugin
        Friend WithEvents Roomview As RoomviewPlugin
        Friend WithEvents StopExamCommand As CommandListPlugin.Command
        ''' <summary>
        ''' Created lazily by the three e-learning commands, or in OnInsert when saved RestoreData
        ''' exists; many branches check it for Nothing before forwarding network events to it.
        ''' </summary>
        Private WithEvents MainForm As CommLearningMain
        Friend WithEvents SoftPlugin As SoftPlugin
        Friend WithEvents VorbereitenCommand As CommandListPlugin.Command
        Friend WithEvents StopCommand As CommandListPlugin.Command

        'Commands

        Friend WithEvents DurchfuehrenCommand As CommandListPlugin.Command

        'Plugin-Dependencies:
        Friend WithEvents CommGroup As CommGroupPlugin
        ''' <summary>
        ''' Looked up only on the teacher side; OnBeforeRemove removes every command from it and
        ''' then clears the reference.
        ''' </summary>
        Friend CommandList As CommandListPlugin
        Friend Logging As LoggingPlugin

        'Local Variables
        Private _LocConf As Extensions.Config.Config

        ''' <summary>
        ''' Creates the Player on first read, so callers get an instance even before any lesson has
        ''' started; the setter can replace it, after which the next read creates a new one if it
        ''' was set to Nothing.
        ''' </summary>
        Friend Property StudentCentral() As Player
            Get
                If _StudentCentral Is Nothing Then
                    _StudentCentral = New Player(Me)
                End If
                Return _StudentCentral
            End Get
            Set(ByVal value As Player)
                Me._StudentCentral = value
            End Set
        End Property
        ''' <summary>
        ''' Same lazy pattern as StudentCentral: the protocol exists from first use, is serialized
        ''' into UpdateProtocol replies and is restored from ProtCache at each StartUnit.
        ''' </summary>
        Friend Property StudentProtocol() As Protocol
            Get
                If _StudentProtocol Is Nothing Then
                    _StudentProtocol = New Protocol
                End If
                Return _StudentProtocol
            End Get
            Set(ByVal value As Protocol)
                Me._StudentProtocol = value
            End Set
        End Property

        Private _StudentCentral As Player
        Private _StudentProtocol As Protocol
        ''' <summary>
        ''' Screen registered with Roomview; ItsStarted applies it to a computer's tile and
        ''' ElearningStopped puts back Roomview.DefaultScreen.
        ''' </summary>
        Private MyPanel As CommLearningPanel

        ''' <summary>
        ''' Folder for received exam results, read in OnInsert from the ExamPath config entry as
        ''' UTF-16 text and written back in SoftPlugin_BeforeConfigSave; when empty, ExamResult
        ''' writes under Environment.CurrentDirectory.
        ''' </summary>
        Friend ExamWriterPath As String

        Private ExamForm As ExamWriter.ExamWriter
        Friend ResultsForm As ExamWriter.ResultsForm

        Private FAQCenterForm As FAQCenter.FAQCenter
        ''' <summary>
        ''' Student-side problem list; CurView replies rebuild it, and the Couldnt* branches use its
        ''' MainForm to run their message boxes on that form's thread.
        ''' </summary>
        Private StudentFAQCenterForm As FAQCenter.StudentFAQCenter

        ''' <summary>
        ''' Student's unit tree, three levels deep; the third level carries Unit objects whose
        ''' DataBaseDirectory Guid names a .cl file under CLRoot\CommLearning. Stored as UnitCache
        ''' in the global config and restored in OnInsert.
        ''' </summary>
        Private LocalUnits As ListItem
        ''' <summary>
        ''' Serialized statistics carried between lessons: filled from the member's ExtraData at
        ''' logon and again at every stop, then merged into the incoming tree by the next StartUnit.
        ''' </summary>
        Private StatCache As Byte()
        ''' <summary>
        ''' Serialized protocol read from the member's ExtraData at logon; restored into
        ''' StudentProtocol at each StartUnit.
        ''' </summary>
        Private ProtCache As Byte()
        Private StatCacheIsForMember As String
        Private StatCacheUsed As Boolean
        ''' <summary>
        ''' These three flags are set from the first three '/'-separated parameters after the
        ''' StartUnit prefix.
        ''' </summary>
        Friend CurrentUnitsChosable As Boolean
        Friend CurrentUserShouldntLeaveCL As Boolean
        Friend CurrentUserShouldntShutdownCL As Boolean
        ''' <summary>
        ''' True when the StartUnit message has exactly four '/'-fields, or a fifth field that
        ''' parses to a non-zero integer.
        ''' </summary>
        Friend CurrentHasFAQ As Boolean

        ''' <summary>
        ''' Teacher-side lists keyed by the computer's OwnKey with its CommSocket as value; created
        ''' in OnInsert, or lazily by the handlers that receive reports, and cleared in
        ''' OnBeforeRemove.
        ''' </summary>
        Private _ComputersWithELearningStarted As CommSocketList
        Private _ComputersWritingExam As CommSocketList
        ''' <summary>
        ''' Set from the WriteExam header: 0 unless the fifth field is True, then the sixth field,
        ''' or 5120 when that field is missing or not an integer.
        ''' </summary>
        Friend CurrentExamSizeLimit As Integer
        ''' <summary>
        ''' Fourth field of the WriteExam header, stored as received.
        ''' </summary>
        Friend CurrentRemoteExamDestination As String

        ''' <summary>
        ''' Keys are SenderSocket.OwnKey values; a key whose value is an empty string belongs to a
        ''' computer that reported no running lesson.
        ''' </summary>
        Friend CurrentUnits As SortedList 'contains unitnames by remoteendpoint
        ''' <summary>
        ''' True from the end of StartExamProc until StopExamProc; read by StopLocalExam and by the
        ''' TeacherAvailable handler to re-announce the exam.
        ''' </summary>
        Private LocalExamStarted As Boolean

        ''' <summary>
        ''' Becomes True only after UnitData has started the player; the StopUnit, GetCurUnit and
        ''' StartUnit branches test it.
        ''' </summary>
        Private StudentElearningStarted As Boolean
        ''' <summary>
        ''' Exam text decoded from the WriteExam buffer with Encoding.Unicode (UTF-16) and handed to
        ''' the Question window.
        ''' </summary>
        Friend CurrentRTF As String
        ''' <summary>
        ''' Remaining exam time in minutes, set from the WriteExam duration and lowered by 0.25 on
        ''' every 15-second tick.
        ''' </summary>
        Private SessionTime As Double
        Private Question As ExamWriter.Question
        ''' <summary>
        ''' Hand-in window, created on demand at the two-minute mark or when the tray icon is
        ''' clicked, and disposed in StopExamProc.
        ''' </summary>
        Private RepForm As ExamWriter.Reply 'transient

        'helpcontents
        Friend HelpPlug As HelpPlugin

        ''' <summary>
        ''' Help pages are built in AddHelp when the help plugin arrives and released in RemoveHelp;
        ''' every ShowHelp handler exits when HelpPlug is Nothing.
        ''' </summary>
        Friend UseExamWriter As HelpContent
        Friend UseProblemCentral As HelpContent

        Friend StartEL As HelpContent
        Friend ViewStats As HelpContent
        Friend PrepareEL As HelpContent

        Private TextEl As HelpContent
        Private AssistantText As HelpContent
        Private FlashEL As HelpContent
        Private PageInfoEL As HelpContent
        Private LinkEL As HelpContent
        Private PictureEL As HelpContent
        Private HTMLEL As HelpContent
        Friend VideoEL As HelpContent
        Friend QuizEL As HelpContent
        ''' <summary>
        ''' Registered with and removed from the help plugin as one collection, so AddHelp and
        ''' RemoveHelp must see the same instance.
        ''' </summary>
        Private QuickTasks As QuickTaskCollection

        Public Overrides ReadOnly Property GUIName() As String
            Get
                Return "E-Learning"
            End Get
        End Property
        Public Overrides ReadOnly Property Description() As String
            Get
                Return "Bietet E-Learning- Funktionalitäten, enthält die Problemzentrale und ermöglicht das Schreiben von Tests"
            End Get
        End Property

        ''' <summary>
        ''' Follows the same edition check as the constructor, so the plugin is only reloaded in the
        ''' CommTeaching edition.
        ''' </summary>
        Public Overrides ReadOnly Property ReloadOnNextStartup() As Boolean
            Get
                Return Localization.IsCommTeaching
            End Get
        End Property
        ''' <summary>
        ''' Used as Name, as the key in every config entry this class reads or writes, and as the
        ''' plugin name in each Command and CommData it sends, so both sides must agree on it.
        ''' </summary>
        Public Shared ReadOnly Property DefaultName() As String
            Get
                Return "SolbeLio.CommTeaching.Plugins.CommLearning.CommLearningPlugin"
            End Get
        End Property
        Public Overrides ReadOnly Property Name() As String
            Get
                Return DefaultName
            End Get
        End Property
        ''' <summary>
        ''' Loads once and caches. CommLearning.ctl wins if present, otherwise CommLearning.ctg is
        ''' loaded, otherwise an empty .ctl is written. LastLoadedPath is then always the .ctl path,
        ''' so a first run with only a .ctg saves to .ctl, and that file is preferred afterwards.
        ''' </summary>
        Private ReadOnly Property CommLearningConfig() As Extensions.Config.Config
            Get
                If _LocConf Is Nothing Then
                    _LocConf = New Extensions.Config.Config
                    Dim LocPath As String = CLRoot
                    If Not LocPath.EndsWith("\") Then
                        LocPath &= "\"
                    End If
                    If Not IO.File.Exists(LocPath & "CommLearning.ctl") Then
                        If Not IO.File.Exists(LocPath & "CommLearning.ctg") Then
                            _LocConf.SaveToFile(LocPath & "CommLearning.ctl", True)
                        Else
                            _LocConf.LoadFromFile(LocPath & "CommLearning.ctg", True)
                        End If
                    Else
                        _LocConf.LoadFromFile(LocPath & "CommLearning.ctl", True)
                    End If
                    _LocConf.LastLoadedPath = LocPath & "CommLearning.ctl"
                End If
                Return _LocConf
            End Get
        End Property

        ''' <summary>
        ''' Construction fails with a plain Exception outside the CommTeaching edition; the
        ''' overrides below repeat the same check and return early.
        ''' </summary>
        Public Sub New()
            If Not Localization.IsCommTeaching Then
                Throw New Exception
            End If
        End Sub

        ''' <summary>
        ''' Inserts the plugin
        ''' </summary>
        Public Overrides Sub OnInsert()
            ' Nothing is wired up outside the CommTeaching edition. SoftPlugin, BasePlugin and
            ' Logging are fetched first because both role branches and later handlers use them.
            If Not Localization.IsCommTeaching Then
                Return
            End If
            Me.SoftPlugin = DirectCast(Me.PluginInterface.GetPlugin(SoftWare.SoftPlugin.DefaultName), SoftWare.SoftPlugin)
            Me.BasePlugin = DirectCast(Me.PluginInterface.GetPlugin(CommBase.BasePlugin.DefaultName), CommBase.BasePlugin)
            Me.Logging = DirectCast(Me.PluginInterface.GetPlugin(LoggingPlugin.DefaultName), LoggingPlugin)

            ' Teacher branch: builds the socket lists, the Roomview panel and the commands, then
            ' restores the saved editor tree, exam folder and problem list. The student branch
            ' below only restores its unit cache and creates the student problem list.
            If Me.SoftPlugin.IsAdminSoftware Then
                'lehrer
                Me._ComputersWritingExam = New CommSocketList
                Me._ComputersWithELearningStarted = New CommSocketList
                Me.CommandList = DirectCast(Me.PluginInterface.GetPlugin(CommandListPlugin.DefaultName), CommandListPlugin)
                Me.Roomview = DirectCast(Me.PluginInterface.GetPlugin(RoomviewPlugin.DefaultName), RoomviewPlugin)

                'instanz vom schulungspanel erstellen (rest kommt beim senden)
                Me.MyPanel = New CommLearningPanel(Me)

                'neue befehle für die commandlist deklarieren
                Me.VorbereitenCommand = New CommandListPlugin.Command("Vorbereiten", "E-Learning", "Erstellen Sie Lerninhalte und bereiten Sie diese für den Unterricht vor.", CommandListPlugin.Command.IconTypeConstants.AppIcon, Nothing)
                ' All commands pass Nothing as the last argument; only the two stop commands use
                ' AppIconGray.
                Me.DurchfuehrenCommand = New CommandListPlugin.Command("Durchführen", "E-Learning", "Startet das E-Learning auf den in der Raumansicht markierten Computern.", CommandListPlugin.Command.IconTypeConstants.AppIcon, Nothing)
                Me.NachbereitenCommand = New CommandListPlugin.Command("Nachbereiten", "E-Learning", "Liefert eine detaillierte Statistik sowie weitere Analyse- Tools zur Auswertung der Kursergebnisse.", CommandListPlugin.Command.IconTypeConstants.AppIcon, Nothing)
                Me.StopCommand = New CommandListPlugin.Command("E-Learning stoppen", "E-Learning", "Stoppt das E-Learning auf den in der Raumansicht markierten Computern.", CommandListPlugin.Command.IconTypeConstants.AppIconGray, Nothing)
                Me.FAQCenterCommand = New CommandListPlugin.Command("Problemzentrale", "E-Learning", "Öffnet die Problemzentrale, in der Sie auf alle Probleme, die Schüler Ihnen gemeldet haben, reagieren können.", CommandListPlugin.Command.IconTypeConstants.AppIcon, Nothing)
                Me.ExamWriterCommand = New CommandListPlugin.Command("Test schreiben", "E-Learning", "Ermöglicht Ihnen, Tests schreiben zu lassen und die Ergebnisse automatisch einsammeln zu lassen.", CommandListPlugin.Command.IconTypeConstants.AppIcon, Nothing)
                Me.ResultsCommand = New CommandListPlugin.Command("Resultate einsehen", "E-Learning", "Zeigt Testresultate an und ermöglicht das Öffnen derselben.", CommandListPlugin.Command.IconTypeConstants.AppIcon, Nothing)
                Me.StopExamCommand = New CommandListPlugin.Command("Test stoppen", "E-Learning", "Stoppt laufende Tests auf den in der Raumansicht markierten Computern.", CommandListPlugin.Command.IconTypeConstants.AppIconGray, Nothing)

                'panels bei Roomview registrieren
                Me.Roomview.RegisterComputerScreen(Me.MyPanel)

                'befehle in die commandlist einfügen
                Me.CommandList.AddCommand(Me.VorbereitenCommand)
                Me.CommandList.AddCommand(Me.DurchfuehrenCommand)
                Me.CommandList.AddCommand(Me.NachbereitenCommand)
                Me.CommandList.AddCommand(Me.FAQCenterCommand)
                Me.CommandList.AddCommand(Me.StopCommand)
                ' Vorbereiten becomes the only related task at startup; RefreshRelatedTaskList
                ' makes the change visible.
                Me.CommandList.AddRelatedTask(Me.VorbereitenCommand)
                Me.CommandList.RefreshRelatedTaskList()

                ' The exam commands are added after the related-task refresh and are not among the
                ' initial related tasks.
                Me.CommandList.AddCommand(Me.ExamWriterCommand)
                Me.CommandList.AddCommand(Me.ResultsCommand)
                Me.CommandList.AddCommand(Me.StopExamCommand)

                'config laden
                Dim RestoreData As Byte()
                ' RestoreData here comes from the separate CommLearning config file, not the main
                ' config; it is the editor tree written by SaveCLConf, and MainForm is only
                ' created when such data exists.
                RestoreData = Me.CommLearningConfig.GetConfigPart(Me.Name, "RestoreData")
                If RestoreData IsNot Nothing Then
                    'daten in mainform laden
                    Me.MainForm = New CommLearningMain(Me)
                    Me.MainForm.LoadBinaryRoot(RestoreData)
                End If


                ' RestoreData is reused: after each LoadFromConfig call the code reads it as the
                ' value stored under that key, here the exam folder as UTF-16 bytes.
                Me.SoftPlugin.LoadFromConfig(RestoreData, Me.Name, "ExamPath")

                If RestoreData IsNot Nothing Then
                    Me.ExamWriterPath = System.Text.Encoding.Unicode.GetString(RestoreData)
                End If

                ' Saved problem list from FAQItems; the teacher's FAQ form is created here if
                ' needed so later AddFAQItem messages find the restored tree.
                Me.SoftPlugin.LoadFromConfig(RestoreData, Me.Name, "FAQItems")
                If RestoreData IsNot Nothing Then
                    If Me.FAQCenterForm Is Nothing Then
                        Me.FAQCenterForm = New FAQCenter.FAQCenter(Me)
                    End If
                    Dim newItem As New ListItem
                    newItem.Restore(RestoreData, New FAQTopic)
                    Dim I As ListItem
                    Dim I2 As ListItem

                    'Update images
                    For Each I In newItem.SubEntries.Values
                        ' First-level entries get images 1 and 0; SetAllTo then sets every deeper
                        ' entry by its Completed flag.
                        I.SelectedImage = 1
                        I.UnSelectedImage = 0

                        For Each I2 In I.SubEntries.Values
                            Me.SetAllTo(I2)


                        Next
                    Next
                    'show root, otherwise one hierarchie level won't be shown
                    Me.FAQCenterForm.FAQList.SetRoot(newItem)
                    ' CheckAllTexts and ExpandAll run after SetRoot so they act on the restored
                    ' items rather than an empty list.
                    Me.FAQCenterForm.CheckAllTexts(Me.FAQCenterForm.FAQList.Items)
                    Me.FAQCenterForm.FAQList.ExpandAll()


                End If

            Else
                'schüler
                'config laden
                Dim tmpLocalCache As Byte()
                ' Student unit cache lives in the global config, unlike the teacher's per-plugin
                ' entries, and is written back in SoftPlugin_BeforeConfigSave.
                Me.SoftPlugin.LoadFromGlobalConfig(tmpLocalCache, Me.Name, "UnitCache")
                If tmpLocalCache IsNot Nothing Then
                    Me.LocalUnits = New ListItem
                    ' Restore is handed an empty Software Unit, as at every other place in this
                    ' class where a unit tree is restored.
                    Me.LocalUnits.Restore(tmpLocalCache, New Unit("", Unit.UnitTypeEnum.Software))
                End If

                'FAQCenterForm
                'to recive items
                Me.StudentFAQCenterForm = New StudentFAQCenter(Me)

            End If

        End Sub
        ''' <summary>
        ''' Nothing on the student side until an ElearningStopped or ItsStarted message creates it.
        ''' </summary>
        Public ReadOnly Property ComputersWithELearningStarted() As CommSocketList
            Get
                Return Me._ComputersWithELearningStarted
            End Get
        End Property
        ''' <summary>
        ''' Nothing on the student side until an ExamStarted or ExamStopped message creates it.
        ''' </summary>
        Public ReadOnly Property ComputersWritingExam() As CommSocketList
            Get
                Return Me._ComputersWritingExam
            End Get
        End Property

        ''' <summary>
        ''' Stops the local player and, if the teacher is reachable, sends statistics, protocol and
        ''' then ElearningStopped, so the data is stored before the teacher drops the computer from
        ''' its list. Afterwards the statistics are cached in StatCache and every unit is unchecked.
        ''' </summary>
        Friend Sub StopElearning()
            If Me.StudentCentral IsNot Nothing Then
                Me.StudentCentral.Stop()
            End If
            Me.StudentElearningStarted = False

            If Me.BasePlugin.TeacherIsAvailable Then


                Dim Buffer As Byte()
                Buffer = Stats.StatCollection.CollectStats(LocalUnits)

                Me.SendSomething(New CommData(Me.Name, Buffer, "UpdateStats", True), Me.BasePlugin.Teacher)

                Buffer = Me.StudentProtocol.Save
                Me.SendSomething(New CommData(Me.Name, Buffer, "UpdateProtocol", True), Me.BasePlugin.Teacher)

                Me.SendSomething(New Command("ElearningStopped", "", Me.Name, False), Me.BasePlugin.Teacher)
            End If

            If Me.LocalUnits IsNot Nothing Then
                'update caches
                Me.StatCache = Stats.StatCollection.CollectStats(LocalUnits)
                ' Checked flags are cleared on every level, so the tree saved as UnitCache carries
                ' no selection from the finished lesson.
                Me.UncheckRecursive(LocalUnits.SubEntries)

            End If
            Me.StudentElearningStarted = False
        End Sub
        Private Delegate Sub StartExamProcDelegate(ByVal Str As String, ByVal Buffer As Byte())
        ''' <summary>
        ''' Parses the WriteExam header split on "~[]~": field 1 says whether the exam is timed, 2
        ''' is the duration in minutes, 3 the destination, 4 and 5 an optional size limit. For
        ''' "WriteExam~[]~True~[]~10~[]~X~[]~True~[]~2048" it starts a 10-minute countdown with
        ''' limit 2048.
        ''' </summary>
        Private Sub StartExamProc(ByVal Str As String, ByVal Buffer As Byte())
            Dim Info() As String = Split(Str, "~[]~")
            Dim HasTime As Boolean = Boolean.Parse(Info(1))

            Me.CurrentExamSizeLimit = 0

            If Info.Length > 4 Then
                If Boolean.Parse(Info(4)) Then
                    Try
                        ' A sixth field that is missing or not an invariant-culture integer falls
                        ' back to 5120 through the catch.
                        Me.CurrentExamSizeLimit = Integer.Parse(Info(5), Globalization.NumberFormatInfo.InvariantInfo)
                    Catch ex As Exception
                        Me.CurrentExamSizeLimit = 5120
                    End Try
                End If
            End If
            Me.CurrentRemoteExamDestination = Info(3)
            Me.CurrentRTF = System.Text.Encoding.Unicode.GetString(Buffer)
            If HasTime Then
                Dim Duration As Double = Double.Parse(Info(2), Globalization.NumberFormatInfo.InvariantInfo)
                Me.ExamTimer = New Timers.Timer
                ' The warnings and the hand-in window at the 2-minute mark are shown from Elapsed:
                ' it runs on this thread (the one with the message loop), not on a pool thread.
                Dim Invoker As New Control
                ' Reading Handle forces the control to create its window handle on this thread;
                ' without a handle the control could not marshal the timer's Elapsed calls through
                ' BeginInvoke.
                Invoker.Handle.ToInt64()
                Me.ExamTimer.SynchronizingObject = Invoker
                Me.ExamTimer.AutoReset = True
                ' 15000 ms is a quarter minute, matching the 0.25 taken off per tick: a 10-minute
                ' exam reaches 5 after 20 ticks, 2 after 32 and 0 after 40.
                Me.ExamTimer.Interval = 15000
                Me.ExamTimer.Enabled = True
                Me.SessionTime = Duration
                Me.Question = New ExamWriter.Question(Duration, Me.CurrentRTF)
                Me.Question.Show()
            Else
                ' Untimed exam: the question window gets 0 as its duration. Assigning Nothing to
                ' the WithEvents field also detaches the Elapsed handler of any earlier timer.
                Me.ExamTimer = Nothing
                Me.Question = New ExamWriter.Question(0, Me.CurrentRTF)
                Me.Question.Show()

            End If
            ' An icon left from an earlier exam is hidden before the field is replaced, so only
            ' one tray icon is visible.
            If Me.ExamNotify IsNot Nothing Then
                Me.ExamNotify.Visible = False
                Me.ExamNotify = Nothing
            End If
            Me.ExamNotify = New NotifyIcon
            Me.ExamNotify.Icon = Me.Question.Icon
            Me.ExamNotify.Visible = True

            ' Set last, once the window and tray icon exist.
            Me.LocalExamStarted = True

        End Sub

        ''' <summary>
        ''' Closes the local exam only if one is running, but reports ExamStopped to a reachable
        ''' teacher either way, so the teacher's list is corrected even when nothing was open here.
        ''' </summary>
        Private Sub StopLocalExam()
            If Me.LocalExamStarted Then
                Me.StopExamProc()
                Me.SoftPlugin.ShowInfoBalloon("Der Test wurde abgebrochen.", False)

            End If
            If Me.BasePlugin.TeacherIsAvailable Then
                Me.SendSomething(New Command("ExamStopped", "", Me.Name, False), Me.BasePlugin.Teacher)
            End If

        End Sub

        Private Delegate Sub StopExamProcDelegate()
        ''' <summary>
        ''' Tears down timer, hand-in window and question window; each is checked for Nothing and
        ''' IsDisposed, so a second call finds nothing left to dispose. The tray icon is hidden but
        ''' the field is kept.
        ''' </summary>
        Private Sub StopExamProc()

            If Me.ExamNotify IsNot Nothing Then
                Me.ExamNotify.Visible = False
            End If
            If Me.ExamTimer IsNot Nothing Then
                Me.ExamTimer.Enabled = False
            End If
            If Me.RepForm IsNot Nothing Then
                If Not Me.RepForm.IsDisposed Then
                    Me.RepForm.Dispose()
                End If
            End If
            Me.RepForm = Nothing
            If Me.Question IsNot Nothing Then
                If Not Me.Question.IsDisposed Then
                    Me.Question.Dispose()
                End If
            End If
            Me.Question = Nothing
            Me.LocalExamStarted = False

        End Sub

        'Overrides Event Handlers
        Public Overrides Sub ItemArrival(ByVal Item As CommTeachingSendableType, ByVal SenderSocket As CommSocket)
            ' Single receive path for both roles. Commands are matched on CommandCode; CommData on
            ' ExtraInfo, where StartUnit, WriteExam, ExamResult and FAQItemChanged are matched as
            ' prefixes because their ExtraInfo carries parameters.
            If Not Localization.IsCommTeaching Then
                Return
            End If

            If TypeOf Item Is Command Then
                Dim CommObj As Command = CType(Item, Command)
                Select Case CommObj.CommandCode
                    ' Ignored unless a lesson is running. Replies go to CommObj.Sender, not
                    ' through SenderSocket, which lets CommGroup_LocalLogoff run this branch with
                    ' a Nothing socket.
                    Case "StopUnit"
                        If Not Me.StudentElearningStarted Then
                            Return
                        End If
                        If StudentCentral IsNot Nothing Then
                            StudentCentral.Stop()
                        End If
                        If Me.LocalUnits IsNot Nothing Then
                            Dim Buffer As Byte()
                            Buffer = StatCollection.CollectStats(LocalUnits)
                            Me.SendSomething(New CommData(Name, Buffer, "UpdateStats", True), CommObj.Sender)
                        End If
                        If Me.StudentProtocol IsNot Nothing Then
                            Dim Buffer As Byte()
                            Buffer = Me.StudentProtocol.Save
                            Me.SendSomething(New CommData(Name, Buffer, "UpdateProtocol", True), CommObj.Sender)
                        End If
                        Me.StudentElearningStarted = False

                        If Me.LocalUnits IsNot Nothing Then
                            'update caches
                            Me.StatCache = StatCollection.CollectStats(LocalUnits)
                            Me.UncheckRecursive(LocalUnits.SubEntries)
                        End If

                        Me.SendSomething(New Command("ElearningStopped", "", Name, False), CommObj.Sender)

                    Case "ElearningStopped"
                        'only the teacher should get this message
                        If Me.ComputersWithELearningStarted Is Nothing Then
                            Me._ComputersWithELearningStarted = New CommSocketList
                        End If
                        ' Only a computer still listed is removed, logged, reset to the default
                        ' Roomview screen and announced, so repeated ElearningStopped messages
                        ' have no further effect.
                        If Me.ComputersWithELearningStarted.Contains(SenderSocket.OwnKey) Then
                            Me.ComputersWithELearningStarted.Remove(SenderSocket.OwnKey)
                            Me.Logging.Log(LoggingPlugin.ErrorImportance.Info, LoggingPlugin.ErrorType.Internal, LoggingPlugin.ErrorSource.Sub, "E-Learning auf dem Computer " & SenderSocket.OwnKey & " beendet.", "Sie können die Statistik des E-Learnings mit Aufgabe ""Nachbereiten"" unter der Kategorie ""E-Learning"" einsehen.", 0, "E-Learning", SenderSocket.OwnKey)
                            Me.Roomview.ApplyScreen(Me.Roomview.DefaultScreen, SenderSocket.OwnKey)


                            RaiseEvent ElearningStopped(SenderSocket)

                            If Me.MainForm IsNot Nothing Then
                                Me.MainForm.Connection_ElearningStopped(SenderSocket)
                            End If
                        End If

                    ' Student side: closes any local exam and reports ExamStopped back.
                    Case "StopExam"
                        Me.StopLocalExam()
                    Case "ExamStarted"
                        'only the teacher should get this message
                        If Me.ComputersWritingExam Is Nothing Then
                            Me._ComputersWritingExam = New CommSocketList
                        End If
                        ' The first report adds, logs and raises ExamStarted; later reports, such
                        ' as the re-announce after TeacherAvailable, only replace the stored
                        ' socket.
                        If Not Me.ComputersWritingExam.Contains(SenderSocket.OwnKey) Then
                            Me.ComputersWritingExam.Add(SenderSocket.OwnKey, SenderSocket)
                            Me.Logging.Log(LoggingPlugin.ErrorImportance.Info, LoggingPlugin.ErrorType.Internal, LoggingPlugin.ErrorSource.Sub, "Benutzer des Computers " & SenderSocket.OwnKey & " schreibt einen Test.", "-", 0, "E-Learning", SenderSocket.OwnKey)
                            RaiseEvent ExamStarted(SenderSocket)
                        Else
                            Me.ComputersWritingExam.Item(SenderSocket.OwnKey) = SenderSocket
                        End If

                    Case "ExamStopped"
                        'only the teacher should get this message
                        If Me.ComputersWritingExam Is Nothing Then
                            Me._ComputersWritingExam = New CommSocketList
                        End If
                        ' Unknown computers are ignored, so a second ExamStopped neither logs nor
                        ' raises the event again.
                        If Me.ComputersWritingExam.Contains(SenderSocket.OwnKey) Then
                            Me.ComputersWritingExam.Remove(SenderSocket.OwnKey)
                            Me.Logging.Log(LoggingPlugin.ErrorImportance.Info, LoggingPlugin.ErrorType.Internal, LoggingPlugin.ErrorSource.Sub, "Benutzer des Computers " & SenderSocket.OwnKey & " hat den Test abgeschlossen.", "Sie können die Ergebnisse mit der Aufgabe ""Test schreiben"" unter der Kategorie ""E-Learning"" einsehen.", 0, "E-Learning", SenderSocket.OwnKey)
                            RaiseEvent ExamStopped(SenderSocket)
                        End If
                    ' ExtraInfo is a backslash path whose last segment is the new topic. With more
                    ' than two segments and a non-empty first one, the tree is walked from the
                    ' root matching segments 0 to Length-3 by item text; "A\B\Topic" looks up "A"
                    ' at the root and adds Topic among A's children.
                    Case "AddFAQItem"
                        If Me.FAQCenterForm Is Nothing Then
                            Me.FAQCenterForm = New FAQCenter.FAQCenter(Me)
                        End If
                        Dim Str As String = CommObj.ExtraInfo
                        Dim Path() As String = Split(Str, "\")
                        Dim Topic As String = Path(Path.Length - 1)
                        If Path.Length > 2 Then
                            If Path(0) <> "" Then
                                Dim Items As TreeListViewItemCollection = Me.FAQCenterForm.FAQList.Items
                                Dim PathC As Integer
                                Dim TL As Integer
                                Dim Found As Boolean
                                For PathC = 0 To Path.Length - 3
                                    Found = False
                                    For TL = 0 To Items.Count - 1
                                        If Items.Item(TL).Text = Path(PathC) Then
                                            Items = Items.Item(TL).Items
                                            Found = True
                                            Exit For
                                        End If
                                    Next
                                    ' A segment that is not found means the student's view is out
                                    ' of date: it gets CouldntInsert, and every started computer
                                    ' receives a fresh CurView.
                                    If Not Found Then
                                        'nicht gefunden
                                        SenderSocket.SendSomething(New Command("CouldntInsert", Topic, Me.Name, False), CommObj.Sender, Me.Name)
                                        Me.UpdateFAQCenters()
                                        Exit Sub
                                    End If
                                Next
                                ' Columns are topic, author with group in brackets, "(Keine
                                ' Kategorie)", the current time and "Nicht angefangen"; the
                                ' FAQTopic tag stores the same author and group that the delete
                                ' and change checks read.
                                Dim GroupMember As Member = Me.CommGroup.GetMemberForComputer(SenderSocket)
                                If PathC > 0 Then
                                    Me.FAQCenterForm.FAQList.AddToItemCollection(New String() {Topic, GroupMember.Name & " [" & GroupMember.Parent.Name & "]", "(Keine Kategorie)", Now.ToString, "Nicht angefangen", ""}, New FAQTopic(Topic, GroupMember.Name, GroupMember.Parent.Name), 2, Items)
                                Else
                                    Me.FAQCenterForm.FAQList.AddToItemCollection(New String() {Topic, GroupMember.Name & " [" & GroupMember.Parent.Name & "]", "(Keine Kategorie)", Now.ToString, "Nicht angefangen", ""}, New FAQTopic(Topic, GroupMember.Name, GroupMember.Parent.Name), 0, Items)
                                End If
                            Else
                                ' A leading backslash, as in "\X\Topic", puts the topic at root
                                ' level with image 0.
                                Dim GroupMember As Member = Me.CommGroup.GetMemberForComputer(SenderSocket)
                                Me.FAQCenterForm.FAQList.AddToRoot(New String() {Topic, GroupMember.Name & " [" & GroupMember.Parent.Name & "]", "(Keine Kategorie)", Now.ToString, "Nicht angefangen", ""}, New FAQTopic(Topic, GroupMember.Name, GroupMember.Parent.Name), 0)
                            End If

                        Else
                            ' One- and two-segment paths, such as "Topic" or "Cat\Topic", also go
                            ' to the root.
                            Dim GroupMember As Member = Me.CommGroup.GetMemberForComputer(SenderSocket)
                            Me.FAQCenterForm.FAQList.AddToRoot(New String() {Topic, GroupMember.Name & " [" & GroupMember.Parent.Name & "]", "(Keine Kategorie)", Now.ToString, "Nicht angefangen", ""}, New FAQTopic(Topic, GroupMember.Name, GroupMember.Parent.Name), 0)
                        End If

                        ' Logged at Warning importance, unlike the Info entries for lesson and
                        ' exam events, with the sender's member name in the text.
                        Me.Logging.Log(LoggingPlugin.ErrorImportance.Warning, LoggingPlugin.ErrorType.Internal, LoggingPlugin.ErrorSource.Sub, _
                            "Neue Anfrage in der Problemzentrale: " & Topic & " (gesendet von: " & Me.CommGroup.GetMemberForComputer(SenderSocket).Name & ")", _
                            "Öffnen Sie die Problemzentrale in der Aufgabenliste mit der Aufgabe ""Problemzentrale"" unter der Kategorie ""E-Learning"".", _
                            0, "E-Learning", SenderSocket.OwnKey)

                        Me.UpdateFAQCenters()
                    ' Unlike AddFAQItem, every segment including the topic itself must match from
                    ' the root, so LastFaqItem ends on the topic's own item.
                    Case "RemoveFAQItem"
                        If Me.FAQCenterForm Is Nothing Then
                            Me.FAQCenterForm = New FAQCenter.FAQCenter(Me)
                        End If
                        Dim Str As String = CommObj.ExtraInfo
                        Dim Path() As String = Split(Str, "\")
                        Dim Topic As String = Path(Path.Length - 1)
                        Dim Items As TreeListViewItemCollection = Me.FAQCenterForm.FAQList.Items
                        Dim I As Integer
                        Dim TL As Integer
                        'test if we can really delete it
                        Dim Found As Boolean
                        Dim LastFaqItem As TreeListViewItem
                        For I = 0 To Path.Length - 1
                            Found = False
                            For TL = 0 To Items.Count - 1
                                If Items.Item(TL).Text = Path(I) Then
                                    LastFaqItem = Items.Item(TL)
                                    Items = Items.Item(TL).Items
                                    Found = True
                                    Exit For
                                End If
                            Next
                            If Not Found Then
                                'nicht gefunden
                                SenderSocket.SendSomething(New Command("CouldntDelete", Topic, Me.Name, False), CommObj.Sender, Me.Name)
                                ' After a refusal only the requesting computer gets the current
                                ' tree, which replaces its local list.
                                SenderSocket.SendSomething(New CommData(Me.Name, Me.FAQCenterForm.FAQList.GetRoot.Save(), "CurView", False, True), CommObj.Sender, Me.Name)
                                Exit Sub
                            End If
                        Next
                        Dim FaqItem As FAQTopic
                        FaqItem = CType(LastFaqItem.Tag, FAQTopic)
                        ' Entries authored as "Lehrer" with group "-", and completed entries, are
                        ' refused; the requester gets CouldntDelete and a fresh view.
                        If (FaqItem.Author = "Lehrer" AndAlso FaqItem.AuthorGroup = "-") OrElse FaqItem.Completed Then
                            SenderSocket.SendSomething(New Command("CouldntDelete", Topic, Me.Name, False), CommObj.Sender, Me.Name)
                            SenderSocket.SendSomething(New CommData(Me.Name, Me.FAQCenterForm.FAQList.GetRoot.Save(), "CurView", False, True), CommObj.Sender, Me.Name)
                            Exit Sub

                        End If
                        ' The item is removed from the teacher's tree first, then the new tree is
                        ' sent to all started computers.
                        LastFaqItem.Remove()
                        Me.UpdateFAQCenters()
                    Case "CouldntInsert"
                        ' BeginInvoke queues the message box onto the thread that owns the student
                        ' form's window and returns at once, so handling the message does not wait
                        ' for the user.
                        Me.StudentFAQCenterForm.MainForm.BeginInvoke(New CouldntInsertDel(AddressOf Me.CouldntInsert), New Object() {CommObj.ExtraInfo})
                    Case "CouldntChange"
                        Me.StudentFAQCenterForm.MainForm.BeginInvoke(New CouldntChangeDel(AddressOf Me.CouldntChange), New Object() {CommObj.ExtraInfo})
                    Case "CouldntDelete"
                        Me.StudentFAQCenterForm.MainForm.BeginInvoke(New CouldntDeleteDel(AddressOf Me.CouldntDelete), New Object() {CommObj.ExtraInfo})
                    Case "GetFAQs"
                        'This command retrives all from this center
                        'get current view
                        If Me.FAQCenterForm Is Nothing Then
                            Me.FAQCenterForm = New FAQCenter.FAQCenter(Me)
                        End If

                        SenderSocket.SendSomething(New CommData(Me.Name, Me.FAQCenterForm.FAQList.GetRoot.Save(), "CurView", False, True), CommObj.Sender, Me.Name)

                    ' Answer to RetrieveStats; the statistics come from LocalUnits as it currently
                    ' stands.
                    Case "GetStats"
                        Dim Buffer As Byte()
                        Buffer = Stats.StatCollection.CollectStats(LocalUnits)
                        SenderSocket.SendSomething(New CommData(Me.Name, Buffer, "UpdateStats", True), CommObj.Sender, Me.Name)
                    Case "GetProtocol"
                        Dim Buffer As Byte()
                        Buffer = Me.StudentProtocol.Save
                        SenderSocket.SendSomething(New CommData(Me.Name, Buffer, "UpdateProtocol", True), CommObj.Sender, Me.Name)
                    ' An empty CurUnit is sent while no lesson runs, so the asking side still gets
                    ' one reply per computer.
                    Case "GetCurUnit"
                        If Me.StudentElearningStarted Then
                            SenderSocket.SendSomething(New Command("GetCurUnitReply", Me.Name, New Argument() {New Argument("CurUnit", Me.StudentCentral.GetCurrentUnitString)}), CommObj.Sender, Me.Name)
                        Else
                            SenderSocket.SendSomething(New Command("GetCurUnitReply", Me.Name, New Argument() {New Argument("CurUnit", "")}), CommObj.Sender, Me.Name)
                        End If

                    ' Existing keys are overwritten, so each computer has at most one entry in
                    ' CurrentUnits.
                    Case "GetCurUnitReply"
                        If Me.CurrentUnits Is Nothing Then
                            Me.CurrentUnits = New SortedList
                        End If
                        If Me.CurrentUnits.Contains(SenderSocket.OwnKey) Then
                            Me.CurrentUnits.Item(SenderSocket.OwnKey) = CommObj.Arguments("CurUnit").Value
                        Else
                            Me.CurrentUnits.Add(SenderSocket.OwnKey, CommObj.Arguments("CurUnit").Value)
                        End If
                        RaiseEvent CurUnitForPCChanged(CommObj.Arguments("CurUnit").Value, SenderSocket.OwnKey)
                End Select

            ElseIf TypeOf Item Is CommData Then
                Dim Ob As CommData = CType(Item, CommData)
                ' Student side of a lesson start. A running lesson is stopped first, which also
                ' sends its final statistics and protocol.
                If Ob.ExtraInfo.StartsWith("StartUnit") Then
                    If Me.StudentElearningStarted Then
                        Me.StopElearning()
                    End If
                    Dim Buffer As Byte() = Ob.Buffer
                    Dim OwnRoot As New ListItem
                    OwnRoot.Restore(Buffer, New Unit("", Unit.UnitTypeEnum.Software))
                    ' Split on "/": field 1 units choosable, 2 must stay in the program, 3 must
                    ' not shut it down, optional 4 the FAQ flag. "StartUnit/True/False/False" has
                    ' four fields and enables the problem list; "StartUnit/True/False/False/0"
                    ' disables it.
                    Dim ExtraInfos() As String = Regex.Split(Ob.ExtraInfo, "/")
                    Dim ChooseableUnits As Boolean = Boolean.Parse(ExtraInfos(1))
                    Dim MustStayInCommTeaching As Boolean = Boolean.Parse(ExtraInfos(2))
                    Dim MustNotShutdownCommTeaching As Boolean = Boolean.Parse(ExtraInfos(3))
                    Me.CurrentHasFAQ = If(ExtraInfos.Length = 4 OrElse (ExtraInfos.Length >= 5 AndAlso Integer.Parse(ExtraInfos(4), Globalization.NumberFormatInfo.InvariantInfo) <> 0), True, False)
                    Me.CurrentUnitsChosable = ChooseableUnits
                    Me.CurrentUserShouldntLeaveCL = MustStayInCommTeaching
                    Me.CurrentUserShouldntShutdownCL = MustNotShutdownCommTeaching

                    If Me.LocalUnits Is Nothing Then
                        Me.LocalUnits = New ListItem
                    End If
                    Dim UnitC As Integer
                    Dim Units As New SortedList
                    Dim I As ListItem = Me.LocalUnits

                    ' Results cached at logon or the last stop are loaded into the incoming tree
                    ' before its statistics are sent back, so earlier progress carries over.
                    If Me.StatCache IsNot Nothing Then
                        'set values
                        StatCollection.LoadStatsStudent(Me.StatCache, OwnRoot)
                    End If

                    If Me.ProtCache IsNot Nothing Then
                        Me.StudentProtocol.Restore(Me.ProtCache)
                    End If

                    'add stats to work

                    Dim StatBuffer() As Byte

                    StatBuffer = StatCollection.CollectStats(OwnRoot)
                    ' The teacher receives the merged statistics before any unit data is
                    ' transferred.
                    SenderSocket.SendSomething(New CommData(Me.Name, StatBuffer, "UpdateStats", True), Ob.Sender, Me.Name)
                    ' Only the third level carries units. A checked unit is requested when
                    ' LocalListContainsUnit finds no .cl file for it or no unit with the same Guid
                    ' and Version in the previous tree.
                    For Each Ld As ListItem In OwnRoot.SubEntries.Values
                        For Each Lb As ListItem In Ld.SubEntries.Values
                            For Each Ln As ListItem In Lb.SubEntries.Values
                                If Ln.Checked Then
                                    If Not Me.LocalListContainsUnit(CType(Ln.ConnectedValue, Unit)) Then
                                        Units.Add(UnitC, Ln.ConnectedValue)
                                        UnitC += 1
                                    End If
                                End If
                            Next
                        Next
                    Next
                    ' The old tree is replaced only here, because LocalListContainsUnit above must
                    ' compare against the units of the previous lesson.
                    Me.LocalUnits = OwnRoot
                    ' Reply layout: an Int32 with the byte size of the length table, one Int32 per
                    ' unit length, then the saved units back to back. For units of 100 and 60
                    ' bytes the first value is 8 and the buffer is 4 + 8 + 160 = 172 bytes.
                    Dim UnitByteLengths As Byte() = New Byte(Units.Count * 4 - 1) {}
                    Dim LenC As Integer
                    Dim L As Integer
                    Dim UnitBytes As New SortedList
                    Dim U As Unit
                    Dim UnitByte As Byte()
                    ' Keys 0, 1, 2 and so on keep the SortedList in discovery order, so each
                    ' length in the table lines up with its bytes.
                    For Each U In Units.Values
                        UnitByte = U.Save
                        UnitBytes.Add(LenC, UnitByte)
                        L += UnitByte.Length
                        BitConverter.GetBytes(UnitByte.Length).CopyTo(UnitByteLengths, LenC * 4)
                        LenC += 1
                    Next
                    'Now, create buffer
                    Dim RealByteBuf As Byte() = New Byte(4 + UnitByteLengths.Length + L - 1) {}
                    BitConverter.GetBytes(UnitByteLengths.Length).CopyTo(RealByteBuf, 0)
                    UnitByteLengths.CopyTo(RealByteBuf, 4)
                    Dim CopyPos As Integer
                    For Each UnitByte In UnitBytes.Values
                        UnitByte.CopyTo(RealByteBuf, 4 + UnitByteLengths.Length + CopyPos)
                        CopyPos += UnitByte.Length
                    Next

                    Dim ResCom As New CommData(Me.Name, RealByteBuf, "MissingUnits", False, True)


                    SenderSocket.SendSomething(ResCom, Ob.Sender, Me.Name)

                ElseIf Ob.ExtraInfo.StartsWith("WriteExam") Then
                    ' The exam window opens before ExamStarted is returned to the sender.
                    Me.StartExamProc(Ob.ExtraInfo, Ob.Buffer)
                    SenderSocket.SendSomething(New Command("ExamStarted", "", Me.Name, False), Ob.Sender, Me.Name)
                ElseIf Ob.ExtraInfo.StartsWith("ExamResult") Then
                    ' Results are filed under the logged-on member's name, or under the computer's
                    ' OwnKey when no member is known or CommGroup is missing.
                    Dim GroupStr As String
                    If Me.CommGroup IsNot Nothing AndAlso Me.CommGroup.GetMemberForComputer(SenderSocket) IsNot Nothing Then
                        GroupStr = Me.CommGroup.GetMemberForComputer(SenderSocket).Name
                    End If
                    If GroupStr Is Nothing Then
                        GroupStr = SenderSocket.OwnKey
                    End If


                    ' The name is the text after the last "?": "ExamResult?\Test1.rtf" gives
                    ' "\Test1.rtf". Without its leading backslash it must be a plain file name, so
                    ' names with a directory part, "." or ".." drop the message.
                    Dim ResultName As String = Ob.ExtraInfo.Substring(Ob.ExtraInfo.LastIndexOf("?") + 1)
                    If Not IsPlainFileName(If(ResultName.StartsWith("\"), ResultName.Substring(1), ResultName)) Then
                        Exit Sub
                    End If
                    ' For member "Max" and "\Test1.rtf" the file name becomes "Max\Test1.rtf",
                    ' written to ExamWriterPath\Max\Test1.rtf after the Max folder is created.
                    Dim FileN As String = GroupStr & ResultName
                    ' The folder that the message names is not taken: with none set here, the results go to the program's folder.
                    Dim PathN As String = Me.ExamWriterPath
                    If String.IsNullOrEmpty(PathN) Then PathN = Environment.CurrentDirectory
                    If Not Right(PathN, 1) = "\" Then
                        PathN &= "\"
                    End If
                    If Left(FileN, 1) = "\" Then
                        FileN = Right(FileN, FileN.Length - 1)
                    End If
                    Try
                        IO.Directory.CreateDirectory(PathN & GroupStr)
                        ' An existing file is deleted first, because FileMode.OpenOrCreate would
                        ' otherwise keep the tail of a longer older file.
                        If IO.File.Exists(PathN & FileN) Then
                            IO.File.Delete(PathN & FileN)
                        End If
                        Dim FSt As New FileStream(PathN & FileN, FileMode.OpenOrCreate, FileAccess.Write)
                        FSt.Write(Ob.Buffer, 0, Ob.Buffer.Length)
                        FSt.Flush()
                        FSt.Close()
                    Catch ex As Exception
                        Me.Logging.Log(LoggingPlugin.ErrorImportance.Warning, LoggingPlugin.ErrorType.FileSystem, LoggingPlugin.ErrorSource.Plugin, "Fehler beim Speichern der Ergebnisse des Tests: Der Ordner zum Speichern der Dokumente wird verwendet, ist schreibgeschützt oder nicht verfügbar.", "Sie finden die Dateien stattdessen im " & Localization.CurrentSoftwareName & "- Ordner", 0, Me.GUIName, SenderSocket.OwnKey)
                        ' The fallback writes the same relative name under the process's current
                        ' directory; if that also fails the result is only logged.
                        Try
                            IO.Directory.CreateDirectory(GroupStr)
                            Dim FSt As New FileStream(FileN, FileMode.OpenOrCreate, FileAccess.Write)
                            PathN = ""
                            FSt.Write(Ob.Buffer, 0, Ob.Buffer.Length)
                            FSt.Flush()
                            FSt.Close()
                        Catch ex2 As Exception
                            Me.Logging.Log(LoggingPlugin.ErrorImportance.Warning, LoggingPlugin.ErrorType.FileSystem, LoggingPlugin.ErrorSource.Plugin, "Fehler beim Speichern der Ergebnisse des Tests: Die Ergebnisse vom Computer " & SenderSocket.OwnKey & " konnten nicht im " & Localization.CurrentSoftwareName & "- Ordner gespeichert werden.", "Die Dateien sind verloren.", 0, Me.GUIName, SenderSocket.OwnKey)
                        End Try
                        ' After a failed first write the results tree is not updated, even when
                        ' the fallback succeeded.
                        Exit Sub
                    End Try

                    ' For the tree, the name is read again one character after the "?", which
                    ' drops the leading backslash: "Test1.rtf".
                    FileN = Ob.ExtraInfo.Substring(Ob.ExtraInfo.LastIndexOf("?") + 2)

                    If Me.CommGroup IsNot Nothing Then
                        ' Only computers with a logged-on member get a tree entry; the file itself
                        ' is saved regardless.
                        If Me.CommGroup.ComputersWithMemberLoggedOn.Contains(SenderSocket.OwnKey) Then
                            Dim GroupMember As Member = Me.CommGroup.GetMemberForComputer(SenderSocket)
                            Dim GroupRoot As Boolean
                            Dim ResultNode As TreeNode

                            If Me.ResultsForm Is Nothing Then
                                Me.ResultsForm = New ResultsForm(Me)
                            End If
                            ' Looks for the group node named GroupStr; an existing node with the
                            ' same file name is removed and a new one added at the end and
                            ' scrolled into view.
                            For Each ResultNode In Me.ResultsForm.Results.Nodes
                                If ResultNode.Text = GroupStr Then
                                    GroupRoot = True
                                    Exit For
                                End If
                            Next

                            If GroupRoot Then
                                Dim ResultItem As TreeNode
                                For Each t As TreeNode In ResultNode.Nodes
                                    If t.Text = FileN Then
                                        ResultItem = t
                                    End If
                                Next
                                If ResultItem IsNot Nothing Then
                                    ResultItem.Remove()
                                End If
                                Dim NewNode As TreeNode = ResultNode.Nodes.Add(FileN)
                                ' The Tag holds the file path built from PathN, the member name
                                ' and the file name.
                                NewNode.Tag = PathN & GroupMember.Name & "\" & FileN
                                NewNode.EnsureVisible()
                            Else
                                Dim nn As TreeNode = Me.ResultsForm.Results.Nodes.Add(GroupStr).Nodes.Add(FileN)
                                nn.Tag = PathN & GroupMember.Name & "\" & FileN
                                nn.EnsureVisible()
                            End If
                        End If
                    End If
                ElseIf Ob.ExtraInfo = "UpdateProtocol" Then
                    'Bekomme neue Statistik- und Protokollinformationen hier. Eigtl nur bei Lehrer, können aber auch Schüler gesendet kriegen
                    If Me.CommGroup IsNot Nothing Then
                        ' The buffer goes into the member's ExtraData as CommLearning/Protocol,
                        ' the same field CommGroup_LocalLogon reads into ProtCache.
                        Dim tC As Member = Me.CommGroup.GetMemberForComputer(SenderSocket)
                        If tC IsNot Nothing Then
                            tC.ExtraData.AddField("CommLearning", "Protocol", Ob.Buffer)
                            If Me.MainForm IsNot Nothing Then
                                Me.MainForm.RefreshProtocol(tC)
                            End If
                        End If
                    End If
                ElseIf Ob.ExtraInfo = "UpdateStats" Then
                    If Me.CommGroup IsNot Nothing Then
                        Dim tC As Member = Me.CommGroup.GetMemberForComputer(SenderSocket)
                        If tC IsNot Nothing Then
                            ' Stored as CommLearning/Statistics, the field CommGroup_LocalLogon
                            ' reads into StatCache and the reset tasks remove.
                            tC.ExtraData.AddField("CommLearning", "Statistics", Ob.Buffer)
                            If Me.MainForm IsNot Nothing Then
                                Me.MainForm.RefreshStatsPage(SenderSocket)
                            End If
                        End If
                    End If

                ElseIf Ob.ExtraInfo = "MissingUnits" Then
                    ' Parses the layout built in StartUnit: the first Int32 is the table size in
                    ' bytes, so Length \ 4 units follow, and UnitsLength tracks where the next
                    ' unit starts after the table.
                    Dim Length As Integer = BitConverter.ToInt32(Ob.Buffer, 0)
                    Dim I As Integer
                    Dim UnitsLength As Integer
                    Dim UnitWithLength As Integer
                    Dim UnitBuf As Byte()
                    Dim UnitList As New SortedList 'UnitsbyId (missing ones)
                    Dim U As Unit

                    For I = 0 To (Length \ 4) - 1
                        UnitWithLength = BitConverter.ToInt32(Ob.Buffer, 4 + I * 4)
                        UnitBuf = New Byte(UnitWithLength - 1) {}
                        Array.Copy(Ob.Buffer, 4 + Length + UnitsLength, UnitBuf, 0, UnitWithLength)
                        U = New Unit("", Unit.UnitTypeEnum.Software)
                        U.Restore(UnitBuf)

                        UnitList.Add(I, U)
                        UnitsLength += UnitWithLength
                    Next
                    Dim UnitsFinished As Integer
                    Dim UnitSize As Integer
                    Dim NewInformation As New SortedList

                    For Each U In UnitList.Values
                        ' Each requested unit is answered with GetUnitBuffer: its saved form
                        ' followed by the content of this computer's .cl file for it.
                        UnitBuf = Me.GetUnitBuffer(U)
                        NewInformation.Add(UnitsFinished, UnitBuf)
                        UnitsFinished += 1
                        UnitSize += UnitBuf.Length
                    Next
                    Dim FinalBuf As Byte()
                    ' Same framing as the request, with each entry now a complete GetUnitBuffer
                    ' block.
                    FinalBuf = New Byte(4 + UnitList.Count * 4 + UnitSize - 1) {}
                    BitConverter.GetBytes(UnitList.Count * 4).CopyTo(FinalBuf, 0)
                    UnitsFinished = 0
                    Dim Bufferl As Integer
                    Dim B As Byte()
                    For Each B In NewInformation.Values
                        BitConverter.GetBytes(B.Length).CopyTo(FinalBuf, 4 + UnitsFinished * 4)
                        B.CopyTo(FinalBuf, 4 + UnitList.Count * 4 + Bufferl)
                        Bufferl += B.Length
                        UnitsFinished += 1
                    Next

                    Dim ComData As New CommData(Me.Name, FinalBuf, "UnitData", True)
                    SenderSocket.SendSomething(ComData, Ob.Sender, Me.Name)

                ElseIf Ob.ExtraInfo = "UnitData" Then
                    ' Each framed block is written to the .cl store, overwriting older copies.
                    ' CleanUpDataBase then deletes files not named by LocalUnits, which StartUnit
                    ' has already set to the new tree.
                    Dim Length As Integer = BitConverter.ToInt32(Ob.Buffer, 0)
                    Dim I As Integer
                    Dim UnitsLength As Integer
                    Dim UnitWithLength As Integer
                    Dim UnitBuf As Byte()
                    Dim UnitList As New SortedList 'UnitsbyId (missing ones)

                    For I = 0 To (Length \ 4) - 1
                        UnitWithLength = BitConverter.ToInt32(Ob.Buffer, 4 + I * 4)
                        UnitBuf = New Byte(UnitWithLength - 1) {}
                        Array.Copy(Ob.Buffer, 4 + Length + UnitsLength, UnitBuf, 0, UnitWithLength)
                        Me.SetToDataBaseFromCompleteUnitAndBinBuffer(UnitBuf, True)

                        UnitList.Add(I, UnitBuf)
                        UnitsLength += UnitWithLength
                    Next
                    Me.CleanUpDataBase()
                    ' ItsStarted is sent before the player starts; a disposed student problem list
                    ' is recreated so the player gets a live one.
                    SenderSocket.SendSomething(New CommData(Me.Name, New Byte() {}, "ItsStarted"), Ob.Sender, Me.Name)
                    'start the learning prog
                    If Me.StudentFAQCenterForm Is Nothing OrElse Me.StudentFAQCenterForm.MainForm.IsDisposed Then
                        Me.StudentFAQCenterForm = New StudentFAQCenter(Me)
                    End If
                    Me.StudentCentral.Start(Me.LocalUnits, Me.StudentProtocol, Me.StudentFAQCenterForm, False, False)
                    Me.StudentElearningStarted = True
                ElseIf Ob.ExtraInfo = "ItsStarted" Then
                    ' Teacher side: the first report logs, shows MyPanel on the computer's
                    ' Roomview tile and raises ElearningStarted; repeats only refresh the stored
                    ' socket.
                    If Me.ComputersWithELearningStarted Is Nothing Then
                        Me._ComputersWithELearningStarted = New CommSocketList
                    End If
                    If Not Me.ComputersWithELearningStarted.Contains(SenderSocket.OwnKey) Then
                        Me.ComputersWithELearningStarted.Add(SenderSocket.OwnKey, SenderSocket)
                        Me.Logging.Log(LoggingPlugin.ErrorImportance.Info, LoggingPlugin.ErrorType.Internal, LoggingPlugin.ErrorSource.Sub, "E-Learning am Computer " & SenderSocket.OwnKey & " gestartet.", "Sie können die Statistik des E-Learnings mit Aufgabe ""Nachbereiten"" unter der Kategorie ""E-Learning"" einsehen.", 0, "E-Learning", SenderSocket.OwnKey)
                        Me.Roomview.ApplyScreen(Me.MyPanel, SenderSocket.OwnKey)

                        RaiseEvent ElearningStarted(SenderSocket)

                        If Me.MainForm IsNot Nothing Then
                            Me.MainForm.Connection_ElearningStarted(SenderSocket)
                        End If
                    Else
                        Me.ComputersWithELearningStarted.Item(SenderSocket.OwnKey) = SenderSocket
                    End If
                ElseIf Ob.ExtraInfo = "CurView" Then
                    ' The tree gets the same image setup as on the teacher; IgnoreUpdates stays
                    ' True for the whole rebuild and is cleared after RestoreSelection.
                    If Me.StudentFAQCenterForm IsNot Nothing Then
                        Dim root As New ListItem
                        Dim I As ListItem
                        Dim II As ListItem

                        root.Restore(Ob.Buffer, New FAQTopic)
                        'Update images
                        For Each I In root.SubEntries.Values
                            I.SelectedImage = 1
                            I.UnSelectedImage = 0

                            For Each II In I.SubEntries.Values
                                Me.SetAllTo(II)
                            Next
                        Next
                        Me.StudentFAQCenterForm.IgnoreUpdates = True
                        'show root, otherwise one hierarchie level won't be shown
                        Me.StudentFAQCenterForm.FAQList.SetRoot(root)
                        Me.StudentFAQCenterForm.FAQList.ExpandAll()
                        Me.StudentFAQCenterForm.CheckAllTexts(Me.StudentFAQCenterForm.FAQList.Items)
                        Me.StudentFAQCenterForm.RestoreSelection()
                        Me.StudentFAQCenterForm.IgnoreUpdates = False

                    End If
                ElseIf Ob.ExtraInfo.StartsWith("FAQItemChanged") Then
                    ' Path(0) is the message prefix, so the walk starts at index 1:
                    ' "FAQItemChanged\Cat\Topic" matches Cat, then Topic. The FAQTopic from the
                    ' buffer replaces the item's Tag only if the same author and completed checks
                    ' as for deletion pass.
                    If Me.FAQCenterForm Is Nothing Then
                        Me.FAQCenterForm = New FAQCenter.FAQCenter(Me)
                    End If

                    Dim StringTopic As String = Ob.ExtraInfo
                    'remove first directory since root
                    Dim Path() As String = Split(StringTopic, "\")

                    Dim Topic1 As New FAQTopic
                    Topic1.Restore(Ob.Buffer)

                    Dim Items As TreeListViewItemCollection = Me.FAQCenterForm.FAQList.Items
                    Dim I As Integer
                    Dim TL As Integer
                    Dim Found As Boolean
                    Dim LastFaqItem As TreeListViewItem
                    For I = 1 To Path.Length - 1
                        Found = False
                        For TL = 0 To Items.Count - 1
                            If Items.Item(TL).Text = Path(I) Then
                                LastFaqItem = Items.Item(TL)
                                Items = Items.Item(TL).Items
                                Found = True
                                Exit For
                            End If
                        Next
                        If Not Found Then
                            'nicht gefunden
                            SenderSocket.SendSomething(New Command("CouldntChange", Topic1.Topic, Me.Name, False), Ob.Sender, Me.Name)
                            SenderSocket.SendSomething(New CommData(Me.Name, Me.FAQCenterForm.FAQList.GetRoot.Save(), "CurView", False, True), Ob.Sender, Me.Name)
                            Exit Sub
                        End If

                    Next
                    Dim FaqItem As FAQTopic
                    FaqItem = CType(LastFaqItem.Tag, FAQTopic)
                    If (FaqItem.Author = "Lehrer" AndAlso FaqItem.AuthorGroup = "-") OrElse FaqItem.Completed Then
                        SenderSocket.SendSomething(New Command("CouldntChange", Topic1.Topic, Me.Name, False), Ob.Sender, Me.Name)
                        SenderSocket.SendSomething(New CommData(Me.Name, Me.FAQCenterForm.FAQList.GetRoot.Save(), "CurView", False, True), Ob.Sender, Me.Name)
                        Exit Sub
                    End If

                    LastFaqItem.Tag = Topic1
                    Me.FAQCenterForm.UpdateItem(LastFaqItem)

                    Me.UpdateFAQCenters()

                End If
            End If
        End Sub
        ''' <summary>
        ''' Sends the whole current tree to every computer in ComputersWithELearningStarted; does
        ''' nothing until the teacher's FAQ form exists.
        ''' </summary>
        Friend Sub UpdateFAQCenters()
            If Me.FAQCenterForm Is Nothing Then Exit Sub
            Dim CS As CommSocket
            For Each CS In Me.ComputersWithELearningStarted.Values
                CS.SendSomething(New CommData(Me.Name, Me.FAQCenterForm.FAQList.GetRoot.Save(), "CurView", False, True), CS.StandardRemoteEndPoint, Me.Name)
            Next
        End Sub
        ''' <summary>
        ''' The answer arrives as UpdateStats and is stored in the member's ExtraData.
        ''' </summary>
        Friend Sub RetrieveStats(ByVal Computer As CommSocket)
            'Sends command to commsocket to receive stat

            Computer.SendSomething(New Command("GetStats", "", Me.Name, True), Computer.StandardRemoteEndPoint, Me.Name)

        End Sub

        ''' <summary>
        ''' Depth-first over every level below Items, clearing Checked on each entry.
        ''' </summary>
        Private Sub UncheckRecursive(ByVal Items As Extensions.Collections.List)
            Dim LI As ListItem
            For Each LI In Items.Values
                LI.Checked = False
                UncheckRecursive(LI.SubEntries)
            Next
        End Sub

        ''' <summary>
        ''' Formats the FAQCenter entries
        ''' </summary>
        ''' <param name="Root">The root for the format method</param>
        ''' <remarks></remarks>
        Private Sub SetAllTo(ByVal Root As ListItem)
            ' Incomplete topics get images 3 and 2, completed ones 5 and 4, applied to this entry
            ' and all its descendants.
            Dim FT As FAQTopic

            FT = CType(Root.ConnectedValue, FAQTopic)
            If Not FT.Completed Then
                Root.SelectedImage = 3
                Root.UnSelectedImage = 2
            Else
                Root.SelectedImage = 5
                Root.UnSelectedImage = 4
            End If

            Dim Item As ListItem
            For Each Item In Root.SubEntries.Values
                SetAllTo(Item)
            Next
        End Sub
        ''' <summary>
        ''' Rejects empty names, "." and "..", and any name containing a character from
        ''' GetInvalidFileNameChars, which on Windows includes \ and /, so a name with a directory
        ''' part fails.
        ''' </summary>
        Private Shared Function IsPlainFileName(ByVal Name As String) As Boolean
            If String.IsNullOrEmpty(Name) OrElse Name = "." OrElse Name = ".." Then
                Return False
            End If
            Return Name.IndexOfAny(IO.Path.GetInvalidFileNameChars()) < 0
        End Function
        ''' <summary>
        ''' Signatures used by the Couldnt* branches of ItemArrival for BeginInvoke.
        ''' </summary>
        Private Delegate Sub CouldntInsertDel(ByVal Item As String)
        Private Delegate Sub CouldntDeleteDel(ByVal Item As String)
        Private Delegate Sub CouldntChangeDel(ByVal Item As String)
        Private Sub CouldntInsert(ByVal Item As String)

            MsgBox("Das Element """ & Item & """ konnte nicht zur Problemliste hinzugefügt werden. Bitte versuchen Sie es erneut.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Fehler beim Hinzufügen")

        End Sub
        Private Sub CouldntChange(ByVal Item As String)
            MsgBox("Das Element """ & Item & """ konnte nicht aktualisiert werden. Bitte versuchen Sie es erneut.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Fehler beim Aktualisieren")
        End Sub
        Private Sub CouldntDelete(ByVal Item As String)
            MsgBox("Das Element """ & Item & """ konnte nicht entfernt werden. Bitte versuchen Sie es erneut.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Fehler beim Entfernen")
        End Sub
        ''' <summary>
        ''' Keeps only .cl files named by a third-level unit of LocalUnits. Names are lowercased on
        ''' both sides for a case-insensitive match, matches are set to Nothing, and the rest are
        ''' deleted with failures ignored. A missing folder is created and nothing else is done.
        ''' </summary>
        Private Sub CleanUpDataBase()
            'Removes all files, that which aren't useful
            Dim Path As String = CLRoot
            If Not Path.EndsWith("\") Then
                Path &= "\"
            End If
            Path &= "CommLearning\"

            If Not Directory.Exists(Path) Then
                Directory.CreateDirectory(Path)
                Exit Sub
            End If
            Dim Files() As String = Directory.GetFiles(Path, "*.cl")
            Dim I As Integer
            For I = 0 To Files.GetUpperBound(0)
                Files(I) = LCase(Files(I))
            Next

            Dim S As ListItem
            Dim S1 As ListItem
            Dim S2 As ListItem
            Dim U As Unit
            For Each S In Me.LocalUnits.SubEntries.Values
                For Each S1 In S.SubEntries.Values
                    For Each S2 In S1.SubEntries.Values
                        U = CType(S2.ConnectedValue, Unit)
                        I = Array.IndexOf(Files, LCase(Path & U.DataBaseDirectory.ToString & ".cl"))
                        If I > -1 Then
                            Files(I) = Nothing
                        End If
                    Next
                Next
            Next
            For I = 0 To Files.GetUpperBound(0)
                If Not Files(I) Is Nothing Then
                    Try
                        File.Delete(Files(I))
                    Catch ex As Exception
                    End Try
                End If
            Next
        End Sub

        ''' <summary>
        ''' Unlike the other walks, this checks the Guid on all three levels of LocalUnits and
        ''' returns True on the first match.
        ''' </summary>
        Friend Function DataEntryLocalStudent(ByVal GID As Guid) As Boolean
            Dim S As ListItem
            Dim S1 As ListItem
            Dim S2 As ListItem
            Dim U As Unit
            For Each S In Me.LocalUnits.SubEntries
                U = CType(S.ConnectedValue, Unit)
                If U.DataBaseDirectory.Equals(GID) Then Return True
                For Each S1 In S.SubEntries
                    U = CType(S1.ConnectedValue, Unit)
                    If U.DataBaseDirectory.Equals(GID) Then Return True
                    For Each S2 In S1.SubEntries
                        U = CType(S2.ConnectedValue, Unit)
                        If U.DataBaseDirectory.Equals(GID) Then Return True
                    Next
                Next
            Next
            Return False
        End Function
        ''' <summary>
        ''' Block layout: Int32 unit length, the saved unit, then the .cl bytes. A 100-byte unit
        ''' with a 500-byte file gives 604 bytes; without a file the block ends after the unit.
        ''' </summary>
        Friend Function GetUnitBuffer(ByVal Unit As Unit) As Byte()
            Dim UnitBytes As Byte()
            Dim Ret As Byte()
            Dim UnitLength As Integer

            UnitBytes = Unit.Save
            UnitLength = UnitBytes.Length
            Dim UnitBinChunk As Byte()
            UnitBinChunk = Me.GetUnitBinData(Unit.DataBaseDirectory)
            Ret = New Byte(4 + UnitBytes.Length + UnitBinChunk.Length - 1) {}
            BitConverter.GetBytes(UnitLength).CopyTo(Ret, 0)
            UnitBytes.CopyTo(Ret, 4)
            UnitBinChunk.CopyTo(Ret, 4 + UnitBytes.Length)

            Return Ret
        End Function
        ''' <summary>
        ''' Inverse of GetUnitBuffer. For 604 bytes starting with 100, the unit is bytes 4 to 103,
        ''' and the upper bound 604 - 100 - 5 = 499 gives the 500 trailing bytes stored as the .cl
        ''' file.
        ''' </summary>
        Friend Sub SetToDataBaseFromCompleteUnitAndBinBuffer(ByVal ByteField As Byte(), ByVal OverWriteIfExists As Boolean)
            Dim UnitArray As Byte()
            Dim UnitRest As Byte()
            UnitArray = New Byte(BitConverter.ToInt32(ByteField, 0) - 1) {}
            Array.Copy(ByteField, 4, UnitArray, 0, UnitArray.Length)
            Dim Un As New Unit("2", Unit.UnitTypeEnum.Software)
            Un.Restore(UnitArray)
            UnitRest = New Byte(ByteField.Length - UnitArray.Length - 5) {}
            Array.Copy(ByteField, 4 + UnitArray.Length, UnitRest, 0, UnitRest.Length)
            Me.SetToDataBase(Un, UnitRest, OverWriteIfExists)
        End Sub
        ''' <summary>
        ''' Only checks that the .cl file exists; the version is not compared here.
        ''' </summary>
        Friend Function UnitDataExists(ByVal Un As Unit) As Boolean
            Dim Path As String = CLRoot
            If Not Path.EndsWith("\") Then
                Path &= "\"
            End If
            Path &= "CommLearning\"
            If Not Directory.Exists(Path) Then
                Return False
            End If
            Return File.Exists(Path & Un.DataBaseDirectory.ToString & ".cl")
        End Function
        ''' <summary>
        ''' Folder of the assembly holding this class; the config files and the CommLearning store
        ''' are resolved against it, not against the current directory.
        ''' </summary>
        Public Shared ReadOnly Property CLRoot() As String
            Get
                Dim AssFileInfo As New FileInfo _
                    (GetType(CommLearningPlugin).Assembly.Location)
                Return AssFileInfo.DirectoryName
            End Get
        End Property
        ''' <summary>
        ''' Writes the bytes to CLRoot\CommLearning\&lt;Guid&gt;.cl. An existing file is skipped
        ''' unless OverWriteIfExists, in which case it is deleted first, with a failed delete
        ''' ignored. Write errors show an access message box instead of throwing.
        ''' </summary>
        Friend Sub SetToDataBase(ByVal Un As Unit, ByVal ByteField As Byte(), ByVal OverWriteIfExists As Boolean)
            Dim Path As String = CLRoot
            If Not Path.EndsWith("\") Then
                Path &= "\"
            End If
            Path &= "CommLearning\"
            If Not Directory.Exists(Path) Then
                Directory.CreateDirectory(Path)
            End If
            If File.Exists(Path & Un.DataBaseDirectory.ToString & ".cl") Then
                If OverWriteIfExists Then
                    Try
                        File.Delete(Path & Un.DataBaseDirectory.ToString & ".cl")
                    Catch ex As Exception
                    End Try
                Else
                    Exit Sub
                End If
            End If
            Try
                Dim fs As New FileStream(Path & Un.DataBaseDirectory.ToString & ".cl", FileMode.OpenOrCreate, FileAccess.Write, FileShare.None)
                fs.Write(ByteField, 0, ByteField.Length)
                fs.Close()
            Catch ex2 As Exception
                MsgBox("Auf die Datei konnte nicht zugegriffen werden. Stellen Sie sicher, dass Sie genügend Zugriffsrechte besitzen. Melden Sie sich evt. als Administrator am System an.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Zugriff verweigert")
            End Try

        End Sub
        ''' <summary>
        ''' Reads the whole file in one call; a missing file gives an empty array, so GetUnitBuffer
        ''' still builds a valid block.
        ''' </summary>
        Friend Function GetUnitBinData(ByVal DataEntry As Guid) As Byte()
            'Gets the unitdata from cache
            Dim Path As String = CLRoot
            If Not Path.EndsWith("\") Then
                Path &= "\"
            End If
            Path &= "CommLearning\" & DataEntry.ToString & ".cl"
            If File.Exists(Path) Then
                Dim br() As Byte
                Dim FSt As New FileStream(Path, FileMode.Open, FileAccess.Read, FileShare.Read)
                br = New Byte(CInt(FSt.Length - 1)) {}
                FSt.Read(br, 0, br.Length)
                FSt.Close()
                Return br
            Else
                Return New Byte() {}
            End If
        End Function

        ''' <summary>
        ''' True only when the .cl file exists and the first third-level unit with the same Guid has
        ''' the same Version; a different Version makes StartUnit request the unit again.
        ''' </summary>
        Private Function LocalListContainsUnit(ByVal Unit As Unit) As Boolean
            Dim Path As String = CLRoot
            If Not Path.EndsWith("\") Then
                Path &= "\"
            End If
            Path &= "CommLearning\"
            Dim FContainsIt As Boolean
            FContainsIt = File.Exists(Path & Unit.DataBaseDirectory.ToString & ".cl")
            If Not FContainsIt Then
                Return False
            End If
            If Me.LocalUnits.SubEntries Is Nothing Then
                Return False
            End If


            Dim LI1 As ListItem
            Dim LI2 As ListItem
            Dim LI3 As ListItem
            Dim CU As Unit
            For Each LI1 In Me.LocalUnits.SubEntries.Values
                For Each LI2 In LI1.SubEntries.Values
                    For Each LI3 In LI2.SubEntries.Values
                        CU = CType(LI3.ConnectedValue, Unit)
                        If CU.DataBaseDirectory.Equals(Unit.DataBaseDirectory) Then
                            'Name gefunden
                            'Versionsnummer checken
                            If CU.Version = Unit.Version Then
                                Return True
                            Else
                                Return False
                            End If
                        End If
                    Next
                Next
            Next

            'Not container, so return false
            Return False

        End Function

        ''' <summary>
        ''' Picks up CommGroup and Help as they load; the reset tasks are added only on the teacher
        ''' side.
        ''' </summary>
        Public Overloads Overrides Sub OnOtherPluginInserted(ByVal Plugin As PluginIFace.Plugin)
            If Not Localization.IsCommTeaching Then
                Return
            End If
            If TypeOf Plugin Is CommGroupPlugin Then
                Me.CommGroup = DirectCast(Plugin, CommGroupPlugin)

                If Me.SoftPlugin.IsAdminSoftware Then
                    Me.GroupStatReset = New CommGroupTask("Statistik und Protokoll der Gruppe zurücksetzen")
                    Me.MemberStatReset = New CommGroupTask("Statistik und Protokoll des Mitglieds zurücksetzen")
                    Me.CommGroup.AddGroupTask(Me.GroupStatReset)
                    Me.CommGroup.AddMemberTask(Me.MemberStatReset)
                End If
            End If

            If TypeOf Plugin Is HelpPlugin Then
                Me.HelpPlug = CType(Plugin, HelpPlugin)
                Me.AddHelp()
            End If
        End Sub

        ''' <summary>
        ''' Logons and relogons refresh the start page so the computer list matches who is logged
        ''' on.
        ''' </summary>
        Private Sub CommGroup_RemoteLogon(ByVal computer As CommSocket, ByVal member As CommGroupPlugin.Group.Member) Handles CommGroup.RemoteLogon
            Me.RefreshTopList(False)
        End Sub
        ''' <summary>
        ''' Nothing is refreshed until MainForm exists and CommGroup is known.
        ''' </summary>
        Private Sub RefreshTopList(ByVal CopyItems As Boolean)
            If MainForm Is Nothing Then
                Exit Sub
            End If
            If CommGroup IsNot Nothing Then
                Me.MainForm.RefreshStartUnitPage(CopyItems)
            End If
        End Sub

        Private Sub CommGroup_RemoteReLogon(ByVal computer As CommSocket, ByVal member As CommGroupPlugin.Group.Member) Handles CommGroup.RemoteReLogon
            Me.RefreshTopList(False)
        End Sub
        ''' <summary>
        ''' Drops the computer from both lists. StopUnit or StopExam is sent only when it can still
        ''' be reached, but the stop events and MainForm update happen either way.
        ''' </summary>
        Private Sub CommGroup_RemoteLogoff(ByVal computer As CommSocket, ByVal member As CommGroupPlugin.Group.Member, ByVal computerAvailable As Boolean) Handles CommGroup.RemoteLogoff
            If Me.ComputersWithELearningStarted.ContainsValue(computer) Then
                If computerAvailable Then
                    computer.SendSomething(New Command("StopUnit", "", Me.Name, False), computer.StandardRemoteEndPoint, Me.Name)
                End If
                Me.ComputersWithELearningStarted.RemoveAt(Me.ComputersWithELearningStarted.IndexOfValue(computer))
                RaiseEvent ElearningStopped(computer)
                If Me.MainForm IsNot Nothing Then
                    Me.MainForm.Connection_ElearningStopped(computer)
                End If
            End If
            If Me.ComputersWritingExam.ContainsValue(computer) Then
                If computerAvailable Then
                    computer.SendSomething(New Command("StopExam", "", Me.Name, False), computer.StandardRemoteEndPoint, Me.Name)
                End If
                Me.ComputersWritingExam.RemoveAt(Me.ComputersWritingExam.IndexOfValue(computer))
                RaiseEvent ExamStopped(computer)
            End If

            Me.RefreshTopList(False)
        End Sub

        ''' <summary>
        ''' The run page and the exam list both depend on the Roomview selection, so both are
        ''' refreshed when it changes.
        ''' </summary>
        Private Sub Roomview_SelectedPCsChanged() Handles Roomview.SelectedComputersChanged
            If Me.MainForm IsNot Nothing Then
                Me.MainForm.RefreshStartUnitPage(False)
            End If
            If Me.ExamForm IsNot Nothing Then
                Me.ExamForm.RefreshList()
            End If

        End Sub

        ''' <summary>
        ''' The teacher saves the editor tree to its own file, plus exam folder and problem list to
        ''' the main config; a student saves only its unit cache, which OnInsert reads back.
        ''' </summary>
        Private Sub SoftPlugin_BeforeConfigSave() Handles SoftPlugin.BeforeConfigSave
            If Me.SoftPlugin.IsAdminSoftware Then


                Me.SaveCLConf()

                Dim TempByte() As Byte


                'Save exam path

                If Me.ExamWriterPath IsNot Nothing Then
                    TempByte = System.Text.Encoding.Unicode.GetBytes(Me.ExamWriterPath)
                    Me.SoftPlugin.SaveIntoConfig(Me.Name, "ExamPath", TempByte)
                End If

                If Me.FAQCenterForm IsNot Nothing Then
                    TempByte = Me.FAQCenterForm.FAQList.GetRoot.Save
                    Me.SoftPlugin.SaveIntoConfig(Me.Name, "FAQItems", TempByte)
                End If


            Else
                'Save config here
                If Me.LocalUnits IsNot Nothing Then
                    Me.SoftPlugin.SaveIntoGlobalConfig(Me.Name, "UnitCache", Me.LocalUnits.Save())
                End If


            End If


        End Sub
        ''' <summary>
        ''' Writes to LastLoadedPath, which CommLearningConfig always points at CommLearning.ctl;
        ''' nothing is saved before MainForm exists.
        ''' </summary>
        Friend Sub SaveCLConf()
            If MainForm IsNot Nothing Then
                Dim MainFo As ListItem
                MainFo = Me.MainForm.UnitEditorTreeview.GetRoot()
                Dim BA As Byte() = MainFo.Save
                CommLearningConfig.AddConfigPart(Me.Name, "RestoreData", BA)
                CommLearningConfig.SaveToFile(CommLearningConfig.LastLoadedPath, True)
            End If

        End Sub
        Friend Sub VorbereitenCommand_ExecuteAfterDrag(ByVal s As Extensions.Collections.List) Handles VorbereitenCommand.ExecuteAfterDrag
            Me.VorbereitenCommand_Execute()
        End Sub
        ''' <summary>
        ''' The three e-learning commands share MainForm and differ in the page index (0 here, 1 and
        ''' 2 below) and the related tasks they list.
        ''' </summary>
        Friend Sub VorbereitenCommand_Execute() Handles VorbereitenCommand.Execute

            If Me.MainForm Is Nothing Then
                Me.MainForm = New CommLearningMain(Me)
            End If
            Me.SoftPlugin.AddContent(SoftWare.SoftPlugin.ContentTypeEnum.Plugin, MainForm)
            Me.MainForm.SetIndex(0)
            Me.CommandList.ClearRelatedTasks()
            Me.CommandList.AddRelatedTask(DurchfuehrenCommand)
            If Me.CommGroup IsNot Nothing Then
                Me.CommandList.AddRelatedTask(Me.CommGroup.GroupCommand)
            End If
            Me.CommandList.RefreshRelatedTaskList()
        End Sub

        Friend Sub DurchfuehrenCommand_ExecuteAfterDrag(ByVal s As Extensions.Collections.List) Handles DurchfuehrenCommand.ExecuteAfterDrag
            Me.DurchfuehrenCommand_Execute()
        End Sub
        Friend Sub DurchfuehrenCommand_Execute() Handles DurchfuehrenCommand.Execute
            If Me.MainForm Is Nothing Then
                Me.MainForm = New CommLearningMain(Me)
            End If
            Me.SoftPlugin.AddContent(SoftWare.SoftPlugin.ContentTypeEnum.Plugin, MainForm)
            Me.MainForm.SetIndex(1)
            Me.CommandList.ClearRelatedTasks()
            Me.CommandList.AddRelatedTask(Me.StopCommand)
            Me.CommandList.AddRelatedTask(Me.NachbereitenCommand)
            Me.CommandList.AddRelatedTask(Me.FAQCenterCommand)
            If Me.CommGroup IsNot Nothing Then
                Me.CommandList.AddRelatedTask(Me.CommGroup.GroupCommandLogoff)
            End If
            Me.CommandList.RefreshRelatedTaskList()
        End Sub
        Friend Sub NachbereitenCommand_ExecuteAfterDrag(ByVal s As Extensions.Collections.List) Handles NachbereitenCommand.ExecuteAfterDrag
            Me.NachbereitenCommand_Execute()
        End Sub
        Friend Sub NachbereitenCommand_Execute() Handles NachbereitenCommand.Execute

            If Me.MainForm Is Nothing Then
                Me.MainForm = New CommLearningMain(Me)
            End If
            Me.SoftPlugin.AddContent(SoftWare.SoftPlugin.ContentTypeEnum.Plugin, MainForm)
            Me.MainForm.SetIndex(2)
            Me.CommandList.ClearRelatedTasks()
            Me.CommandList.AddRelatedTask(Me.VorbereitenCommand)
            Me.CommandList.AddRelatedTask(Me.DurchfuehrenCommand)
            Me.CommandList.AddRelatedTask(Me.StopCommand)
            Me.CommandList.AddRelatedTask(Me.FAQCenterCommand)
            Me.CommandList.RefreshRelatedTaskList()
        End Sub


        ''' <summary>
        ''' Removes the reset tasks before dropping the CommGroup reference, since CommGroup is
        ''' needed to remove them.
        ''' </summary>
        Public Overrides Sub OnOtherPluginBeforeRemove(ByVal plugin As PluginIFace.Plugin)
            If Not Localization.IsCommTeaching Then Return
            If plugin Is Me.CommGroup Then
                If Me.SoftPlugin.IsAdminSoftware Then
                    Me.CommGroup.RemoveGroupTask(Me.GroupStatReset)
                    Me.CommGroup.RemoveMemberTask(Me.MemberStatReset)

                    Me.GroupStatReset = Nothing
                    Me.MemberStatReset = Nothing
                End If
                Me.CommGroup = Nothing
            End If
            If plugin Is Me.HelpPlug Then
                Me.RemoveHelp()
            End If

        End Sub
        ''' <summary>
        ''' Undoes OnInsert: commands first, then forms, each taken out of the content area before
        ''' being disposed, then the panel, the socket lists and the references to other plugins.
        ''' </summary>
        Public Overrides Sub OnBeforeRemove()
            If Not Localization.IsCommTeaching Then
                Return
            End If

            If Me.CommandList IsNot Nothing Then
                Me.CommandList.RemoveCommand(VorbereitenCommand)
                Me.CommandList.RemoveCommand(DurchfuehrenCommand)
                Me.CommandList.RemoveCommand(NachbereitenCommand)
                Me.CommandList.RemoveCommand(ExamWriterCommand)
                Me.CommandList.RemoveCommand(FAQCenterCommand)
                Me.CommandList.RemoveCommand(StopCommand)
                Me.CommandList.RemoveCommand(ResultsCommand)
                Me.CommandList.RemoveCommand(StopExamCommand)


                Me.VorbereitenCommand = Nothing
                Me.DurchfuehrenCommand = Nothing
                Me.NachbereitenCommand = Nothing
                Me.ExamWriterCommand = Nothing
                Me.FAQCenterCommand = Nothing
                Me.StopCommand = Nothing
                Me.ResultsCommand = Nothing
                Me.StopExamCommand = Nothing
                Me.CommandList = Nothing
            End If

            If Me.SoftPlugin.IsAdminSoftware Then
                If Me.MainForm IsNot Nothing Then
                    Me.MainForm.HideAllEditors(False)
                    Me.SoftPlugin.RemoveContent(SoftWare.SoftPlugin.ContentTypeEnum.Plugin, Me.MainForm)
                End If

                If Me.ExamForm IsNot Nothing Then
                    Me.SoftPlugin.RemoveContent(SoftWare.SoftPlugin.ContentTypeEnum.Plugin, Me.ExamForm)
                End If

                If Me.FAQCenterForm IsNot Nothing Then
                    Me.SoftPlugin.RemoveContent(SoftWare.SoftPlugin.ContentTypeEnum.Plugin, Me.FAQCenterForm)
                End If
                If Me.ResultsForm IsNot Nothing Then
                    Me.SoftPlugin.RemoveContent(SoftWare.SoftPlugin.ContentTypeEnum.Plugin, Me.ResultsForm)
                End If

                If Me.MainForm IsNot Nothing Then
                    If Not Me.MainForm.IsDisposed Then
                        Me.MainForm.Dispose()
                    End If

                End If
                Me.MainForm = Nothing
                ' The panel is unregistered from Roomview before it is disposed.
                Me.Roomview.UnregisterComputerScreen(Me.MyPanel)
                If Not Me.MyPanel.IsDisposed Then
                    Me.MyPanel.Dispose()
                End If
                Me.MyPanel = Nothing
                If Me.ExamForm IsNot Nothing Then
                    If Not Me.ExamForm.IsDisposed Then
                        Me.ExamForm.Dispose()
                    End If
                End If
                Me.ExamForm = Nothing

                If Me.FAQCenterForm IsNot Nothing Then
                    If Not Me.FAQCenterForm.IsDisposed Then
                        Me.FAQCenterForm.Dispose()
                    End If
                End If
                Me.FAQCenterForm = Nothing

                If Me.ResultsForm IsNot Nothing Then
                    If Not Me.ResultsForm.IsDisposed Then
                        Me.ResultsForm.Dispose()
                    End If
                End If
                Me.ResultsForm = Nothing

                Me.MyPanel = Nothing

                Me.Roomview = Nothing

                Me.ComputersWithELearningStarted.Clear()
                Me._ComputersWithELearningStarted = Nothing

                Me.ComputersWritingExam.Clear()
                Me._ComputersWritingExam = Nothing
            End If

            If Me.ExamNotify IsNot Nothing Then
                Me.ExamNotify.Visible = False
                Me.ExamNotify = Nothing
            End If

            Me._LocConf = Nothing

            Me.BasePlugin = Nothing
            Me.Logging = Nothing
            Me.SoftPlugin = Nothing
        End Sub
        ''' <summary>
        ''' The exam list is refreshed before the form is shown so it matches the current Roomview
        ''' selection.
        ''' </summary>
        Private Sub ExamWriterCommand_Execute() Handles ExamWriterCommand.Execute

            If Me.ExamForm Is Nothing Then
                Me.ExamForm = New ExamWriter.ExamWriter(Me)
            End If
            Me.ExamForm.RefreshList()
            Me.SoftPlugin.AddContent(SoftWare.SoftPlugin.ContentTypeEnum.Plugin, ExamForm)
            Me.CommandList.ClearRelatedTasks()
            Me.CommandList.AddRelatedTask(Me.StopExamCommand)
            Me.CommandList.AddRelatedTask(Me.ResultsCommand)
            If Me.CommGroup IsNot Nothing Then
                Me.CommandList.AddRelatedTask(Me.CommGroup.GroupCommand)
            End If
            Me.CommandList.RefreshRelatedTaskList()

        End Sub
        Private Sub ExamWriterCommand_ExecuteAfterDrag(ByVal SelPCs As Extensions.Collections.List) Handles ExamWriterCommand.ExecuteAfterDrag
            Me.ExamWriterCommand_Execute()
        End Sub

        ''' <summary>
        ''' Chat and remote-control tasks are offered only when those plugins are loaded.
        ''' </summary>
        Private Sub FAQCenterCommand_Execute() Handles FAQCenterCommand.Execute

            If Me.FAQCenterForm Is Nothing Then
                Me.FAQCenterForm = New FAQCenter.FAQCenter(Me)
            End If
            Me.SoftPlugin.AddContent(SoftWare.SoftPlugin.ContentTypeEnum.Plugin, Me.FAQCenterForm)
            Me.CommandList.ClearRelatedTasks()
            Me.CommandList.AddRelatedTask(Me.VorbereitenCommand)
            Me.CommandList.AddRelatedTask(Me.DurchfuehrenCommand)
            Me.CommandList.AddRelatedTask(Me.NachbereitenCommand)
            If Me.PluginInterface.Contains(Chat2.Chat2Plugin.DefaultName) Then
                Dim Chat As Chat2.Chat2Plugin = DirectCast(Me.PluginInterface.GetPlugin(Chat2.Chat2Plugin.DefaultName), Chat2.Chat2Plugin)
                Me.CommandList.AddRelatedTask(Chat.StartChatWithCmd)
            End If
            If Me.PluginInterface.Contains(RemoteControlPlugin.DefaultName) Then
                Dim RC As RemoteControlPlugin = DirectCast(Me.PluginInterface.GetPlugin(RemoteControlPlugin.DefaultName), RemoteControlPlugin)
                Me.CommandList.AddRelatedTask(RC.CmdStartDemo)
                Me.CommandList.AddRelatedTask(RC.CmdStartRC)
            End If
            Me.CommandList.RefreshRelatedTaskList()
        End Sub
        Private Sub FAQCenterCommand_ExecuteAfterDrag(ByVal SelPCs As Extensions.Collections.List) Handles FAQCenterCommand.ExecuteAfterDrag
            Me.FAQCenterCommand_Execute()
        End Sub

        ''' <summary>
        ''' When the teacher becomes reachable again, a running lesson and exam are re-announced so
        ''' the teacher rebuilds its lists; its handlers treat repeats as socket refreshes.
        ''' </summary>
        Private Sub BasePlugin_TeacherAvailable(ByVal IsAvailable As Boolean, ByVal Teacher As System.Net.IPEndPoint) Handles BasePlugin.TeacherAvailable
            If IsAvailable Then
                If Me.StudentElearningStarted Then
                    Dim dp As New CommData(Me.Name, New Byte() {}, "ItsStarted")
                    Me.SendSomething(dp, Teacher)
                End If
                If Me.LocalExamStarted Then
                    Me.SendSomething(New Command("ExamStarted", "", Me.Name, False), Teacher)
                End If
            End If

        End Sub

        'Exam methods

        Private Sub ExamTimer_Elapsed(ByVal sender As Object, _
            ByVal e As System.Timers.ElapsedEventArgs) Handles ExamTimer.Elapsed
            ' Runs every 15 s on the Invoker control's thread. Thresholds are compared exactly, so
            ' a duration in whole quarter minutes hits them: at 5 a balloon, at 2 the hand-in
            ' window, at 0.25 a final balloon, at 0 ExamStopped is sent and the timer stopped.
            Me.SessionTime -= 0.25
            'Set Description in ExamNotify
            ExamNotify.Text = "Sie haben noch " & Me.SessionTime & " Minuten Zeit, die Aufgabe zu erledigen."

            'Check for first 5 min
            If Me.SessionTime = 5 Then
                'First5Minutes
                Me.SoftPlugin.ShowInfoBalloon("Sie haben noch fünf Minuten, um die Aufgabe zu erledigen.", False)
            ElseIf Me.SessionTime = 2 Then
                'First2Minutes
                If Me.RepForm Is Nothing Then
                    ' A new hand-in window starts with SessionTime (2 here); a disposed earlier
                    ' one is replaced using its TimeLeft divided by 60000.
                    Me.RepForm = New Reply(Me.SessionTime, Me)
                End If
                If Me.RepForm.IsDisposed Then
                    Me.RepForm = New Reply(Me.RepForm.TimeLeft / 60000, Me)
                End If
                Me.RepForm.Show()
            ElseIf Me.SessionTime = 0.25 Then
                Me.SoftPlugin.ShowInfoBalloon("Sie haben noch 15 Sekunden, um die Aufgabe abzugeben.", False)
            End If
            ' At zero the question window stays open; only the teacher report, timer and tray icon
            ' are dealt with.
            If Me.SessionTime = 0 Then
                If Me.BasePlugin.TeacherIsAvailable Then
                    Me.SendSomething(New Command("ExamStopped", "", Me.Name, False), Me.BasePlugin.Teacher)
                End If
                Me.ExamTimer.Stop()
                If Me.ExamNotify IsNot Nothing Then
                    Me.ExamNotify.Visible = False
                    Me.ExamNotify = Nothing
                End If
            End If
        End Sub
        ''' <summary>
        ''' Stops the countdown and removes the tray icon, but leaves LocalExamStarted set until
        ''' StopExamProc runs.
        ''' </summary>
        Friend Sub CloseReplyForm()
            If Me.ExamTimer IsNot Nothing Then
                Me.ExamTimer.Stop()
            End If
            Me.ExamTimer = Nothing
            'Update ExamNotify
            If Me.ExamNotify IsNot Nothing Then
                Me.ExamNotify.Visible = False
                Me.ExamNotify = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Same window logic as at the two-minute mark, so the student can open the hand-in window
        ''' at any time.
        ''' </summary>
        Private Sub ExamNotify_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExamNotify.Click
            If Me.RepForm Is Nothing Then
                Me.RepForm = New Reply(Me.SessionTime, Me)
            End If
            If Me.RepForm.IsDisposed Then
                Me.RepForm = New Reply(Me.RepForm.TimeLeft / 60000, Me)
            End If
            Me.RepForm.Show()
        End Sub
        ''' <summary>
        ''' Group and member changes can add or remove result folders, so an open results view is
        ''' reloaded when an exam folder is set.
        ''' </summary>
        Private Sub CommGroup_GroupsLoaded() Handles CommGroup.GroupsLoaded
            'reload files from groups folder
            If Me.ExamWriterPath <> "" AndAlso Me.ResultsForm IsNot Nothing Then
                Me.ResultsForm.RefreshResultList()
            End If
        End Sub

        Private Sub CommGroup_MemberAdded(ByVal Sender As CommGroupPlugin.Group, ByVal Member As CommGroupPlugin.Group.Member) Handles CommGroup.MemberAdded
            'reload files from groups folder
            If Me.ExamWriterPath <> "" AndAlso Me.ResultsForm IsNot Nothing Then
                Me.ResultsForm.RefreshResultList()
            End If
        End Sub

        Private Sub CommGroup_MemberRemoved(ByVal Sender As CommGroupPlugin.Group, ByVal Member As CommGroupPlugin.Group.Member) Handles CommGroup.MemberRemoved
            'reload files from groups folder

            If Me.ExamWriterPath <> "" AndAlso Me.ResultsForm IsNot Nothing Then
                Me.ResultsForm.RefreshResultList()
            End If
        End Sub

        ''' <summary>
        ''' Losing the UI stops the player but leaves StudentElearningStarted unchanged.
        ''' </summary>
        Private Sub SoftPlugin_UIStateChanged(ByVal UIAvailable As Boolean) Handles SoftPlugin.UIStateChanged
            If Not UIAvailable Then
                If Me.StudentCentral IsNot Nothing Then
                    Me.StudentCentral.Stop()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Caches this member's saved statistics and protocol; the next StartUnit merges them into
        ''' the lesson.
        ''' </summary>
        Private Sub CommGroup_LocalLogon(ByVal member As CommGroupPlugin.Group.Member) Handles CommGroup.LocalLogon
            Me.StatCache = member.ExtraData.ReadField("CommLearning", "Statistics")
            Me.ProtCache = member.ExtraData.ReadField("CommLearning", "Protocol")
        End Sub
        ''' <summary>
        ''' Builds help pages from files under the application's Help folder, registers them, then
        ''' registers quick tasks grouped by profile and area in one collection.
        ''' </summary>
        Private Sub AddHelp()
            Me.UseExamWriter = New HelpContent("Tests schreiben und beenden", "Aufgaben\E-Learning\Tests schreiben", HelpContent.GetSupportFilesForFileName(Me.SoftPlugin.GetApplicationPath, "Help\ExamWriter.htm"))
            Me.UseProblemCentral = New HelpContent("Problemzentrale benutzen", "Aufgaben\E-Learning\Problemzentrale benutzen", HelpContent.GetSupportFilesForFileName(Me.SoftPlugin.GetApplicationPath, "Help\FAQCentral.htm"))

            Me.StartEL = New HelpContent("E-Learning starten und beenden", "Aufgaben\E-Learning\E-Learning starten und beenden", HelpContent.GetSupportFilesForFileName(Me.SoftPlugin.GetApplicationPath, "Help\Proceed.htm"))
            Me.ViewStats = New HelpContent("E-Learning nachbereiten, Statistik des E-Learning einsehen", "Aufgaben\E-Learning\E-Learning nachbereiten/Statistik einsehen", HelpContent.GetSupportFilesForFileName(Me.SoftPlugin.GetApplicationPath, "Help\ShowStat.htm"))
            Me.PrepareEL = New HelpContent("E-Learning vorbereiten", "Aufgaben\E-Learning\E-Learning vorbereiten", HelpContent.GetSupportFilesForFileName(Me.SoftPlugin.GetApplicationPath, "Help\Prepare.htm"))

            Me.TextEl = New HelpContent("Text", "Aufgaben\E-Learning\E-Learning Elemente\Text", HelpContent.GetSupportFilesForFileName(Me.SoftPlugin.GetApplicationPath, "Help\InsertText.htm"))
            Me.AssistantText = New HelpContent("Assistententext", "Aufgaben\E-Learning\E-Learning Elemente\Assistententext", HelpContent.GetSupportFilesForFileName(Me.SoftPlugin.GetApplicationPath, "Help\SetAssistant.htm"))
            Me.FlashEL = New HelpContent("Flash", "Aufgaben\E-Learning\E-Learning Elemente\Flash", HelpContent.GetSupportFilesForFileName(Me.SoftPlugin.GetApplicationPath, "Help\FlashEl.htm"))
            Me.PageInfoEL = New HelpContent("Seiteninformationen", "Aufgaben\E-Learning\E-Learning Elemente\Seiteninformationen", HelpContent.GetSupportFilesForFileName(Me.SoftPlugin.GetApplicationPath, "Help\PageInfo.htm"))
            Me.LinkEL = New HelpContent("Verknüpfüng", "Aufgaben\E-Learning\E-Learning Elemente\Verknüpfüng", HelpContent.GetSupportFilesForFileName(Me.SoftPlugin.GetApplicationPath, "Help\Link.htm"))
            Me.PictureEL = New HelpContent("Bild", "Aufgaben\E-Learning\E-Learning Elemente\Bild", HelpContent.GetSupportFilesForFileName(Me.SoftPlugin.GetApplicationPath, "Help\Picture.htm"))
            Me.QuizEL = New HelpContent("Fragebogen", "Aufgaben\E-Learning\E-Learning Elemente\Fragebogen", HelpContent.GetSupportFilesForFileName(SoftPlugin.GetApplicationPath, "Help\Quiz.htm"))
            Me.HTMLEL = New HelpContent("HTML", "Aufgaben\E-Learning\E-Learning Elemente\HTML", HelpContent.GetSupportFilesForFileName(Me.SoftPlugin.GetApplicationPath, "Help\CustomHTML.htm"))
            Me.VideoEL = New HelpContent("Bildschirmsequenz", "Aufgaben\E-Learning\E-Learning Elemente\Bildschirmsequenz", HelpContent.GetSupportFilesForFileName(Me.SoftPlugin.GetApplicationPath, "Help\VideoEditor.htm"))

            Me.HelpPlug.AddContent(Me.PrepareEL)
            Me.HelpPlug.AddContent(Me.StartEL)
            Me.HelpPlug.AddContent(Me.ViewStats)
            Me.HelpPlug.AddContent(Me.UseProblemCentral)
            Me.HelpPlug.AddContent(Me.UseExamWriter)


            Me.HelpPlug.AddContent(Me.TextEl)
            Me.HelpPlug.AddContent(Me.PictureEL)
            Me.HelpPlug.AddContent(Me.LinkEL)
            Me.HelpPlug.AddContent(Me.VideoEL)
            Me.HelpPlug.AddContent(Me.HTMLEL)
            Me.HelpPlug.AddContent(Me.FlashEL)
            Me.HelpPlug.AddContent(Me.QuizEL)
            Me.HelpPlug.AddContent(Me.PageInfoEL)
            Me.HelpPlug.AddContent(Me.AssistantText)

            'Quick tasks:
            Me.QuickTasks = New QuickTaskCollection
            Me.QuickTasks.Add(New QuickTask("Unterricht", "Einrichtung", "Lerneinheiten erstellen", Me.PrepareEL, 3))
            Me.QuickTasks.Add(New QuickTask("Unterricht", "Lernen", "E-Learning starten", Me.StartEL, 50))
            Me.QuickTasks.Add(New QuickTask("Unterricht", "Lernen", "Erfolgsstatistik einsehen", Me.ViewStats, 51))
            Me.QuickTasks.Add(New QuickTask("Unterricht", "Betreuung", "Problemzentrale", Me.UseProblemCentral, 102))

            Me.QuickTasks.Add(New QuickTask("Helpdesk", "Einrichtung", "E-Learning Contents erstellen", Me.PrepareEL, 3))
            Me.QuickTasks.Add(New QuickTask("Helpdesk", "E-Learning", "Contents bereit stellen", Me.StartEL, 50))
            Me.QuickTasks.Add(New QuickTask("Helpdesk", "Kommunikation", "Problemzentrale", Me.UseProblemCentral, 101))
            Me.QuickTasks.Add(New QuickTask("Helpdesk", "Nachbereiten", "E-Larning Contents ergänzen", Me.PrepareEL, 251))
            Me.QuickTasks.Add(New QuickTask("Helpdesk", "Nachbereiten", "Problemzentrale aktualisieren", Me.UseProblemCentral, 252))

            Me.QuickTasks.Add(New QuickTask("Training", "Einrichtung", "Lerneinheiten erstellen", Me.PrepareEL, 3))
            Me.QuickTasks.Add(New QuickTask("Training", "E-Learning", "Contents bereit stellen", Me.StartEL, 50))
            Me.QuickTasks.Add(New QuickTask("Training", "Betreuung", "E-Learning- Statistik einsehen", Me.ViewStats, 101))
            Me.QuickTasks.Add(New QuickTask("Training", "Betreuung", "Problemzentrale", Me.UseProblemCentral, 102))

            Me.QuickTasks.Add(New QuickTask("Seminar", "Einrichtung", "Lerneinheiten erstellen", Me.PrepareEL, 3))
            Me.QuickTasks.Add(New QuickTask("Seminar", "E-Learning", "Contents bereit stellen", Me.StartEL, 50))
            Me.QuickTasks.Add(New QuickTask("Seminar", "Betreuung", "E-Learning- Statistik einsehen", Me.ViewStats, 101))
            Me.QuickTasks.Add(New QuickTask("Seminar", "Betreuung", "Problemzentrale", Me.UseProblemCentral, 102))

            Me.QuickTasks.Add(New QuickTask("Unterricht", "Betreuung", "Arbeit schreiben", Me.UseExamWriter, 115))
            Me.QuickTasks.Add(New QuickTask("Seminar", "Betreuung", "Klausur schreiben", Me.UseExamWriter, 116))
            Me.QuickTasks.Add(New QuickTask("Training", "Betreuung", "Test schreiben", Me.UseExamWriter, 116))

            Me.HelpPlug.AddQuickTasks(Me.QuickTasks)


        End Sub
        ''' <summary>
        ''' Mirrors AddHelp and clears every reference, ending with HelpPlug so the ShowHelp
        ''' handlers exit afterwards.
        ''' </summary>
        Private Sub RemoveHelp()
            Me.HelpPlug.RemoveContent(Me.UseExamWriter)
            Me.HelpPlug.RemoveContent(Me.UseProblemCentral)
            Me.HelpPlug.RemoveContent(Me.StartEL)
            Me.HelpPlug.RemoveContent(Me.ViewStats)
            Me.HelpPlug.RemoveContent(Me.PrepareEL)
            Me.HelpPlug.RemoveContent(Me.TextEl)
            Me.HelpPlug.RemoveContent(Me.AssistantText)
            Me.HelpPlug.RemoveContent(Me.FlashEL)
            Me.HelpPlug.RemoveContent(Me.PageInfoEL)
            Me.HelpPlug.RemoveContent(Me.LinkEL)
            Me.HelpPlug.RemoveContent(Me.PictureEL)
            Me.HelpPlug.RemoveContent(Me.HTMLEL)
            Me.HelpPlug.RemoveContent(Me.VideoEL)
            Me.HelpPlug.RemoveContent(Me.QuizEL)

            Me.UseExamWriter = Nothing
            Me.UseProblemCentral = Nothing
            Me.StartEL = Nothing
            Me.ViewStats = Nothing
            Me.PrepareEL = Nothing
            Me.TextEl = Nothing
            Me.AssistantText = Nothing
            Me.FlashEL = Nothing
            Me.PageInfoEL = Nothing
            Me.LinkEL = Nothing
            Me.PictureEL = Nothing
            Me.HTMLEL = Nothing
            Me.VideoEL = Nothing
            Me.QuizEL = Nothing

            Me.HelpPlug.RemoveQuickTasks(Me.QuickTasks)
            Me.QuickTasks = Nothing

            Me.HelpPlug = Nothing
        End Sub

        ''' <summary>
        ''' Ends any local exam, then, if a lesson runs and the teacher is reachable, reuses the
        ''' StopUnit branch of ItemArrival with a hand-built command whose Sender is the teacher;
        ''' that branch only uses CommObj.Sender, so the socket can be Nothing.
        ''' </summary>
        Private Sub CommGroup_LocalLogoff() Handles CommGroup.LocalLogoff
            Me.StopLocalExam()
            If Not Me.BasePlugin.TeacherIsAvailable Then Exit Sub

            If Me.StudentElearningStarted Then
                Dim Com As New Command
                Com.CommandCode = "StopUnit"
                Com.Sender = Me.BasePlugin.Teacher
                Me.ItemArrival(Com, Nothing)
            End If

        End Sub
        Private Sub VorbereitenCommand_ShowHelp() Handles VorbereitenCommand.ShowHelp
            If Me.HelpPlug Is Nothing Then
                Exit Sub
            End If

            Me.HelpPlug.ShowContent(PrepareEL)
        End Sub
        Private Sub NachbereitenCommand_ShowHelp() Handles NachbereitenCommand.ShowHelp

            If Me.HelpPlug Is Nothing Then
                Exit Sub
            End If

            Me.HelpPlug.ShowContent(ViewStats)
        End Sub

        Private Sub DurchfuehrenCommand_ShowHelp() Handles DurchfuehrenCommand.ShowHelp

            If HelpPlug Is Nothing Then
                Exit Sub
            End If
            HelpPlug.ShowContent(StartEL)
        End Sub

        Private Sub FAQCenterCommand_ShowHelp() Handles FAQCenterCommand.ShowHelp
            If Me.HelpPlug Is Nothing Then
                Exit Sub
            End If
            Me.HelpPlug.ShowContent(UseProblemCentral)
        End Sub

        Private Sub ExamWriterCommand_ShowHelp() Handles ExamWriterCommand.ShowHelp, ResultsCommand.ShowHelp, StopExamCommand.ShowHelp
            If Me.HelpPlug Is Nothing Then
                Exit Sub
            End If
            Me.HelpPlug.ShowContent(Me.UseExamWriter)

        End Sub

        Private Sub MainForm_OnChangeSoftwareVisibility(ByVal Show As Boolean) Handles MainForm.OnChangeSoftwareVisibility
            Me.SoftPlugin.ShowSoftware(Show)
        End Sub


        ''' <summary>
        ''' StopUnit goes only to selected computers listed as running a lesson; the others are
        ''' skipped. Their ElearningStopped replies update the list afterwards.
        ''' </summary>
        Private Sub StopCommand_ExecuteAfterDrag(ByVal SelPCs As Extensions.Collections.List) Handles StopCommand.ExecuteAfterDrag
            If SelPCs.Count = 0 Then
                MsgBox("Sie haben keinen verbundenen Computer in der Raumansicht markiert. E-Learning kann nicht gestartet werden.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "E-Learning nicht startbar")
                Exit Sub
            End If

            Dim CS As CommSocket

            Dim Com As New Command("StopUnit", "", Me.Name, False)

            For Each CS In SelPCs.Values
                If Me.ComputersWithELearningStarted.Contains(CS.OwnKey) Then
                    CS.SendSomething(Com, CS.StandardRemoteEndPoint, Me.Name)
                End If
            Next
            Me.CommandList.ClearRelatedTasks()
            Me.CommandList.AddRelatedTask(Me.VorbereitenCommand)
            Me.CommandList.AddRelatedTask(Me.DurchfuehrenCommand)
            Me.CommandList.AddRelatedTask(Me.NachbereitenCommand)
            If Me.CommGroup IsNot Nothing Then
                Me.CommandList.AddRelatedTask(CommGroup.GroupCommandLogoff)
            End If
            Me.CommandList.RefreshRelatedTaskList()
        End Sub
        Private Sub StopCommand_ShowHelp() Handles StopCommand.ShowHelp
            If Me.HelpPlug Is Nothing Then
                Exit Sub
            End If
            Me.HelpPlug.ShowContent(StartEL)
        End Sub
        ''' <summary>
        ''' Uses the current Roomview selection as if it had been dragged onto the command.
        ''' </summary>
        Private Sub StopCommand_Execute() Handles StopCommand.Execute
            Me.StopCommand_ExecuteAfterDrag(Me.Roomview.GetSelectedCommSockets())
        End Sub

        ''' <summary>
        ''' Clears per-member results in two places: the StatForAComputer entry of each third-level
        ''' unit in the editor's current units, only when MainForm exists, and the Protocol and
        ''' Statistics fields of each member's ExtraData.
        ''' </summary>
        Private Sub MemberStatReset_MemberTaskClicked(ByVal SelectedMembers() As CommGroupPlugin.Group.Member) Handles MemberStatReset.MemberTaskClicked
            'remove all things from all elearning files

            If Me.MainForm IsNot Nothing Then 'remove from all files
                Dim LI1 As ListItem
                Dim LI2 As ListItem
                Dim LI3 As ListItem
                Dim U As Unit
                Dim R As ListItem
                R = Me.MainForm.GetCurrentUnits()
                For Each LI1 In R.SubEntries.Values
                    For Each LI2 In LI1.SubEntries.Values
                        For Each LI3 In LI2.SubEntries.Values
                            U = CType(LI3.ConnectedValue, Unit)
                            For Each M As Member In SelectedMembers
                                If U.StatForAComputer(M) IsNot Nothing Then
                                    U.StatForAComputer(M) = Nothing
                                End If
                            Next
                        Next
                    Next
                Next
            End If


            For Each M As Member In SelectedMembers
                'Removes from computers
                M.ExtraData.RemoveField("CommLearning", "Protocol")
                M.ExtraData.RemoveField("CommLearning", "Statistics")
            Next
        End Sub
        ''' <summary>
        ''' Same as the member reset, applied to every member of each selected group.
        ''' </summary>
        Private Sub GroupStatReset_GroupTaskClicked(ByVal SelectedGroups() As CommGroupPlugin.Group) Handles GroupStatReset.GroupTaskClicked

            If Me.MainForm IsNot Nothing Then 'remove from all files
                Dim LI1 As ListItem
                Dim LI2 As ListItem
                Dim LI3 As ListItem
                Dim U As Unit
                Dim R As ListItem
                R = Me.MainForm.GetCurrentUnits()
                For Each LI1 In R.SubEntries.Values
                    For Each LI2 In LI1.SubEntries.Values
                        For Each LI3 In LI2.SubEntries.Values
                            U = CType(LI3.ConnectedValue, Unit)
                            For Each G As CommGroupPlugin.Group In SelectedGroups
                                For Each M As Member In G.Members.Values
                                    If U.StatForAComputer(M) IsNot Nothing Then
                                        U.StatForAComputer(M) = Nothing
                                    End If
                                Next
                            Next

                        Next
                    Next
                Next
            End If

            For Each G As CommGroupPlugin.Group In SelectedGroups
                For Each M As Member In G.Members.Values
                    'Removes from computers
                    M.ExtraData.RemoveField("CommLearning", "Protocol")
                    M.ExtraData.RemoveField("CommLearning", "Statistics")
                Next
            Next
        End Sub

        ''' <summary>
        ''' StopExam goes only to selected computers listed as writing an exam; their ExamStopped
        ''' replies remove them from the list.
        ''' </summary>
        Private Sub StopExamCommand_ExecuteAfterDrag(ByVal SelPCs As Extensions.Collections.List) Handles StopExamCommand.ExecuteAfterDrag
            If SelPCs.Count = 0 Then
                MsgBox("Sie haben keinen verbundenen Computer in der Raumansicht markiert. Der Test kann nicht beendet werden.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Test kann nicht beendet werden")
                Exit Sub
            End If

            Dim CS As CommSocket

            Dim Com As New Command("StopExam", "", Me.Name, False)

            For Each CS In SelPCs.Values
                If Me.ComputersWritingExam.Contains(CS.OwnKey) Then
                    CS.SendSomething(Com, CS.StandardRemoteEndPoint, Me.Name)
                End If
            Next
            Me.CommandList.ClearRelatedTasks()
            Me.CommandList.AddRelatedTask(Me.FAQCenterCommand)
            If Me.CommGroup IsNot Nothing Then
                Me.CommandList.AddRelatedTask(CommGroup.GroupCommand)
            End If
            Me.CommandList.RefreshRelatedTaskList()
        End Sub
        Private Sub StopExamCommand_Execute() Handles StopExamCommand.Execute
            Me.StopExamCommand_ExecuteAfterDrag(Me.Roomview.GetSelectedCommSockets)
        End Sub


        Private Sub ResultsCommand_ExecuteAfterDrag(ByVal SelPCs As Extensions.Collections.List) Handles ResultsCommand.ExecuteAfterDrag
            Me.ResultsCommand_Execute()
        End Sub
        ''' <summary>
        ''' The result list is reloaded from disk each time the form is shown.
        ''' </summary>
        Private Sub ResultsCommand_Execute() Handles ResultsCommand.Execute

            If Me.ResultsForm Is Nothing Then
                Me.ResultsForm = New ResultsForm(Me)
            End If
            Me.SoftPlugin.AddContent(SoftWare.SoftPlugin.ContentTypeEnum.Plugin, Me.ResultsForm)
            Me.ResultsForm.RefreshResultList()
            Me.CommandList.ClearRelatedTasks()
            Me.CommandList.AddRelatedTask(Me.FAQCenterCommand)
            If Me.CommGroup IsNot Nothing Then
                Me.CommandList.AddRelatedTask(Me.CommGroup.GroupCommand)
            End If
            Me.CommandList.RefreshRelatedTaskList()
        End Sub
    End Class
End Namespace
