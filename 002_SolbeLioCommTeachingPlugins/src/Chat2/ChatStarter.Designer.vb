Namespace Chat2

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class ChatStarter
        Inherits SolbeLio.CommTeaching.Docking.DockChild

        'Form überschreibt den Löschvorgang der Basisklasse auf initialize components
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer

        'Hinweis: Die folgende Prozedur ist für den Windows-Formular-Designer erforderlich.
        'Das Bearbeiten ist mit dem Windows-Formular-Designer möglich.  
        'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        Friend WithEvents HelpControl1 As SolbeLio.CommTeaching.GUIExtensions.HelpControl
        Friend WithEvents Button1 As System.Windows.Forms.Button
        Friend WithEvents chkAllowRoomCreation As System.Windows.Forms.CheckBox
        Friend WithEvents chkAllowRoomParticipation As System.Windows.Forms.CheckBox
        Friend WithEvents chkCreateNewRoom As System.Windows.Forms.CheckBox
        Friend WithEvents chkAllowPost As System.Windows.Forms.CheckBox
        Friend WithEvents chkAllowChatDeletion As System.Windows.Forms.CheckBox
        Friend WithEvents chkAllowExit As System.Windows.Forms.CheckBox
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents CommLine1 As SolbeLio.CommTeaching.GUIExtensions.CommLine
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

            Me.chkAllowRoomCreation = New System.Windows.Forms.CheckBox
            Me.chkAllowRoomParticipation = New System.Windows.Forms.CheckBox
            Me.chkCreateNewRoom = New System.Windows.Forms.CheckBox
            Me.chkAllowPost = New System.Windows.Forms.CheckBox
            Me.chkAllowChatDeletion = New System.Windows.Forms.CheckBox
            Me.chkAllowExit = New System.Windows.Forms.CheckBox
            Me.HelpControl1 = New SolbeLio.CommTeaching.GUIExtensions.HelpControl
            Me.Button1 = New System.Windows.Forms.Button
            Me.Label1 = New System.Windows.Forms.Label
            Me.CommLine1 = New SolbeLio.CommTeaching.GUIExtensions.CommLine
            Me.MainForm.SuspendLayout()
            Me.SuspendLayout()
            '
            'MainForm
            '
            Me.MainForm.Controls.Add(Me.CommLine1)
            Me.MainForm.Controls.Add(Me.Label1)
            Me.MainForm.Controls.Add(Me.Button1)
            Me.MainForm.Controls.Add(Me.HelpControl1)
            Me.MainForm.Controls.Add(Me.chkAllowPost)
            Me.MainForm.Controls.Add(Me.chkAllowRoomCreation)
            Me.MainForm.Controls.Add(Me.chkAllowRoomParticipation)
            Me.MainForm.Controls.Add(Me.chkAllowExit)
            Me.MainForm.Controls.Add(Me.chkCreateNewRoom)
            Me.MainForm.Controls.Add(Me.chkAllowChatDeletion)
            Me.MainForm.Name = "MainForm"
            Me.MainForm.Size = New System.Drawing.Size(208, 192)
            '
            'chkAllowRoomCreation
            '
            Me.chkAllowRoomCreation.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
            Me.chkAllowRoomCreation.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.chkAllowRoomCreation.Location = New System.Drawing.Point(0, 24)
            Me.chkAllowRoomCreation.Name = "chkAllowRoomCreation"
            Me.chkAllowRoomCreation.Size = New System.Drawing.Size(208, 16)
            Me.chkAllowRoomCreation.TabIndex = 2
            Me.chkAllowRoomCreation.Text = "Benutzer dürfen Räume erstellen"
            '
            'chkAllowRoomParticipation
            '
            Me.chkAllowRoomParticipation.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
            Me.chkAllowRoomParticipation.Checked = True
            Me.chkAllowRoomParticipation.CheckState = System.Windows.Forms.CheckState.Checked
            Me.chkAllowRoomParticipation.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.chkAllowRoomParticipation.Location = New System.Drawing.Point(0, 72)
            Me.chkAllowRoomParticipation.Name = "chkAllowRoomParticipation"
            Me.chkAllowRoomParticipation.Size = New System.Drawing.Size(208, 16)
            Me.chkAllowRoomParticipation.TabIndex = 4
            Me.chkAllowRoomParticipation.Text = "Benutzer dürfen Räumen beitreten"
            '
            'chkCreateNewRoom
            '
            Me.chkCreateNewRoom.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
            Me.chkCreateNewRoom.Checked = True
            Me.chkCreateNewRoom.CheckState = System.Windows.Forms.CheckState.Checked
            Me.chkCreateNewRoom.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.chkCreateNewRoom.Location = New System.Drawing.Point(0, 120)
            Me.chkCreateNewRoom.Name = "chkCreateNewRoom"
            Me.chkCreateNewRoom.Size = New System.Drawing.Size(208, 16)
            Me.chkCreateNewRoom.TabIndex = 6
            Me.chkCreateNewRoom.Text = "Konversation in neuem Raum starten"
            '
            'chkAllowPost
            '
            Me.chkAllowPost.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
            Me.chkAllowPost.Checked = True
            Me.chkAllowPost.CheckState = System.Windows.Forms.CheckState.Checked
            Me.chkAllowPost.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.chkAllowPost.Location = New System.Drawing.Point(0, 96)
            Me.chkAllowPost.Name = "chkAllowPost"
            Me.chkAllowPost.Size = New System.Drawing.Size(208, 16)
            Me.chkAllowPost.TabIndex = 5
            Me.chkAllowPost.Text = "Benutzer dürfen Nachrichten senden"
            '
            'chkAllowChatDeletion
            '
            Me.chkAllowChatDeletion.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
            Me.chkAllowChatDeletion.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.chkAllowChatDeletion.Location = New System.Drawing.Point(0, 48)
            Me.chkAllowChatDeletion.Name = "chkAllowChatDeletion"
            Me.chkAllowChatDeletion.Size = New System.Drawing.Size(208, 16)
            Me.chkAllowChatDeletion.TabIndex = 3
            Me.chkAllowChatDeletion.Text = "Benutzer dürfen Räume entfernen"
            '
            'chkAllowExit
            '
            Me.chkAllowExit.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
            Me.chkAllowExit.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.chkAllowExit.Location = New System.Drawing.Point(0, 144)
            Me.chkAllowExit.Name = "chkAllowExit"
            Me.chkAllowExit.Size = New System.Drawing.Size(208, 16)
            Me.chkAllowExit.TabIndex = 7
            Me.chkAllowExit.Text = "Benutzer dürfen Chat verlassen"
            '
            'HelpControl1
            '
            Me.HelpControl1.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
            Me.HelpControl1.Location = New System.Drawing.Point(0, 168)
            Me.HelpControl1.Name = "HelpControl1"
            Me.HelpControl1.Size = New System.Drawing.Size(24, 24)
            Me.HelpControl1.TabIndex = 8
            Me.HelpControl1.Text = "HelpControl1"
            '
            'Button1
            '
            Me.Button1.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
            Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            Me.Button1.Location = New System.Drawing.Point(120, 168)
            Me.Button1.Name = "Button1"
            Me.Button1.Size = New System.Drawing.Size(88, 24)
            Me.Button1.TabIndex = 9
            Me.Button1.Text = "Starten"
            '
            'Label1
            '
            Me.Label1.Location = New System.Drawing.Point(0, 0)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(56, 16)
            Me.Label1.TabIndex = 0
            Me.Label1.Text = "Optionen:"
            Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'CommLine1
            '
            Me.CommLine1.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
            Me.CommLine1.LinePosition = SolbeLio.CommTeaching.GUIExtensions.CommLine.LinePositionConstants.linUnderText
            Me.CommLine1.Location = New System.Drawing.Point(56, 0)
            Me.CommLine1.Name = "CommLine1"
            Me.CommLine1.Size = New System.Drawing.Size(152, 16)
            Me.CommLine1.TabIndex = 1
            Me.CommLine1.TabStop = False
            Me.CommLine1.Text = "CommLine1"
            '
            'ChatStarter
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(208, 192)
            Me.Name = "ChatStarter"
            Me.Text = "ChatStarter"
            Me.MainForm.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

    End Class

End Namespace
