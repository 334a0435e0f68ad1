Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking

Namespace Updater
    ''' <summary>
    ''' Updates the software. The teacher side shows frmUpdateClient from a task and lists the versions the
    ''' pupils' computers answer; the pupil side answers "GetInstalledVersion" (argument "Version") and
    ''' installs the patch that arrives as CommData "UpdatePC".
    ''' </summary>
    Public NotInheritable Class UpdatePlugin
        Inherits CommBase.PluginPrototypes.CommPluginPrototype

        Friend SoftPlug As SoftWare.SoftPlugin
        Friend BasePlug As CommBase.BasePlugin
        Friend Logging As Logging.LoggingPlugin
        Friend HelpPlug As Help.HelpPlugin
        Friend UpdateSoftware As Help.HelpContent
        Private CmdList As CommandList.CommandListPlugin
        Private UpdateForm As frmUpdateClient
        Private WithEvents UpdateCmd As CommandList.CommandListPlugin.Command

        Public Shared ReadOnly Property DefaultName() As String
            Get
                Return "SolbeLio.CommTeaching.Plugins.Updater.UpdatePlugin"
            End Get
        End Property

        Public Overrides ReadOnly Property Name() As String
            Get
                Return DefaultName
            End Get
        End Property

        Public Overrides ReadOnly Property GUIName() As String
            Get
                Return "Software aktualisieren"
            End Get
        End Property

        Public Overrides ReadOnly Property Description() As String
            Get
                Return "Aktualisiert " & CommBase.Localization.CurrentSoftwareName & " auf diesem und den Schülercomputern"
            End Get
        End Property

        Public Overrides Sub OnInsert()
            SoftPlug = CType(PluginInterface.GetPlugin(SoftWare.SoftPlugin.DefaultName), SoftWare.SoftPlugin)
            BasePlug = CType(PluginInterface.GetPlugin(CommBase.BasePlugin.DefaultName), CommBase.BasePlugin)
            Logging = CType(PluginInterface.GetPlugin(Global.SolbeLio.CommTeaching.Plugins.Logging.LoggingPlugin.DefaultName), Global.SolbeLio.CommTeaching.Plugins.Logging.LoggingPlugin)
            If SoftPlug.IsAdminSoftware Then
                CmdList = CType(PluginInterface.GetPlugin(CommandList.CommandListPlugin.DefaultName), CommandList.CommandListPlugin)
                UpdateCmd = New CommandList.CommandListPlugin.Command("Software aktualisieren", "System", _
                    "Sucht Updates für diesen und die verbundenen Computer und installiert sie.", _
                    CommandList.CommandListPlugin.Command.IconTypeConstants.AppIcon, Nothing)
                CmdList.AddCommand(UpdateCmd)
            End If
        End Sub

        Public Overrides Sub OnBeforeRemove()
            If SoftPlug.IsAdminSoftware Then
                CmdList.RemoveCommand(UpdateCmd)
                If UpdateForm IsNot Nothing Then
                    SoftPlug.RemoveContent(SoftWare.SoftPlugin.ContentTypeEnum.Form, UpdateForm)
                    UpdateForm.Dispose()
                    UpdateForm = Nothing
                End If
            End If
            If HelpPlug IsNot Nothing Then HelpPlug.RemoveContent(UpdateSoftware)
            HelpPlug = Nothing
        End Sub

        Public Overrides Sub OnOtherPluginInserted(ByVal Plugin As PluginIFace.Plugin)
            If Plugin.Name = Help.HelpPlugin.DefaultName AndAlso SoftPlug.IsAdminSoftware Then
                HelpPlug = Plugin
                UpdateSoftware = New Help.HelpContent("Software aktualisieren", "Aufgaben\System\Software aktualisieren", _
                    Help.HelpContent.GetSupportFilesForFileName(SoftPlug.GetApplicationPath(), "Help\UpdateSoftware.htm"))
                HelpPlug.AddContent(UpdateSoftware)
            End If
        End Sub

        Public Overrides Sub OnOtherPluginBeforeRemove(ByVal Plugin As PluginIFace.Plugin)
            If Plugin Is HelpPlug Then HelpPlug = Nothing
        End Sub

        ''' <summary>
        ''' Shows the window and asks every connected computer for its version.
        ''' </summary>
        Private Sub UpdateCmd_Execute() Handles UpdateCmd.Execute
            If UpdateForm Is Nothing Then UpdateForm = New frmUpdateClient(Me)
            SoftPlug.AddContent(SoftWare.SoftPlugin.ContentTypeEnum.Form, UpdateForm)
            UpdateForm.GetList()
        End Sub

        Private Sub UpdateCmd_ExecuteAfterDrag(ByVal SelPCs As Extensions.Collections.List) Handles UpdateCmd.ExecuteAfterDrag
            UpdateCmd_Execute()
        End Sub

        Public Overrides Sub ItemArrival(ByVal Item As CommTeachingSendableType, ByVal SenderSocket As CommSocket)
            Dim Cmd As Command = TryCast(Item, Command)
            If SoftPlug.IsAdminSoftware Then
                ' Column 0 is the computer's key, by which the window finds its socket.
                If Cmd IsNot Nothing AndAlso Cmd.CommandCode = "GetInstalledVersion" AndAlso UpdateForm IsNot Nothing Then
                    UpdateForm.ListView1.Items.Add(SenderSocket.OwnKey).SubItems.Add(Cmd.Arguments("Version").Value.ToString)
                End If
            ElseIf Cmd IsNot Nothing AndAlso Cmd.CommandCode = "GetInstalledVersion" Then
                Dim Version As String
                Try
                    Version = Extensions.MsiUpdater.GetVersionInstalled
                Catch ex As Exception
                    Version = "(n/a)"
                End Try
                SenderSocket.SendSomething(Command.FromData("GetInstalledVersion", Name, New Argument("Version", Version)), Cmd.Sender, Name)
            ElseIf TypeOf Item Is CommData AndAlso Item.ExtraInfo = "UpdatePC" Then
                Dim PatchFile As String = IO.Path.Combine(IO.Path.GetTempPath, Guid.NewGuid.ToString("N") & ".msp")
                IO.File.WriteAllBytes(PatchFile, DirectCast(Item, CommData).Buffer)
                UpdaterApp.InstallUpdate(PatchFile, True, Nothing)
            End If
        End Sub
    End Class
End Namespace
