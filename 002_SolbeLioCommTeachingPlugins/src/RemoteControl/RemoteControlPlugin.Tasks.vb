Imports SolbeLio.CommTeaching.PluginIFace
Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking
Imports SolbeLio.CommTeaching.Plugins.CommBase
Imports CommandListPlugin = SolbeLio.CommTeaching.Plugins.CommandList.CommandListPlugin

Namespace RemoteControl
    ''' <summary>
    ''' The teacher's side: the tasks that open the start panel (StartDemo, in demo or remote
    ''' control mode, or with the extended options preset) and the stop panel (StopDemosPanel),
    ''' the help topic and the group plugin the stop panel names the computers by.
    ''' </summary>
    Partial Public NotInheritable Class RemoteControlPlugin

        Friend HelpPlug As Help.HelpPlugin
        Friend RCPStartDemo As Help.HelpContent
        Friend CommGroup As Global.SolbeLio.CommTeaching.Plugins.CommGroup.CommGroupPlugin
        Private WithEvents StartDemoForm As StartDemo
        Private WithEvents StopDemosForm As StopDemosPanel

        Private Sub AddTasks()
            CommandList = CType(PluginInterface.GetPlugin(CommandListPlugin.DefaultName), CommandListPlugin)
            StartDemoForm = New StartDemo(Me)
            StopDemosForm = New StopDemosPanel(Me)
            CmdStartDemo = New CommandListPlugin.Command("Demonstration starten", "Kommunikation", _
                "Zeigt den Bildschirm eines Computers auf anderen Computern an.", _
                CommandListPlugin.Command.IconTypeConstants.ItemSpecific, StartDemoForm.MainForm)
            CmdStartRC = New CommandListPlugin.Command("Fernsteuerung starten", "Kommunikation", _
                "Steuert einen Computer fern; sein Bildschirm wird auf diesem und weiteren Computern angezeigt.", _
                CommandListPlugin.Command.IconTypeConstants.ItemSpecific, StartDemoForm.MainForm)
            CmdStartExtendedDemo = New CommandListPlugin.Command("Erweiterte Demonstration starten", "Kommunikation", _
                "Startet eine Demonstration im Fenstermodus, aus der die Zuschauer aussteigen dürfen.", _
                CommandListPlugin.Command.IconTypeConstants.ItemSpecific, StartDemoForm.MainForm)
            CmdStopDemos = New CommandListPlugin.Command("Demonstrationen beenden", "Kommunikation", _
                "Beendet laufende Demonstrationen und Fernsteuerungen.", _
                CommandListPlugin.Command.IconTypeConstants.StopIcon, StopDemosForm.MainForm)
            CommandList.AddCommand(CmdStartDemo)
            CommandList.AddCommand(CmdStartRC)
            CommandList.AddCommand(CmdStartExtendedDemo)
            CommandList.AddCommand(CmdStopDemos)
        End Sub

        Private Sub RemoveTasks()
            CommandList.RemoveCommand(CmdStartDemo)
            CommandList.RemoveCommand(CmdStartRC)
            CommandList.RemoveCommand(CmdStartExtendedDemo)
            CommandList.RemoveCommand(CmdStopDemos)
            StartDemoForm.Dispose()
            StopDemosForm.Dispose()
            StartDemoForm = Nothing
            StopDemosForm = Nothing
            CommandList = Nothing
        End Sub

        Private Sub OtherPluginInserted(ByVal Plugin As Plugin)
            If TypeOf Plugin Is Help.HelpPlugin AndAlso SoftPlug.IsAdminSoftware Then
                HelpPlug = CType(Plugin, Help.HelpPlugin)
                RCPStartDemo = New Help.HelpContent("Demonstration oder Fernsteuerung starten", "Aufgaben\Kommunikation\Demonstration oder Fernsteuerung starten", _
                    Help.HelpContent.GetSupportFilesForFileName(SoftPlug.GetApplicationPath(), "Help\StartDemo.htm"))
                HelpPlug.AddContent(RCPStartDemo)
            End If
            If TypeOf Plugin Is Global.SolbeLio.CommTeaching.Plugins.CommGroup.CommGroupPlugin Then
                CommGroup = CType(Plugin, Global.SolbeLio.CommTeaching.Plugins.CommGroup.CommGroupPlugin)
            End If
        End Sub

        Private Sub OtherPluginBeforeRemove(ByVal Plugin As Plugin)
            If Plugin Is HelpPlug Then
                HelpPlug.RemoveContent(RCPStartDemo)
                HelpPlug = Nothing
                RCPStartDemo = Nothing
            End If
            If Plugin Is CommGroup Then CommGroup = Nothing
        End Sub

        ''' <summary>Fills the start panel's lists and sets its mode and StartDemo's own options before the task shows it.</summary>
        Private Sub PrepareStart(ByVal Demo As Boolean)
            StartDemoForm.StartDemo_Load()
            StartDemoForm.DoDemo.Checked = Demo
            StartDemoForm.DoRC.Checked = Not Demo
            StartDemoForm.IsStarted = False
            StartDemoForm.DemoimVollbildmodusstarten = True
            StartDemoForm.DieDemonehmerDürfenAusDerDemoAussteigen = False
            StartDemoForm.DieDemonehmerDürfenInDenVollbild_OderFenstermodusWechseln = True
            StartDemoForm.Reset()
        End Sub

        Private Sub CmdStartDemo_SelectionChanged(ByRef Cancel As Boolean) Handles CmdStartDemo.SelectionChanged
            PrepareStart(True)
        End Sub

        Private Sub CmdStartRC_SelectionChanged(ByRef Cancel As Boolean) Handles CmdStartRC.SelectionChanged
            PrepareStart(False)
        End Sub

        Private Sub CmdStartExtendedDemo_SelectionChanged(ByRef Cancel As Boolean) Handles CmdStartExtendedDemo.SelectionChanged
            PrepareStart(True)
            StartDemoForm.DemoimVollbildmodusstarten = False
            StartDemoForm.DieDemonehmerDürfenAusDerDemoAussteigen = True
            StartDemoForm.DieDemonehmerDürfenInDenVollbild_OderFenstermodusWechseln = True
        End Sub

        Private Sub CmdStopDemos_SelectionChanged(ByRef Cancel As Boolean) Handles CmdStopDemos.SelectionChanged
            StopDemosForm.ListDemos()
        End Sub

        Private Sub CmdShowHelp() Handles CmdStartDemo.ShowHelp, CmdStartRC.ShowHelp, CmdStartExtendedDemo.ShowHelp
            If HelpPlug IsNot Nothing Then HelpPlug.ShowContent(RCPStartDemo)
        End Sub

        ''' <summary>The start panel's "Starten": the session as chosen; the panel closes and offers the stop task.</summary>
        Private Sub StartDemoForm_StartDemo() Handles StartDemoForm.StartDemo
            With StartDemoForm
                StartUniDemo(.DemoUsers, .DemoTeacher, .LocalPCIsDemoGeberWasChosen, .LocalPCIsDemoViewerWasChosen, _
                             .LocalPCIsRemoteControlClientWasChosen, .RemoteControlClient IsNot Nothing, .RemoteControlClient, _
                             .DemoimVollbildmodusstarten, .DieDemonehmerDürfenAusDerDemoAussteigen, _
                             .DieDemonehmerDürfenInDenVollbild_OderFenstermodusWechseln)
                .IsStarted = False
                .cmdStart.FindForm.DialogResult = DialogResult.OK
            End With
            CommandList.ClearRelatedTasks()
            CommandList.AddRelatedTask(CmdStopDemos)
            CommandList.RefreshRelatedTaskList()
        End Sub

        Private Sub BasePlug_ComputerStateChanged(ByVal PC As CommSocket, ByVal ChangeType As BasePlugin.ComputerStateChangedEnumeration) Handles BasePlug.ComputerStateChanged
            If StartDemoForm Is Nothing Then Return
            Select Case ChangeType
                Case BasePlugin.ComputerStateChangedEnumeration.LoggedOn
                    StartDemoForm.PCadded(PC.OwnKey)
                Case BasePlugin.ComputerStateChangedEnumeration.Removed, BasePlugin.ComputerStateChangedEnumeration.LoggedOff
                    StartDemoForm.PCremoved(PC.OwnKey)
            End Select
        End Sub
    End Class
End Namespace
