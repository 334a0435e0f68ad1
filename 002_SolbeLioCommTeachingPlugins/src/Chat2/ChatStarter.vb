' Docked panel that lets the user start a chat through the owning Chat2Plugin, kept by the
' constructor. The start button passes the room view's selected sockets and six checkbox options
' to StartChat, then marks the host form OK; the help control shows help when a help plugin
' exists.
Imports SolbeLio.CommTeaching.Docking
Imports System.ComponentModel
Imports SolbeLio.CommTeaching.Protocol
Imports SolbeLio.CommTeaching.EventArguments
Imports SolbeLio.CommTeaching.GUIExtensions
Imports SolbeLio.CommTeaching.PluginIFace
Imports SolbeLio.CommTeaching.Plugins.Roomview

Namespace Chat2

    Public Class ChatStarter
        Inherits DockChild

        Private Connection As Chat2Plugin

        Public Sub New(ByVal Connection As Chat2Plugin)
            MyBase.new()

            'Dieser Aufruf ist für den Windows-Formular-Designer erforderlich.
            InitializeComponent()

            'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
            Me.Connection = Connection

        End Sub

        Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
            ' The room view plugin is found by its default name through the plugin interface;
            ' checkbox values go in the order StartChat expects.
            Me.Connection.StartChat(CType(CType(Me.Connection, Plugin).PluginInterface.GetPlugin(RoomviewPlugin.DefaultName), RoomviewPlugin).GetSelectedCommSockets(), chkAllowRoomCreation.Checked, chkAllowRoomParticipation.Checked, chkCreateNewRoom.Checked, chkAllowPost.Checked, chkAllowChatDeletion.Checked, chkAllowExit.Checked)
            Button1.FindForm.DialogResult = DialogResult.OK
        End Sub

        Private Sub HelpControl1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpControl1.Click
            ' Without a help plugin the user only gets an error message box.
            If Not Me.Connection.HelpPlug Is Nothing Then
                Me.Connection.HelpPlug.ShowContent(Me.Connection.StartAndStopChat)
            Else
                MsgBox("Die Hilfe ist nicht verfügbar, bitte wenden Sie sich an Ihren Administrator oder fügen Sie das Hilfe- Plugin mit dem Pluginmanager unter ""Extras"", ""Optionen..."" unter ""Plugins"" ein.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Hilfe nicht verfügbar")
            End If
        End Sub
    End Class

End Namespace
