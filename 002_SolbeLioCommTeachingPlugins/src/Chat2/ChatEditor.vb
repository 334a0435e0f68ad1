Imports SolbeLio.CommTeaching.GUIExtensions

Namespace Chat2

    ''' <summary>
    ''' The window of one chat room, on the teacher and on the pupils: the rooms of the chat, the
    ''' history, the text box and "Senden". A pupil gets only the buttons the teacher allows.
    ''' Closing it leaves the room (pupil) or removes it (teacher).
    ''' </summary>
    Public Class ChatEditor
        Inherits IconForm

        Private Connection As Chat2Plugin
        Private Room As ChatInfo

        Friend WithEvents lstRooms As System.Windows.Forms.ListBox
        Friend WithEvents txtHistory As System.Windows.Forms.TextBox
        Friend WithEvents txtMessage As System.Windows.Forms.TextBox
        Friend WithEvents cmdSend As System.Windows.Forms.Button
        Friend WithEvents cmdRoom As System.Windows.Forms.Button
        Friend WithEvents cmdRemove As System.Windows.Forms.Button
        Friend WithEvents cmdEnd As System.Windows.Forms.Button

        Public Sub New(ByVal Connection As Chat2Plugin, ByVal Room As ChatInfo)
            MyBase.New()
            Me.Connection = Connection
            Me.Room = Room
            InitializeComponent()
            Text = "Chat - " & Room.RoomName
            txtHistory.Text = Room.History
            ShowRooms()
            ActiveControl = txtMessage
        End Sub

        Private Sub InitializeComponent()
            Dim pnlTop As New Panel, pnlBottom As New Panel
            lstRooms = New ListBox
            txtHistory = New TextBox
            txtMessage = New TextBox
            cmdSend = New Button
            cmdRoom = New Button
            cmdRemove = New Button
            cmdEnd = New Button
            SuspendLayout()

            cmdRoom.Text = "Raum erstellen/betreten..."
            cmdRoom.Size = New Size(160, 24)
            cmdRemove.Text = "Raum entfernen"
            cmdRemove.Size = New Size(110, 24)
            cmdEnd.Text = "Chat beenden"
            cmdEnd.Size = New Size(110, 24)
            For Each Btn As Button In New Button() {cmdEnd, cmdRemove, cmdRoom}
                Btn.FlatStyle = FlatStyle.Popup
                Btn.Dock = DockStyle.Left
                pnlTop.Controls.Add(Btn)
            Next
            pnlTop.Dock = DockStyle.Top
            pnlTop.Height = 28

            lstRooms.Dock = DockStyle.Left
            lstRooms.Width = 130
            lstRooms.IntegralHeight = False

            txtHistory.Multiline = True
            txtHistory.ReadOnly = True
            txtHistory.ScrollBars = ScrollBars.Vertical
            txtHistory.Dock = DockStyle.Fill

            txtMessage.Dock = DockStyle.Fill
            cmdSend.Text = "Senden"
            cmdSend.FlatStyle = FlatStyle.Popup
            cmdSend.Dock = DockStyle.Right
            cmdSend.Width = 88
            pnlBottom.Controls.Add(txtMessage)
            pnlBottom.Controls.Add(cmdSend)
            pnlBottom.Dock = DockStyle.Bottom
            pnlBottom.Height = 24

            Controls.Add(txtHistory)
            Controls.Add(lstRooms)
            Controls.Add(pnlTop)
            Controls.Add(pnlBottom)
            AcceptButton = cmdSend
            ClientSize = New Size(520, 340)
            Font = New Font("Tahoma", 8.0!)
            Name = "ChatEditor"
            ResumeLayout(False)
        End Sub

        ''' <summary>
        ''' Shows the chat's rooms and the buttons the current rights allow.
        ''' </summary>
        Friend Sub ShowRooms()
            lstRooms.Items.Clear()
            lstRooms.Items.AddRange(Connection.RoomNames)
            cmdEnd.Visible = Connection.IsTeacher
            cmdRoom.Visible = Not Connection.IsTeacher AndAlso (Connection.AllowRoomCreation OrElse Connection.AllowRoomParticipation)
            cmdRemove.Visible = Not Connection.IsTeacher AndAlso Connection.AllowChatDeletion
            txtMessage.Enabled = Connection.AllowPost
            cmdSend.Enabled = Connection.AllowPost
            ControlBox = Connection.AllowExit
        End Sub

        Friend Sub AddLine(ByVal Line As String)
            txtHistory.AppendText(Line & vbCrLf)
        End Sub

        Private Sub cmdSend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSend.Click
            If txtMessage.Text = "" Then Exit Sub
            Connection.Post(Room.RoomName, txtMessage.Text)
            txtMessage.Text = ""
            txtMessage.Focus()
        End Sub

        Private Sub cmdRoom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRoom.Click, lstRooms.DoubleClick
            If Connection.IsTeacher Then
                If lstRooms.SelectedItem IsNot Nothing Then Connection.Windows(lstRooms.SelectedItem).Window.Activate()
                Exit Sub
            End If
            Dim Info As New RoomInfo
            If lstRooms.SelectedItem IsNot Nothing Then Info.txtRoom.Text = lstRooms.SelectedItem
            If Info.ShowDialog(Me) = DialogResult.OK AndAlso Info.txtRoom.Text <> "" Then
                Dim Exists As Boolean = Array.IndexOf(Connection.RoomNames, Info.txtRoom.Text) > -1
                If Connection.Windows.ContainsKey(Info.txtRoom.Text) Then
                    Connection.Windows(Info.txtRoom.Text).Window.Activate()
                ElseIf Exists AndAlso Not Connection.AllowRoomParticipation Then
                    MsgBox("Sie dürfen keinen anderen Räumen beitreten.", MsgBoxStyle.Exclamation, "Raum betreten")
                ElseIf Not Exists AndAlso Not Connection.AllowRoomCreation Then
                    MsgBox("Einen Raum dieses Namens gibt es nicht, und Sie dürfen keine Räume erstellen.", MsgBoxStyle.Exclamation, "Raum erstellen")
                Else
                    Connection.EnterRoom(Info.txtRoom.Text, Info.txtPassword.Text)
                End If
            End If
            Info.Dispose()
        End Sub

        Private Sub cmdRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
            If MsgBox("Soll der Raum """ & Room.RoomName & """ für alle Teilnehmer entfernt werden?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Raum entfernen") = MsgBoxResult.Yes Then
                Connection.RemoveRoom(Room.RoomName)
            End If
        End Sub

        Private Sub cmdEnd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEnd.Click
            Connection.EndChat()
        End Sub

        Private Sub ChatEditor_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
            ' Closed by the plugin, the room is already out of its list.
            If Connection.Windows.ContainsKey(Room.RoomName) AndAlso Not Connection.AllowExit Then e.Cancel = True
        End Sub

        Private Sub ChatEditor_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
            Connection.WindowClosed(Room.RoomName)
        End Sub
    End Class

End Namespace
