Imports SolbeLio.CommTeaching
Imports SolbeLio.CommTeaching.Engine.Networking
Imports SolbeLio.CommTeaching.Docking
Imports System.Windows.Forms
Imports System.Net

Namespace RemoteControl
Public Class StopDemosPanel
    Inherits DockChild

    Public Sub New(ByVal Connection As RemoteControlPlugin)
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        Me.Connection = Connection

    End Sub

    Private WithEvents Connection As RemoteControlPlugin

    Sub ListDemos() Handles Connection.SessionListChanged
        ListView1.BeginUpdate()
        ListView1.Items.Clear()
        Dim clientstring As String
        For Each CInfo As SessionInfo In Connection.MasterCollection
            clientstring = ""
            Dim caption As String = CInfo.DemoHoster.Address.ToString
            For Each Socket As CommNetworking.CommSocket In Connection.BasePlug.Connections
                If Socket.StandardRemoteEndPoint.Equals(CInfo.DemoHoster) Then
                    If Not Connection.CommGroup Is Nothing Then
                        Dim Memb As CommGroup.CommGroupPlugin.Group.Member = Connection.CommGroup.GetMemberForComputer(Socket)
                        If Not Memb Is Nothing Then
                            caption = Memb.Name & " (" & Socket.OwnKey & ")"
                        Else
                            caption = Socket.OwnKey
                        End If
                    Else
                        caption = Socket.OwnKey
                    End If
                End If
            Next
            For Each EndP As System.Net.IPEndPoint In CInfo.Clients
                If EndP Is Connection.LocalEP Then
                    clientstring = clientstring & "(lokaler Computer); "
                Else
                    For Each soc As CommNetworking.CommSocket In Connection.BasePlug.Connections
                        If soc.StandardRemoteEndPoint.Equals(EndP) Then
                            If Not Connection.CommGroup Is Nothing Then
                                Dim Memb As CommGroup.CommGroupPlugin.Group.Member = Connection.CommGroup.GetMemberForComputer(soc)
                                If Not Memb Is Nothing Then
                                    clientstring = clientstring & Memb.Name & " (" & soc.OwnKey & "); "
                                Else
                                    clientstring = clientstring & soc.OwnKey & "; "
                                End If
                            Else
                                clientstring = clientstring & soc.OwnKey & "; "
                            End If
                        End If
                    Next
                End If
            Next
            If clientstring.EndsWith("; ") Then clientstring = clientstring.Substring(0, clientstring.Length - 2)
            Dim LVI As New ListViewItem(New String() {caption, _
                                                       IIf(CInfo.ControllingComputer Is Nothing, "Demonstration", _
                                                           "Fernsteuerung").ToString(), clientstring})
            LVI.Tag = CInfo
            LVI.Checked = True
            ListView1.Items.Add(LVI)
        Next
        If Connection.LocalServing Then
            clientstring = ""
            For Each EndP As System.Net.IPEndPoint In Connection.LocalDemoService.ClientIPEndPoints
                For Each soc As CommNetworking.CommSocket In Connection.BasePlug.Connections
                    If soc.StandardRemoteEndPoint.Equals(EndP) Then
                        If Not Connection.CommGroup Is Nothing Then
                            Dim Memb As CommGroup.CommGroupPlugin.Group.Member = Connection.CommGroup.GetMemberForComputer(soc)
                            If Not Memb Is Nothing Then
                                clientstring = clientstring & Memb.Name & " (" & soc.OwnKey & "); "
                            Else
                                clientstring = clientstring & soc.OwnKey & "; "
                            End If
                        Else
                            clientstring = clientstring & soc.OwnKey & "; "
                        End If
                    End If
                Next
            Next
            If clientstring.EndsWith("; ") Then clientstring = clientstring.Substring(0, clientstring.Length - 2)
            Dim LVI As New ListViewItem(New String() {"(lokaler Computer)", IIf(Not Connection.LocalDemoService.IsRC, "Demonstration", _
                                                       "Fernsteuerung").ToString(), clientstring})
            LVI.Tag = "local"
            LVI.Checked = True
            ListView1.Items.Add(LVI)
        End If
        ListView1.EndUpdate()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If ListView1.CheckedItems.Count = 0 Then
            MsgBox("Bitte haken Sie mindestens ein Element an, um die Demonstration zu beenden.", MsgBoxStyle.Exclamation, _
                       "Kein Element markiert")
        Else
            For Each LVI As ListViewItem In ListView1.CheckedItems
                If TypeOf LVI.Tag Is SessionInfo Then
                    Connection.StopUniDemo(New SessionInfo() {DirectCast(LVI.Tag, SessionInfo)})
                ElseIf TypeOf LVI.Tag Is String AndAlso DirectCast(LVI.Tag, String) = "local" Then
                    Connection.StopUniDemo(New SessionInfo() {Nothing})
                End If
            Next
            Connection.CommandList.ClearRelatedTasks()
            Connection.CommandList.AddRelatedTask(Connection.CmdStartDemo)
            Connection.CommandList.AddRelatedTask(Connection.CmdStartRC)
            Connection.CommandList.AddRelatedTask(Connection.CmdStartExtendedDemo)
            Connection.CommandList.RefreshRelatedTaskList()
            Button1.FindForm.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

End Class
End Namespace
