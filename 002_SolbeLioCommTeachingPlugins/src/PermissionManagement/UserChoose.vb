' Lets the user pick one right set from the plugin's list or choose a reset instead. The
' constructor lists every right set, preselects the one named like the current set and sets the
' reset box from it. The overloaded ShowDialog keeps reopening the modal dialog until OK comes
' with a selection or with reset checked, or the dialog is cancelled. SelectedUser then holds the
' picked set, or the constructor's value after reset or cancel.
Namespace PermissionManagement
	Friend Class UserChoose
		Inherits SolbeLio.CommTeaching.GUIExtensions.IconDialog

#Region "Initialization"
		Private Connection As PermissionManagementPlugin
		Public Sub New(ByVal C As PermissionManagementPlugin, ByVal User As RightSet)
			MyBase.New()

			'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
			InitializeComponent()

			Connection = C
			_User = User

			'Zeige alle Berechtigungen an, oder keine Berechtigung gesetzt 
			' (User= Nothing --> keine Berechtigung gesetzt)
			Dim LVI As ListViewItem
			Dim Pset As RightSet
			For Each Pset In C.RightSets
				LVI = ListView1.Items.Add(Pset.Name, 0)
				LVI.Tag = Pset
				' Matching is by name only, so with no current set nothing is preselected.
				LVI.Selected = (Not User Is Nothing) AndAlso (Pset.Name = User.Name)
			Next
			lblCurRight.Text = "Aktuelle Berechtigung: "
			If User Is Nothing Then
				lblCurRight.Text &= "(nicht gesetzt)"
				chkReset.Checked = False
			Else
				lblCurRight.Text &= User.Name
				' Reset starts checked only when the current set is named "(Standard)".
				chkReset.Checked = (User.Name = "(Standard)")
			End If
		End Sub

#End Region

#Region "Output"
		Private _User As RightSet
		ReadOnly Property SelectedUser() As RightSet
			Get
				Return _User
			End Get
		End Property
#End Region

#Region "Logic"

		Overloads Function ShowDialog() As DialogResult
			Dim DiaRes As DialogResult
			Do
				DiaRes = MyBase.ShowDialog()
				If DiaRes = DialogResult.OK Then
					'prüfen, ob Berechtigung gewählt ist
					If (ListView1.SelectedItems.Count > 0) AndAlso (Not chkReset.Checked) Then
						_User = CType(ListView1.SelectedItems(0).Tag, RightSet)
						Exit Do
					ElseIf chkReset.Checked Then
						' After a reset, _User keeps the value passed to the constructor.
						Exit Do
					Else
						MsgBox("Sie haben keine Berechtigung ausgewählt.", MsgBoxStyle.Information, "Keine Berechtigung gewählt")
					End If
				Else
					Exit Do
				End If
			Loop
			ShowDialog = DiaRes
		End Function

		Private Sub chkReset_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkReset.CheckedChanged
			' Disabling the frame while reset is checked keeps the reset and a list choice apart.
			CommFrame1.Enabled = Not chkReset.Checked
		End Sub

		Private Sub HelpControl1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpControl1.Click
			If Connection.HelpPlug Is Nothing Then
				MsgBox("Die Hilfe ist nicht verfügbar, bitte wenden Sie sich an Ihren Administrator oder fügen Sie das Hilfe- Plugin mit dem Pluginmanager unter ""Extras"", ""Optionen..."" unter ""Plugins"" ein.", MsgBoxStyle.Critical, "Hilfe nicht verfügbar")
			Else
				Connection.HelpPlug.ShowContent(Connection.SetSetsWithGroupMgr)
			End If
		End Sub

		Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
			If ListView1.SelectedItems.Count = 1 Then
				' Setting DialogResult closes the dialog with OK, which ShowDialog then checks
				' like a button press.
				Me.DialogResult = DialogResult.OK
			End If
		End Sub
#End Region

	End Class
End Namespace
