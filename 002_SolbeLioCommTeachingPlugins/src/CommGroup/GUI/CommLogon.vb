Imports SolbeLio.CommTeaching.GUIExtensions

Namespace CommGroup.GUI
    ''' <summary>
    ''' The pupil's logon to a course: group, member name and password. The teacher's LogonUser
    ''' command fills the lists; with a group logon the group is fixed, and only when the teacher lets
    ''' the names be chosen may a name be typed that is not in the list. Closed with OK, the plugin
    ''' sends the choice to the teacher.
    ''' </summary>
    Public Class CommLogon
        Inherits IconForm

        Private WithEvents cboGroup As New ComboBox
        Private WithEvents cboUser As New ComboBox
        Private txtPassword As New TextBox
        Private WithEvents dialogControl1 As New DialogControl
        Private Groups(), Users() As String
        Private _AllowClose As Boolean = True

        Public Sub New()
            MyBase.New()
            Text = "Anmeldung"
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            StartPosition = FormStartPosition.CenterScreen
            ClientSize = New Size(304, 152)
            Dim lblInfo As New Label
            lblInfo.Text = "Bitte melden Sie sich für den Kurs an."
            lblInfo.SetBounds(8, 8, 288, 16)
            Controls.Add(lblInfo)
            Dim Fields() As Control = {cboGroup, cboUser, txtPassword}
            Dim Captions() As String = {"Gruppe:", "Benutzername:", "Passwort:"}
            Dim Names() As String = {"cboGroup", "cboUser", "txtPassword"}
            For i As Integer = 0 To 2
                Dim lbl As New Label
                lbl.Text = Captions(i)
                lbl.SetBounds(8, 32 + 26 * i, 100, 20)
                lbl.TextAlign = ContentAlignment.MiddleRight
                Fields(i).SetBounds(112, 32 + 26 * i, 184, 21)
                Fields(i).Name = Names(i)
                Controls.Add(lbl)
                Controls.Add(Fields(i))
            Next
            cboGroup.DropDownStyle = ComboBoxStyle.DropDownList
            txtPassword.PasswordChar = "*"c
            dialogControl1.Dock = DockStyle.Bottom
            dialogControl1.AutoFormBehaviour = False
            Controls.Add(dialogControl1)
        End Sub

        ''' <summary>Groups(i) is the group of Users(i). GroupName, when given, is the only group.</summary>
        Public Sub SetGroupsAndUsers(ByVal Groups() As String, ByVal Users() As String, ByVal CanChoose As Boolean, ByVal GroupName As String)
            Me.Groups = Groups
            Me.Users = Users
            cboUser.DropDownStyle = CType(IIf(CanChoose, ComboBoxStyle.DropDown, ComboBoxStyle.DropDownList), ComboBoxStyle)
            cboGroup.Items.Clear()
            If GroupName <> "" Then
                cboGroup.Items.Add(GroupName)
            Else
                For Each G As String In Groups
                    If Not cboGroup.Items.Contains(G) Then cboGroup.Items.Add(G)
                Next
            End If
            If cboGroup.Items.Count > 0 Then cboGroup.SelectedIndex = 0
            cboGroup.Enabled = cboGroup.Items.Count > 1
            txtPassword.Text = ""
        End Sub

        Private Sub cboGroup_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboGroup.SelectedIndexChanged
            cboUser.Items.Clear()
            cboUser.Text = ""
            For i As Integer = 0 To Users.Length - 1
                If Groups(i) = Group Then cboUser.Items.Add(Users(i))
            Next
            dialogControl1.OKEnabled = False
        End Sub

        Private Sub cboUser_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboUser.TextChanged, cboUser.SelectedIndexChanged
            dialogControl1.OKEnabled = User <> "" AndAlso Group <> ""
        End Sub

        ''' <summary>False while the course forces the logon: the dialog then closes only with OK.</summary>
        Public Property AllowClose() As Boolean
            Get
                Return _AllowClose
            End Get
            Set(ByVal Value As Boolean)
                _AllowClose = Value
                ControlBox = Value
                dialogControl1.CancelEnabled = Value
            End Set
        End Property

        Public ReadOnly Property User() As String
            Get
                Return cboUser.Text
            End Get
        End Property

        Public ReadOnly Property Group() As String
            Get
                Return cboGroup.Text
            End Get
        End Property

        Public ReadOnly Property Password() As String
            Get
                Return txtPassword.Text
            End Get
        End Property

        Private Sub dialogControl1_OkClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dialogControl1.OkClicked
            DialogResult = DialogResult.OK
            Close()
        End Sub

        Private Sub dialogControl1_CancelClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dialogControl1.CancelClicked
            DialogResult = DialogResult.Cancel
            Close()
        End Sub

        Private Sub CommLogon_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
            If Not AllowClose AndAlso DialogResult <> DialogResult.OK AndAlso e.CloseReason = CloseReason.UserClosing Then e.Cancel = True
        End Sub
    End Class
End Namespace
