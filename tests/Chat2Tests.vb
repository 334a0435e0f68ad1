Imports System.Net
Imports System.Threading
Imports System.Windows.Forms
Imports SolbeLio.CommTeaching.Engine.Networking
Imports SolbeLio.CommTeaching.PluginIFace
Imports SolbeLio.CommTeaching.Plugins.Chat2
Imports SolbeLio.CommTeaching.Plugins.CommBase
Imports SolbeLio.CommTeaching.Plugins.CommandList
Imports SolbeLio.CommTeaching.Plugins.SoftWare
Imports Xunit

''' <summary>
''' A teacher and the pupils anna (pc1) and ben (pc2), each with Chat2Plugin, linked on 127.0.0.1.
''' All plugins live on one thread with a message loop, as in the programs.
''' </summary>
Public Class Chat2Tests

    Private UI As LoopWindow
    Private Teacher, Anna, Ben As Chat2Plugin

    Private Function Host(ByVal IsTeacher As Boolean, ByVal User As String) As Chat2Plugin
        Dim Soft As New SoftPlugin(IsTeacher, Not IsTeacher), Iface As New PluginInterface, Chat As New Chat2Plugin
        Soft.CurrentUser = User
        Iface.AddPluginByReference(Soft)
        Iface.AddPluginByReference(New BasePlugin)
        If IsTeacher Then Iface.AddPluginByReference(New CommandListPlugin)
        Iface.AddPluginByReference(Chat)
        Return Chat
    End Function

    Private Function Until(ByVal Check As Func(Of Boolean)) As Boolean
        For I As Integer = 1 To 100
            If CBool(UI.Invoke(Check)) Then Return True
            Thread.Sleep(50)
        Next
        Return False
    End Function

    Private Function History(ByVal Chat As Chat2Plugin, ByVal Room As String) As String
        Return CStr(UI.Invoke(Function() CType(Chat.Windows(Room), ChatWindow).Room.History))
    End Function

    ''' <summary>
    ''' The teacher starts the chat with both pupils (new room "Raum 1"), then ben creates the room
    ''' "Zwei" with the password "geheim".
    ''' </summary>
    Private Sub Linked(ByVal Port As Integer, ByVal Test As Action)
        UI = LoopWindow.Start()
        PortServant.DiscoveryGroup = "127.0.0.1"
        Dim Base As BasePlugin = Nothing
        UI.Invoke(Sub()
                      PortServant.StandardPort = Port : PortServant.AuthPort = Port + 10
                      Anna = Host(False, "anna")
                      PortServant.StandardPort = Port + 1 : PortServant.AuthPort = Port + 11
                      Ben = Host(False, "ben")
                      PortServant.AuthPort = Port + 12
                      Teacher = Host(True, "")
                      Base = Teacher.PluginInterface.GetPlugin(BasePlugin.DefaultName)
                      Base.AddComputer("pc1", New IPEndPoint(IPAddress.Loopback, Port), "")
                      Base.AddComputer("pc2", New IPEndPoint(IPAddress.Loopback, Port + 1), "")
                  End Sub)
        Try
            Assert.True(Until(Function() Base.ComputerLoggedOn(Base.GetComputer("pc1")) AndAlso Base.ComputerLoggedOn(Base.GetComputer("pc2"))))
            UI.Invoke(Sub() Teacher.StartChat(Base.Connections, True, True, True, True, False, True))
            Assert.True(Until(Function() Anna.Windows.ContainsKey("Raum 1") AndAlso Ben.Windows.ContainsKey("Raum 1")))
            UI.Invoke(Sub() Ben.EnterRoom("Zwei", "geheim"))
            Assert.True(Until(Function() Ben.Windows.ContainsKey("Zwei")))
            Test()
        Finally
            UI.Invoke(Sub()
                          Teacher.PluginInterface.Destroy()
                          Anna.PluginInterface.Destroy()
                          Ben.PluginInterface.Destroy()
                      End Sub)
            UI.Quit()
        End Try
    End Sub

    <Fact>
    Public Sub PostReachesTheOthersInItsRoomAndNotAnotherRoom()
        Linked(25401, Sub()
                          UI.Invoke(Sub() Anna.Post("Raum 1", "hallo"))
                          ' The teacher hands each post on to everyone in the room, its writer too.
                          Assert.True(Until(Function() {Anna, Ben, Teacher}.All(Function(C) History(C, "Raum 1") <> "")))
                          UI.Invoke(Sub() Ben.Post("Zwei", "privat"))
                          Assert.True(Until(Function() History(Teacher, "Zwei") <> "" AndAlso History(Ben, "Zwei") <> ""))
                          Assert.Equal("anna: hallo" & vbCrLf, History(Anna, "Raum 1"))
                          Assert.Equal("anna: hallo" & vbCrLf, History(Teacher, "Raum 1"))
                          Assert.Equal("ben: privat" & vbCrLf, History(Ben, "Zwei"))
                          Assert.Contains("anna: hallo", History(Ben, "Raum 1"))
                          Assert.Contains("ben: privat", History(Teacher, "Zwei"))
                          Assert.False(Anna.Windows.ContainsKey("Zwei"))
                      End Sub)
    End Sub

    <Fact>
    Public Sub PasswordRoomRefusesAWrongPassword()
        Linked(25421, Sub()
                          UI.Invoke(Sub() Ben.Post("Zwei", "vorher"))
                          Assert.True(Until(Function() History(Teacher, "Zwei") <> ""))
                          UI.Invoke(Sub() Anna.EnterRoom("Zwei", "falsch"))
                          Dim Pass As Form = Nothing
                          Assert.True(Until(Function()
                                                Pass = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(F) TypeOf F Is ChatPass)
                                                Return Pass IsNot Nothing
                                            End Function))
                          Assert.False(CType(Teacher.Rooms("Zwei"), ChatConnection).ClientList.ContainsKey("pc1"))
                          Assert.False(Anna.Windows.ContainsKey("Zwei"))
                          ' The right password typed into the prompt lets her in, with the history so far.
                          UI.Invoke(Sub()
                                        Pass.Controls.Find("txtPassword", True)(0).Text = "geheim"
                                        CType(Pass.Controls.Find("cmdOK", True)(0), Button).PerformClick()
                                    End Sub)
                          Assert.True(Until(Function() Anna.Windows.ContainsKey("Zwei")))
                          Assert.Equal("ben: vorher" & vbCrLf, History(Anna, "Zwei"))
                      End Sub)
    End Sub

End Class
