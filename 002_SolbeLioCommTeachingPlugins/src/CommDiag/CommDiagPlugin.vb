Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking

Namespace CommDiag
    ''' <summary>
    ''' Diagnosis of the pupils' computers. The teacher side shows DiagMainForm from a task and
    ''' colours its rows from the answers; the pupil side answers the form's three queries with the
    ''' same command code and an argument "Result".
    ''' </summary>
    Public NotInheritable Class CommDiagPlugin
        Inherits CommBase.PluginPrototypes.CommPluginPrototype

        Friend WithEvents SoftPlug As SoftWare.SoftPlugin
        Friend BasePlug As CommBase.BasePlugin
        Friend HelpPlug As Help.HelpPlugin
        Friend StartDiagnosis As Help.HelpContent
        Private CmdList As CommandList.CommandListPlugin
        Private DiagForm As DiagMainForm
        Private WithEvents DiagCmd As CommandList.CommandListPlugin.Command

        ''' <summary>
        ''' The rows of the current run, keyed by computer name.
        ''' </summary>
        Public Results As New SortedList

        Private Const SecurityKey As String = "Software\SolbeLio\CommTeaching\2.0\Security\MainUser"

        Public Shared ReadOnly Property DefaultName() As String
            Get
                Return "SolbeLio.CommTeaching.Plugins.CommDiag.CommDiagPlugin"
            End Get
        End Property

        Public Overrides ReadOnly Property Name() As String
            Get
                Return DefaultName
            End Get
        End Property

        Public Overrides ReadOnly Property GUIName() As String
            Get
                Return "Diagnose"
            End Get
        End Property

        Public Overrides ReadOnly Property Description() As String
            Get
                Return "Überprüft die Schülercomputer und erstellt einen Fehlerbericht"
            End Get
        End Property

        Public Overrides Sub OnInsert()
            SoftPlug = CType(PluginInterface.GetPlugin(SoftWare.SoftPlugin.DefaultName), SoftWare.SoftPlugin)
            BasePlug = CType(PluginInterface.GetPlugin(CommBase.BasePlugin.DefaultName), CommBase.BasePlugin)
            If SoftPlug.IsAdminSoftware Then
                CmdList = CType(PluginInterface.GetPlugin(CommandList.CommandListPlugin.DefaultName), CommandList.CommandListPlugin)
                DiagCmd = New CommandList.CommandListPlugin.Command("Diagnose", "System", _
                    "Überprüft die in der Raumansicht markierten Computer und erstellt einen Fehlerbericht.", _
                    CommandList.CommandListPlugin.Command.IconTypeConstants.AppIcon, Nothing)
                CmdList.AddCommand(DiagCmd)
            End If
        End Sub

        Public Overrides Sub OnBeforeRemove()
            If SoftPlug.IsAdminSoftware Then
                CmdList.RemoveCommand(DiagCmd)
                If DiagForm IsNot Nothing Then
                    SoftPlug.RemoveContent(SoftWare.SoftPlugin.ContentTypeEnum.MDIForm, DiagForm)
                    DiagForm.Dispose()
                    DiagForm = Nothing
                End If
            End If
            If HelpPlug IsNot Nothing Then HelpPlug.RemoveContent(StartDiagnosis)
            HelpPlug = Nothing
        End Sub

        Public Overrides Sub OnOtherPluginInserted(ByVal Plugin As PluginIFace.Plugin)
            If Plugin.Name = Help.HelpPlugin.DefaultName AndAlso SoftPlug.IsAdminSoftware Then
                HelpPlug = Plugin
                StartDiagnosis = New Help.HelpContent("Diagnose durchführen", "Aufgaben\System\Diagnose", _
                    Help.HelpContent.GetSupportFilesForFileName(SoftPlug.GetApplicationPath(), "Help\Diagnosis.htm"))
                HelpPlug.AddContent(StartDiagnosis)
            End If
        End Sub

        Public Overrides Sub OnOtherPluginBeforeRemove(ByVal Plugin As PluginIFace.Plugin)
            If Plugin Is HelpPlug Then HelpPlug = Nothing
        End Sub

        Private Sub DiagCmd_Execute() Handles DiagCmd.Execute
            If DiagForm Is Nothing Then
                DiagForm = New DiagMainForm(CType(PluginInterface.GetPlugin(Roomview.RoomviewPlugin.DefaultName), Roomview.RoomviewPlugin), Me)
            End If
            SoftPlug.AddContent(SoftWare.SoftPlugin.ContentTypeEnum.MDIForm, DiagForm)
        End Sub

        Private Sub DiagCmd_ExecuteAfterDrag(ByVal SelPCs As Extensions.Collections.List) Handles DiagCmd.ExecuteAfterDrag
            DiagCmd_Execute()
        End Sub

        ''' <summary>
        ''' The report's link closes the browser.
        ''' </summary>
        Private Sub SoftPlug_BeforeBrowserNavigate(ByVal DestURL As String, ByRef Cancel As Boolean) Handles SoftPlug.BeforeBrowserNavigate
            If DestURL IsNot Nothing AndAlso DestURL.StartsWith("cl://HIDEDIAGNOSTICS", StringComparison.OrdinalIgnoreCase) Then
                Cancel = True
                SoftPlug.HideMDIBrowser()
            End If
        End Sub

        Public Overrides Sub ItemArrival(ByVal Item As CommTeachingSendableType, ByVal SenderSocket As CommSocket)
            Dim Cmd As Command = TryCast(Item, Command)
            If Cmd Is Nothing Then Return
            If SoftPlug.IsAdminSoftware Then
                ShowAnswer(Cmd, SenderSocket.OwnKey)
            Else
                Dim Result As String
                Select Case Cmd.CommandCode
                    Case "ApplyList"
                        ' Only compared: unlike SoftPlugin's "ApplyList", nothing is removed here.
                        Result = ""
                        For Each Needed As String In Split(Cmd.Arguments("Plugins").Value.ToString, ";")
                            If Needed <> "" AndAlso Not PluginInterface.ContainsPlugin(Needed) Then Result &= Needed & ";"
                        Next
                    Case "IsAdminPWSet"
                        Dim Key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(SecurityKey)
                        Result = CStr(Key IsNot Nothing AndAlso Key.GetValue("UserName", Nothing) IsNot Nothing AndAlso Key.GetValue("UserPassword", Nothing) IsNot Nothing)
                        If Key IsNot Nothing Then Key.Close()
                    Case "IsService"
                        Result = CStr(SoftPlug.InService)
                    Case Else
                        Return
                End Select
                SenderSocket.SendSomething(Command.FromData(Cmd.CommandCode, Name, New Argument("Result", Result)), Cmd.Sender, Name)
            End If
        End Sub

        ''' <summary>
        ''' Colours the cell of the answer in the row of the computer: 3 plugins, 4 security
        ''' password, 5 service. Only red and yellow cells go into the report.
        ''' </summary>
        Private Sub ShowAnswer(ByVal Cmd As Command, ByVal Computer As String)
            Dim LI As ListViewItem = TryCast(Results(Computer), ListViewItem)
            If LI Is Nothing OrElse LI.SubItems.Count < 6 Then Return
            Dim Result As String = Cmd.Arguments("Result").Value.ToString
            Select Case Cmd.CommandCode
                Case "ApplyList"
                    If Result = "" Then
                        SetCell(LI, 3, "Vorhanden", Color.LimeGreen)
                    Else
                        SetCell(LI, 3, "Unvollständig", Color.Red)
                    End If
                Case "IsAdminPWSet"
                    If CBool(Result) Then
                        SetCell(LI, 4, "Gesetzt", Color.LimeGreen)
                    Else
                        SetCell(LI, 4, "Nicht gesetzt", Color.Yellow)
                    End If
                Case "IsService"
                    If CBool(Result) Then
                        SetCell(LI, 5, "Als Dienst", Color.LimeGreen)
                    Else
                        SetCell(LI, 5, "Kein Dienst", Color.Red)
                    End If
            End Select
        End Sub

        Private Shared Sub SetCell(ByVal LI As ListViewItem, ByVal Index As Integer, ByVal Text As String, ByVal BackColor As Color)
            LI.SubItems(Index).Text = Text
            LI.SubItems(Index).BackColor = BackColor
        End Sub
    End Class
End Namespace
