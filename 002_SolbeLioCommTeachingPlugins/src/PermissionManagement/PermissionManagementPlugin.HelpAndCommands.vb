' Builds this plugin's help pages, its quick tasks and its command entries. AddHelp creates nine
' HelpContent pages from HTML files under the application's Help folder and registers them with
' HelpPlug. It then fills a new QuickTaskCollection whose entries depend on
' Localization.IsCommTeaching, pointing each task at one of those pages. SetupCmds creates the
' Command objects held in the WithEvents fields, restores the saved remote-execute history into
' the panel's combo box, and registers every command with CommandList. Both methods dereference
' HelpPlug, SoftPlug, CommandList and the panel forms, so those must already be set when they run.
Imports SolbeLio.CommTeaching.Plugins.CommandList.CommandListPlugin
Imports SolbeLio.CommTeaching.Plugins.CommBase.PluginPrototypes
Imports System.Data
Imports System.Text
Imports SolbeLio.CommTeaching.Plugins.CommBase
Imports System.Text.RegularExpressions
Imports SolbeLio.CommTeaching.Plugins.CommGroup
Imports SolbeLio.CommTeaching.Plugins.Help
Imports SolbeLio.CommTeaching.PluginInterface
Imports SolbeLio.CommTeaching.CommBaseLib
Imports SolbeLio.CommTeaching.Plugins.Roomview
Imports SolbeLio.CommTeaching.CommEngine

Namespace PermissionManagement
    Partial Public NotInheritable Class PermissionManagementPlugin
        Inherits CommPluginPrototype

#Region " Declaration "

        ''' <summary>
        ''' WithEvents lets Handles clauses in this class bind to these objects' events. Neither
        ''' Roomview nor CommGroup is assigned in the methods here.
        ''' </summary>
        Public WithEvents Roomview As RoomviewPlugin
        Friend WithEvents CommGroup As CommGroupPlugin
        ''' <summary>
        ''' Each command field is assigned in SetupCmds and is Nothing until then. A WithEvents
        ''' handler attaches only when its field is set, so command events cannot fire before
        ''' SetupCmds runs.
        ''' </summary>
        Friend WithEvents LogonUserCmd As Command
        Friend WithEvents ResetUserCmd As Command
        Friend WithEvents LockComputerCmd As Command
        ''' <summary>
        ''' UnLockComputerCmd, ExecuteCommandLineCmd and CmdViewFile are Private, while the other
        ''' commands are Friend. Only the Friend ones can be reached from other types in the
        ''' assembly.
        ''' </summary>
        Private WithEvents UnLockComputerCmd As Command
        Friend WithEvents StartProgramCmd As Command
        Private WithEvents ExecuteCommandLineCmd As Command
        Friend WithEvents StopProgramCmd As Command
        Friend WithEvents EditPermissions As Command
        Private WithEvents CmdViewFile As Command

#End Region

#Region " Noninteractive help "

        ''' <summary>
        ''' Each page is built from a title, a backslash-separated topic path string, and the
        ''' support files that GetSupportFilesForFileName finds for an HTML file relative to
        ''' SoftPlug.GetApplicationPath. The pages are kept in fields so that the quick tasks
        ''' created below can refer to them.
        ''' </summary>
        Private Sub AddHelp()
            'create help contents

            'How to use the program launcher?
            UseProgramLauncher = New HelpContent("Programmstarter verwenden", _
                                                 "Aufgaben\Programmstarter\Programmstarter verwenden", _
                                                 HelpContent.GetSupportFilesForFileName(SoftPlug.GetApplicationPath, "Help\StartAndstopProgram.htm"))

            'How can I view the shared folder's content?
            ViewFiles = New HelpContent("Freigegebene Dateien einsehen", _
                                        "Aufgaben\Ordnerfreigabe\Freigegebene Dateien einsehen", _
                                         HelpContent.GetSupportFilesForFileName(SoftPlug.GetApplicationPath, "Help\ViewFiles.htm"))

            'How to lock and unlock computers
            LockComputerHelp = New HelpContent("Computer sperren und freigeben", _
                                               "Aufgaben\Sicherheit\Computer sperren und freigeben", _
                                               HelpContent.GetSupportFilesForFileName(SoftPlug.GetApplicationPath, "Help\LockAndUnlockComputer.htm"))

            'How does Teacher Tools' permission management system work?
            PMGeneralInfo = New HelpContent("Allgemeines zum Rechtemanagement", _
                                            "Aufgaben\Rechtemanagement\Allgemeines zum Rechtemanagement", _
                                            HelpContent.GetSupportFilesForFileName(SoftPlug.GetApplicationPath, "Help\GeneralInfo.htm"))

            'Create and delete rights sets
            CreateSets = New HelpContent("Berechtigungen erstellen und löschen", _
                                         "Aufgaben\Rechtemanagement\Berechtigungen erstellen und löschen", _
                                         HelpContent.GetSupportFilesForFileName(SoftPlug.GetApplicationPath, "Help\CreateRightsSet.htm"))


            'Set and reset rights sets
            SetSets = New HelpContent("Berechtigungen setzen und zurücksetzen", _
                                      "Aufgaben\Rechtemanagement\Berechtigungen setzen und zurücksetzen", _
                                      HelpContent.GetSupportFilesForFileName(SoftPlug.GetApplicationPath, "Help\SetRights.htm"))

            'Set and reset rights sets via the group management
            SetSetsWithGroupMgr = New HelpContent("Berechtigungen mit der Gruppenverwaltung setzen", _
                                      "Aufgaben\Rechtemanagement\Berechtigungen mit der Gruppenverwaltung setzen", _
                                      HelpContent.GetSupportFilesForFileName(SoftPlug.GetApplicationPath, "Help\SetRightsByCommGroup.htm"))

            'How to provide an Internet connection for your participants
            SetupInternet = New HelpContent("Internetfreigabe einrichten", _
                                            "Aufgaben\Rechtemanagement\Internetfreigabe einrichten", _
                                            HelpContent.GetSupportFilesForFileName(SoftPlug.GetApplicationPath, "Help\InternetSetup.htm"))

            'How to set up folder sharing
            SetupFolderSharing = New HelpContent("Ordnerfreigabe einrichten", _
                                                 "Aufgaben\Rechtemanagement\Ordnerfreigabe einrichten", _
                                                 HelpContent.GetSupportFilesForFileName(SoftPlug.GetApplicationPath, "Help\FolderSetup.htm"))

            'Add help contents to the help plugin
            HelpPlug.AddContent(UseProgramLauncher)
            ' The pages are registered in a different order from the one they were created in.
            ' LockComputerHelp and ViewFiles are built early but added last.
            HelpPlug.AddContent(PMGeneralInfo)
            HelpPlug.AddContent(CreateSets)
            HelpPlug.AddContent(SetSets)
            HelpPlug.AddContent(SetSetsWithGroupMgr)
            HelpPlug.AddContent(SetupInternet)
            HelpPlug.AddContent(SetupFolderSharing)
            HelpPlug.AddContent(LockComputerHelp)
            HelpPlug.AddContent(ViewFiles)

            'define quick tasks
            QuickTasks = New QuickTaskCollection
            'Set up this computer's security
            If (Localization.IsCommTeaching) Then
                ' The same task is repeated with only the first argument changing, while caption,
                ' help page and topic ID stay the same. For example, "Computer absichern" appears
                ' four times, each time with PMGeneralInfo and SecureComputer.
                QuickTasks.Add(New QuickTask("Unterricht", "Einrichtung", "Computer absichern", PMGeneralInfo, QuickTask.TopicIDConstants.SecureComputer))
                QuickTasks.Add(New QuickTask("Seminar", "Einrichtung", "Computer absichern", PMGeneralInfo, QuickTask.TopicIDConstants.SecureComputer))
                QuickTasks.Add(New QuickTask("Training", "Einrichtung", "Computer absichern", PMGeneralInfo, QuickTask.TopicIDConstants.SecureComputer))
                QuickTasks.Add(New QuickTask("Helpdesk", "Einrichtung", "Computer absichern", PMGeneralInfo, QuickTask.TopicIDConstants.SecureComputer))
                'Enable Internet sharing
                QuickTasks.Add(New QuickTask("Unterricht", "Kommunikation/Teamwork", "Internet freigeben", SetupInternet, QuickTask.TopicIDConstants.EnableInternetSharing))
                ' Internet sharing, folder sharing and the program launcher get three entries each
                ' in this branch. They have no Helpdesk entry, unlike the security task above.
                QuickTasks.Add(New QuickTask("Seminar", "Kommunikation/Teamwork", "Internet freigeben", SetupInternet, QuickTask.TopicIDConstants.EnableInternetSharing))
                QuickTasks.Add(New QuickTask("Training", "Kommunikation/Teamwork", "Internet freigeben", SetupInternet, QuickTask.TopicIDConstants.EnableInternetSharing))
                'Create a shared folder
                QuickTasks.Add(New QuickTask("Unterricht", "Kommunikation/Teamwork", "Ordner freigeben", SetupFolderSharing, QuickTask.TopicIDConstants.CreateSharedFolder))
                QuickTasks.Add(New QuickTask("Seminar", "Kommunikation/Teamwork", "Ordner freigeben", SetupFolderSharing, QuickTask.TopicIDConstants.CreateSharedFolder))
                QuickTasks.Add(New QuickTask("Training", "Kommunikation/Teamwork", "Ordner freigeben", SetupFolderSharing, QuickTask.TopicIDConstants.CreateSharedFolder))
                'Execute programs centrally
                QuickTasks.Add(New QuickTask("Unterricht", "Kommunikation/Teamwork", "Programme zentral starten", UseProgramLauncher, QuickTask.TopicIDConstants.StartProgramCentrally))
                QuickTasks.Add(New QuickTask("Seminar", "Kommunikation/Teamwork", "Programme zentral starten", UseProgramLauncher, QuickTask.TopicIDConstants.StartProgramCentrally))
                QuickTasks.Add(New QuickTask("Training", "Kommunikation/Teamwork", "Programme zentral starten", UseProgramLauncher, QuickTask.TopicIDConstants.StartProgramCentrally))
            Else
                'Set up the computer's security
                QuickTasks.Add(New QuickTask("Administration", "Einrichtung", "Computer schützen", PMGeneralInfo, QuickTask.TopicIDConstants.SecureComputer))
                QuickTasks.Add(New QuickTask("Teamwork", "Einrichtung", "Computer schützen", PMGeneralInfo, QuickTask.TopicIDConstants.SecureComputer))
                QuickTasks.Add(New QuickTask("Kommunikation", "Einrichtung", "Computer schützen", PMGeneralInfo, QuickTask.TopicIDConstants.SecureComputer))
                QuickTasks.Add(New QuickTask("Meeting", "Einrichtung", "Computer schützen", PMGeneralInfo, QuickTask.TopicIDConstants.SecureComputer))
                'Enable Internet sharing
                QuickTasks.Add(New QuickTask("Kommunikation", "Kommunikation", "Internet freigeben", SetupInternet, QuickTask.TopicIDConstants.EnableInternetSharing))
                QuickTasks.Add(New QuickTask("Meeting", "Kommunikation", "Internet freigeben", SetupInternet, QuickTask.TopicIDConstants.EnableInternetSharing))
                QuickTasks.Add(New QuickTask("Teamwork", "Kommunikation", "Internet freigeben", SetupInternet, QuickTask.TopicIDConstants.EnableInternetSharing))
                'Create a shared folder
                QuickTasks.Add(New QuickTask("Teamwork", "Teamwork", "Dateien austauschen", SetupFolderSharing, QuickTask.TopicIDConstants.ShareFolder))
                ' The Teamwork entry above uses the category "Teamwork" and ShareFolder. The
                ' Meeting and Kommunikation entries use "Kommunikation" and CreateSharedFolder.
                QuickTasks.Add(New QuickTask("Meeting", "Kommunikation", "Dateien austauschen", SetupFolderSharing, QuickTask.TopicIDConstants.CreateSharedFolder))
                QuickTasks.Add(New QuickTask("Kommunikation", "Kommunikation", "Dateien austauschen", SetupFolderSharing, QuickTask.TopicIDConstants.CreateSharedFolder))
                'Execute programs centrally
                QuickTasks.Add(New QuickTask("Teamwork", "Teamwork", "Gemeinsam mit Programmen arbeiten", UseProgramLauncher, QuickTask.TopicIDConstants.WorkWithPrograms))
                'Secure Teacher Tools
                QuickTasks.Add(New QuickTask("Administration", "Sicherheit", "Berechtigungen erstellen/verwalten", CreateSets, QuickTask.TopicIDConstants.CreateRightsSet))
                QuickTasks.Add(New QuickTask("Administration", "Sicherheit", "Berechtigungen Computern zuweisen", SetSets, QuickTask.TopicIDConstants.GiveRightsSetToComputers))
                QuickTasks.Add(New QuickTask("Administration", "Sicherheit", "Berechtigungen Benutzern zuweisen", SetSetsWithGroupMgr, QuickTask.TopicIDConstants.GiveRightstToUsers))
            End If

            'Add quick tasks
            HelpPlug.AddQuickTasks(QuickTasks)
        End Sub

#End Region

#Region " Commands "

        ''' <summary>
        ''' The order matters. The command objects must exist before they are added to CommandList,
        ''' and the remote-execute panel must exist before its combo box is filled.
        ''' </summary>
        Private Sub SetupCmds()
            'Rights management
            LogonUserCmd = New Command("Berechtigungen setzen", "Rechtemanagement", "Überträgt die oben ausgewählte Berechtigung auf alle in der Raumansicht markierten Computer mit sofortiger Wirkung.", Command.IconTypeConstants.standard, MyfrmSetCmdPanel.MainForm)
            'Reset rights
            ResetUserCmd = New Command("Berechtigungen zurücksetzen", "Rechtemanagement", "Setzt auf allen in der Raumansicht markierten Computern die Rechte zurück.", Command.IconTypeConstants.danger, Nothing)

            'Lock computer
            LockComputerCmd = New Command("Computer sperren", "Sicherheit", "Sperrt auf allen in der Raumansicht markierten Computern Tastatur, Maus und Bildschirm (optional).", Command.IconTypeConstants.standard, MyfrmLockComputerPanel.MainForm)
            UnLockComputerCmd = New Command("Computer freigeben", "Sicherheit", "Gibt auf allen in der Raumansicht markierten Computern die Tastatur, Maus und Bildschirm wieder frei.", Command.IconTypeConstants.danger, Nothing)

            'Start and stop programs
            StartProgramCmd = New Command("Programm starten", "Programmstarter", "Startet auf den in der Raumansicht markierten Rechnern ein Programm ihrer Wahl.", Command.IconTypeConstants.standard, MyfrmStartProgramForm.MainForm)
            ' The doubled quotes put literal quotation marks into the description text.
            StopProgramCmd = New Command("Programmstarter beenden", "Programmstarter", _
                "Beendet das Neustarten der Programme, die mit ""Programm starten "" gestartet wurden und beendet den Programmstarter.", Command.IconTypeConstants.danger, Nothing)

            'Execute command
            RemoteExecuterPanel = New RemoteExecutePanel(Me)

            'load last executed shell commands
            Dim buffer As Byte()
            ' buffer starts as Nothing. The check below skips the history when nothing is loaded
            ' under the key "LastExecutedShellCommands" for this plugin's Name.
            SoftPlug.LoadFromConfig(buffer, Name, "LastExecutedShellCommands")

            'display them in a combo box
            If Not buffer Is Nothing Then
                ' The bytes are decoded as UTF-16 (Encoding.Unicode) and split on the regex
                ' "\r\n", so only CR followed by LF separates entries. For example,
                ' "dir\r\nipconfig\r\n" yields "dir", "ipconfig" and a trailing "". Lines ending
                ' in a bare LF stay joined in one entry.
                Dim lines As String() = System.Text.RegularExpressions.Regex.Split(System.Text.Encoding.Unicode.GetString(buffer), "\r\n")
                Dim line As String
                ' Each non-empty line becomes one combo box item, in stored order. Duplicates are
                ' not filtered, and the empty trailing piece from a final CRLF is dropped by the
                ' check inside the loop.
                For Each line In lines
                    'add anything thats in the buffer to the combo box
                    If line <> "" Then RemoteExecuterPanel.ComboBox1.Items.Add(line)
                Next
            End If

            ' ExecuteCommandLineCmd uses its caption as its description too. It is created after
            ' the history is loaded, so its panel already shows the restored entries.
            ExecuteCommandLineCmd = New Command("Kommando ausführen", "Programmstarter", "Kommando ausführen", Command.IconTypeConstants.standard, RemoteExecuterPanel.MainForm)

            'Edit permissions
            EditPermissions = New Command("Berechtigungen bearbeiten", "Rechtemanagement", "Ermöglicht Ihnen das Bearbeiten der Berechtigungen.", Command.IconTypeConstants.information, Nothing)

            'View files
            CmdViewFile = New Command("Dateien einsehen", "Ordnerfreigabe", "Öffnet den freigegebenen Hauptordner zur Einsicht in einem neuen Fenster.", Command.IconTypeConstants.open, Nothing)

            'register commands
            CommandList.AddCommand(EditPermissions)
            ' Only EditPermissions and LogonUserCmd are added as related tasks as well as
            ' commands. RefreshRelatedTaskList is called once, after both have been added.
            CommandList.AddRelatedTask(EditPermissions)

            CommandList.AddCommand(LogonUserCmd)
            CommandList.AddRelatedTask(LogonUserCmd)
            CommandList.RefreshRelatedTaskList()


            ' The remaining commands are only added with AddCommand, not as related tasks, and
            ' they are registered in this order.
            CommandList.AddCommand(ResetUserCmd)
            CommandList.AddCommand(LockComputerCmd)
            CommandList.AddCommand(UnLockComputerCmd)
            CommandList.AddCommand(ExecuteCommandLineCmd)
            CommandList.AddCommand(StartProgramCmd)
            CommandList.AddCommand(StopProgramCmd)
            ' CmdViewFile is registered last. Like the other commands with no panel form, it is
            ' created with Nothing as its form.
            CommandList.AddCommand(CmdViewFile)
        End Sub


#End Region

    End Class
End Namespace
