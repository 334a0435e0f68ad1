Imports System.IO
Imports System.Net
Imports System.Threading
Imports System.Windows.Forms
Imports SolbeLio.CommTeaching.PluginIFace
Imports SolbeLio.CommTeaching.Engine.Networking
Imports SolbeLio.CommTeaching.Extensions
Imports SolbeLio.CommTeaching.Plugins.CommBase
Imports SolbeLio.CommTeaching.Plugins.CommandList
Imports SolbeLio.CommTeaching.Plugins.Logging
Imports SolbeLio.CommTeaching.Plugins.SoftWare
Imports SolbeLio.CommTeaching.Plugins.Updater
Imports WindowsInstaller
Imports Xunit

''' <summary>
''' Updates through UpdatePlugin and MsiUpdater on a teacher and a pupil host linked on 127.0.0.1, with the
''' update server's and Windows Installer's stand-ins.
''' </summary>
Public Class UpdaterTests

    Private Shared Function Host(ByVal Teacher As Boolean) As PluginInterface
        Dim Iface As New PluginInterface
        Iface.AddPluginByReference(New SoftPlugin(Teacher, Not Teacher))
        Iface.AddPluginByReference(New BasePlugin)
        Iface.AddPluginByReference(New LoggingPlugin)
        If Teacher Then Iface.AddPluginByReference(New CommandListPlugin)
        Iface.AddPluginByReference(New UpdatePlugin)
        Return Iface
    End Function

    Private Shared Sub Click(ByVal Form As Control, ByVal Button As String)
        GetType(Button).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Form.Controls.Find(Button, True)(0), New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>A patch server on Port for a product installed at 2.0.1000, with a patch to 2.0.1100; its folder.</summary>
    Private Shared Function Serve(ByVal Port As Integer, ByRef Server As HttpListener) As String
        Dim Dir As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Dir)
        Installer.RecordFile = Path.Combine(Dir, "record")
        File.WriteAllText(Installer.RecordFile, Localization.GetMsiProductCode & "=2.0.1000")
        File.WriteAllText(Path.Combine(Dir, "2.0.1000.msp"), "ProductVersion=2.0.1100")
        Server = UpdateServer.Start(Port, Dir)
        MsiUpdater.UpdateServer = "http://127.0.0.1:" & Port & "/"
        Return Dir
    End Function

    <Fact>
    Public Sub VersionsAreListedAWrongHashIsRefusedAndThePupilInstallsThePatch()
        PortServant.StandardPort = 25541
        PortServant.AuthPort = 25542
        PortServant.DiscoveryGroup = "127.0.0.1"
        Dim Server As HttpListener = Nothing, Dir As String = Serve(25543, Server)
        Dim Pupil As PluginInterface = Host(False), Teacher As PluginInterface = Host(True)
        Dim Asking As New Thread(Sub()
                                     ' The download's proxy question: direct, kept for the session.
                                     Do
                                         For Each F As Form In Application.OpenForms.Cast(Of Form).ToArray
                                             If F.Text = "Download" AndAlso F.Visible Then LoopWindow.InvokeOn(F, New MethodInvoker(Sub()
                                                                                                                        CType(F.Controls.Find("chkSaveSettings", True)(0), CheckBox).Checked = True
                                                                                                                        F.DialogResult = DialogResult.OK
                                                                                                                    End Sub))
                                         Next
                                         Thread.Sleep(100)
                                     Loop
                                 End Sub)
        Asking.IsBackground = True
        Asking.Start()
        Try
            Dim Base As BasePlugin = Teacher.GetPlugin(BasePlugin.DefaultName), Soft As SoftPlugin = Teacher.GetPlugin(SoftPlugin.DefaultName)
            Dim Form As Control = Nothing
            AddHandler Soft.OnDoAddContent, Sub(T As SoftPlugin.ContentTypeEnum, C As Object) If Form Is Nothing Then Form = C
            Base.AddComputer("pc1", New IPEndPoint(IPAddress.Loopback, 25541), "")
            Dim CmdList As CommandListPlugin = Teacher.GetPlugin(CommandListPlugin.DefaultName)
            For Each Cat As CommandListPlugin.Category In CmdList.Categories
                For Each Cmd As CommandListPlugin.Command In Cat.Commands
                    If Cmd.Name = "Software aktualisieren" Then CmdList.ExecuteCommand(Cmd)
                Next
            Next
            Dim List As ListView = Form.Controls.Find("ListView1", True)(0)
            For I As Integer = 1 To 50
                If List.Items.Count = 2 Then Exit For
                Thread.Sleep(100)
            Next
            Assert.Equal({"(lokaler Computer) 2.0.1000", "pc1 2.0.1000"}, List.Items.Cast(Of ListViewItem).Select(Function(L) L.Text & " " & L.SubItems(1).Text).OrderBy(Function(S) S).ToArray)

            ' "Update- Prüfung" ticks both; a patch changed since then is refused.
            Click(Form, "Button1")
            Assert.All(List.Items.Cast(Of ListViewItem), Sub(L) Assert.True(L.Checked))
            File.WriteAllText(Path.Combine(Dir, "2.0.1000.msp"), "ProductVersion=6.6.6")
            Click(Form, "Button3")
            Assert.StartsWith("Update ist korrupt", Form.Controls.Find("Label1", True)(0).Text)

            ' The right patch, for the pupil only: it installs it silently.
            File.WriteAllText(Path.Combine(Dir, "2.0.1000.msp"), "ProductVersion=2.0.1100")
            List.Items.Cast(Of ListViewItem).First(Function(L) L.Text = "(lokaler Computer)").Checked = False
            Click(Form, "Button3")
            For I As Integer = 1 To 50
                If Installer.ProductVersion(Localization.GetMsiProductCode) = "2.0.1100" Then Exit For
                Thread.Sleep(100)
            Next
            Assert.Equal("2.0.1100", Installer.ProductVersion(Localization.GetMsiProductCode))
            Assert.Contains(" silent -> 2.0.1100", File.ReadAllText(Installer.RecordFile & ".log"))
        Finally
            Teacher.Destroy()
            Pupil.Destroy()
            Server.Stop()
            Installer.RecordFile = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub TheServerTellsNothingIsNewerOrIsDown()
        Dim Server As HttpListener = Nothing, Url As String = Nothing, Hash As String = Nothing
        Serve(25544, Server)
        Try
            Assert.Equal(MsiUpdater.UpdateError.NothingToUpdate, MsiUpdater.GetUpdateIsAvailable("2.0.1100", Url, False, Hash))
            Server.Stop()
            Assert.Equal(MsiUpdater.UpdateError.UpdaterServerIsDown, MsiUpdater.GetUpdateIsAvailable("2.0.1000", Url, False, Hash))
        Finally
            Installer.RecordFile = Nothing
        End Try
    End Sub

End Class
