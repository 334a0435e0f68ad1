' Shows the exam results that group members have handed in as a two-level tree, and opens a result
' file the user picks. RefreshResultList rebuilds the tree from the folder set in the plugin: it
' adds one root node per member subfolder and one child node per file, and stores each file's path
' in the child's Tag. The button handler later reads that Tag. The results path, the group,
' logging and help all come from the plugin passed to the constructor.
Imports SolbeLio.CommTeaching.Extensions
Imports SolbeLio.CommTeaching.Plugins.Logging

Namespace CommLearning.ExamWriter
    Partial Friend NotInheritable Class ResultsForm
        ''' <summary>
        ''' Plugin that owns this form and supplies the results folder, the member group, the logger
        ''' and the help plugin.
        ''' </summary>
        Private Connection As CommLearningPlugin

        Public Sub New(ByVal Connection As CommLearningPlugin)
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call
            Me.Connection = Connection
        End Sub

        ''' <summary>
        ''' The checks run in this order because only child nodes carry a file path in Tag, while
        ''' root nodes only name a member.
        ''' </summary>
        Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
            If Results.Nodes.Count = 0 Then
                MsgBox("Es wurden noch keine Resultate empfangen.", MsgBoxStyle.Information, "Keine Resultate")
            ElseIf Results.SelectedNode Is Nothing Then
                MsgBox("Sie haben kein Element ausgewählt. Bitte wählen Sie zuerst ein Element aus.", MsgBoxStyle.Information, "Kein Element gewählt.")
            ElseIf Results.SelectedNode.Parent Is Nothing Then
                MsgBox("Sie müssen ein Untereintrag zu einem Benutzer auswählen, nicht aber einen Benutzer.", MsgBoxStyle.Information, "Falsche Auswahl")
            Else
                ProgramLauncher.ShellExecute(Nothing, Results.SelectedNode.Tag.ToString, "", "", True)
            End If
        End Sub

        Friend Sub RefreshResultList()
            ' An unset path means no results folder is configured, so the existing tree is left
            ' untouched instead of being cleared.
            If Connection.ExamWriterPath = "" Then Exit Sub
            Me.Results.BeginUpdate()
            Try

                Me.Results.Nodes.Clear()
                Dim DirInfo As New System.IO.DirectoryInfo(Connection.ExamWriterPath)
                For Each dir As System.IO.DirectoryInfo In DirInfo.GetDirectories
                    Dim Files As System.IO.FileInfo() = dir.GetFiles
                    If Files.Length > 0 Then
                        Dim Gruppenmitglied As String = dir.Name
                        ' A subfolder is shown only if it holds at least one file and its name is
                        ' a current group member. A folder whose name is not in CommGroup is
                        ' skipped, and with no group nothing is listed.
                        If Connection.CommGroup IsNot Nothing AndAlso Connection.CommGroup.ContainsMember(Gruppenmitglied) Then
                            For Each File As System.IO.FileInfo In Files
                                Dim Institute As String = Gruppenmitglied
                                Dim ExistierendesInstitut As Boolean = False
                                Dim BereitHineingetan As TreeNode
                                ' Reuses this member's root node so that all of its files share
                                ' one parent, and the first file creates that node in the Else
                                ' branch.
                                For Each knoten As TreeNode In Me.Results.Nodes
                                    If knoten.Text = Institute Then
                                        ExistierendesInstitut = True
                                        BereitHineingetan = knoten
                                        Exit For
                                    End If
                                Next
                                'Pfad soll immer mit Schlusszeichen übergeben werden.
                                Dim strPath As String = dir.FullName
                                If Not strPath.EndsWith("\") Then strPath += "\"

                                'Checken ob es bereits existiert
                                If ExistierendesInstitut Then
                                    Dim schonvorhanden As TreeNode = Nothing
                                    ' If a node with this file name is already listed, the last
                                    ' match is removed and a new node is appended, so the entry
                                    ' moves to the end.
                                    For Each kn As TreeNode In BereitHineingetan.Nodes
                                        If kn.Text = File.Name Then
                                            schonvorhanden = kn
                                        End If
                                    Next
                                    If Not schonvorhanden Is Nothing Then
                                        schonvorhanden.Remove()
                                    End If
                                    BereitHineingetan.Nodes.Add(File.Name).Tag = strPath + "\" + File.Name
                                Else
                                    Me.Results.Nodes.Add(Institute).Nodes.Add(File.Name).Tag = strPath + "\" + File.Name
                                End If
                            Next
                        End If
                    End If
                Next
                Me.Results.ExpandAll()
            Catch ex As Exception
                ' Any error while listing, such as a missing folder, is logged together with the
                ' configured path. Nodes added before the failure stay in the tree, and Finally
                ' still calls EndUpdate to balance BeginUpdate.
                Connection.Logging.Log(LoggingPlugin.ErrorImportance.HR_Fehler, LoggingPlugin.ErrorType.Laufzeitfehler, LoggingPlugin.ErrorSource.Plugin, "Der Ordner in dem die Resultate gespeichert wurden, konnte nicht aufgelistet werden.", "Überprüfen Sie mit der Aufgabe ""Test schreiben"", ob der Ordnerpfad korrekt ist: " + Connection.ExamWriterPath, 0, Connection.Name, "N/A")
            Finally
                Me.Results.EndUpdate()
            End Try
        End Sub

        Private Sub HelpControl1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpControl1.Click
            ' Without a help plugin, the user is told how to add one. Otherwise, help for the exam
            ' writer is shown.
            If Connection.HelpPlug Is Nothing Then
                MsgBox("Die Hilfe ist nicht verfügbar, bitte wenden Sie sich an Ihren Administrator oder fügen Sie das Hilfe- Plugin mit dem Pluginmanager unter ""Extras"", ""Optionen..."" unter ""Plugins"" ein.", MsgBoxStyle.Critical, "Hilfe nicht verfügbar")
            Else : Connection.HelpPlug.ShowContent(Connection.UseExamWriter)
            End If
        End Sub
    End Class
End Namespace
