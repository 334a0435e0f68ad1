Imports System.Net
Imports System.Threading
Imports System.Windows.Forms
Imports System.Drawing
Imports Microsoft.Win32
Imports SolbeLio.CommTeaching.PluginIFace
Imports SolbeLio.CommTeaching.Engine.Networking
Imports SolbeLio.CommTeaching.Plugins.CommBase
Imports SolbeLio.CommTeaching.Plugins.CommandList
Imports SolbeLio.CommTeaching.Plugins.CommDiag
Imports SolbeLio.CommTeaching.Plugins.Roomview
Imports SolbeLio.CommTeaching.Plugins.SoftWare
Imports Xunit

''' <summary>
''' The diagnosis through CommDiagPlugin on a teacher host (room view, task list) and a pupil host,
''' linked on 127.0.0.1.
''' </summary>
Public Class CommDiagTests

    Private Class Host
        Public Iface As New PluginInterface
        Public Soft As SoftPlugin
        Public Base As New BasePlugin
        Public Sub New(ByVal Teacher As Boolean, ByVal ParamArray Others As Plugin())
            Soft = New SoftPlugin(Teacher, Not Teacher)
            Soft.CurrentUser = "anna"
            Iface.AddPluginByReference(Soft)
            Iface.AddPluginByReference(Base)
            If Teacher Then
                Iface.AddPluginByReference(New CommandListPlugin)
                Iface.AddPluginByReference(New RoomviewPlugin)
            End If
            For Each P As Plugin In Others
                Iface.AddPluginByReference(P)
            Next
            Iface.AddPluginByReference(New CommDiagPlugin)
        End Sub
    End Class

    ''' <summary>A click on the window's button while the window is not shown (PerformClick needs it shown).</summary>
    Private Shared Sub Click(ByVal Form As Control, ByVal Button As String)
        GetType(Button).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Form.Controls.Find(Button, True)(0), New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>Clicks "Starten" and waits for pc1's three answered cells; returns their texts and colours.</summary>
    Private Shared Function Diagnose(ByVal Form As Control, ByVal Diag As CommDiagPlugin) As String
        Click(Form, "cmdStart")
        Dim Row As String = ""
        For I As Integer = 1 To 100
            Dim LI As ListViewItem = Diag.Results("pc1")
            Row = ""
            For C As Integer = 3 To 5
                Row &= LI.SubItems(C).Text & "/" & LI.SubItems(C).BackColor.Name & " "
            Next
            If Not Row.Contains("unbekannt") Then Exit For
            Thread.Sleep(100)
        Next
        Return Row
    End Function

    <Fact>
    Public Sub StartenReadsThePupilsAnswersAndTheReportNamesTheRedCells()
        PortServant.StandardPort = 25511
        PortServant.AuthPort = 25521
        PortServant.DiscoveryGroup = "127.0.0.1"
        ' The security password as StandardCommands stores it; whatever was there is put back.
        Dim Key As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\SolbeLio\CommTeaching\2.0\Security\MainUser")
        Dim OldName As Object = Key.GetValue("UserName"), OldPass As Object = Key.GetValue("UserPassword")
        Key.DeleteValue("UserName", False)
        Key.DeleteValue("UserPassword", False)
        ' The pupil lacks the teacher's Echo plugin and has one the teacher lacks, which the diagnosis must leave alone.
        Dim Pupil As New Host(False, New PluginSyncTests.StalePlugin), Teacher As New Host(True, New CoreLinkTests.EchoPlugin)
        Try
            Dim Diag As CommDiagPlugin = Teacher.Iface.GetPlugin(CommDiagPlugin.DefaultName)
            Dim RV As RoomviewPlugin = Teacher.Iface.GetPlugin(RoomviewPlugin.DefaultName)
            Dim PC1 As Computer = RV.AddComputer("pc1", New ConnectionInfo("127.0.0.1", 25511, Nothing), RV.RootContainer, New Point(10, 10))
            Dim Form As Control = Nothing, Url As String = Nothing, Hidden As Boolean
            AddHandler Teacher.Soft.OnDoAddContent, Sub(T As SoftPlugin.ContentTypeEnum, C As Object) Form = C
            AddHandler Teacher.Soft.OnDoShowBrowser, Sub(U As String) Url = U
            AddHandler Teacher.Soft.OnDoHideMDIBrowser, Sub() Hidden = True
            Dim CmdList As CommandListPlugin = Teacher.Iface.GetPlugin(CommandListPlugin.DefaultName)
            For Each Cat As CommandListPlugin.Category In CmdList.Categories
                For Each Cmd As CommandListPlugin.Command In Cat.Commands
                    If Cmd.Name = "Diagnose" Then CmdList.ExecuteCommand(Cmd)
                Next
            Next
            Assert.Equal("Diagnose", Form.Text)

            ' Not connected yet: red, and the report names it under problem 1.
            Click(Form, "cmdStart")
            Assert.Equal("Nicht verbunden", Diag.Results("pc1").SubItems(1).Text)
            Assert.Equal(Color.Red, Diag.Results("pc1").SubItems(1).BackColor)
            Click(Form, "Button4")
            Assert.Matches("Problem 1:[^<]*</h3><p>[^<]*: pc1; </p>", IO.File.ReadAllText(Url))

            Teacher.Base.AddComputer("pc1", New IPEndPoint(IPAddress.Loopback, 25511), "")
            For I As Integer = 1 To 50
                If PC1.ComputerIsOn AndAlso PC1.UserLoggedOn Then Exit For
                Thread.Sleep(100)
            Next
            Assert.Equal("Unvollständig/Red Nicht gesetzt/Yellow Als Dienst/LimeGreen ", Diagnose(Form, Diag))
            Assert.True(Pupil.Iface.ContainsPlugin("Test.Stale"))
            Assert.Equal(Color.LimeGreen, Diag.Results("pc1").SubItems(1).BackColor)
            Click(Form, "Button4")
            Dim Report As String = IO.File.ReadAllText(Url)
            Assert.Matches("Problem 3:[^<]*</h3><p>[^<]*: pc1; </p>", Report)
            Assert.Matches("Problem 4:[^<]*</h3><p>[^<]*: pc1; </p>", Report)
            Assert.DoesNotContain("Problem 1", Report)
            Assert.DoesNotContain("Problem 5", Report)
            Dim Cancel As Boolean
            Teacher.Soft.FireBeforeBrowserNavigate("cl://HIDEDIAGNOSTICS/", Cancel)
            Assert.True(Cancel And Hidden)

            Pupil.Iface.AddPluginByReference(New CoreLinkTests.EchoPlugin)
            Key.SetValue("UserName", New Byte() {1})
            Key.SetValue("UserPassword", New Byte() {2})
            Assert.Equal("Vorhanden/LimeGreen Gesetzt/LimeGreen Als Dienst/LimeGreen ", Diagnose(Form, Diag))
        Finally
            Teacher.Iface.Destroy()
            Pupil.Iface.Destroy()
            Key.DeleteValue("UserName", False)
            Key.DeleteValue("UserPassword", False)
            If OldName IsNot Nothing Then Key.SetValue("UserName", OldName)
            If OldPass IsNot Nothing Then Key.SetValue("UserPassword", OldPass)
            Key.Close()
        End Try
    End Sub

End Class
