Namespace PermissionManagement
    ''' <summary>
    ''' The rights editor ("Berechtigungen bearbeiten"): the list of right sets with New (name from
    ''' frmCreateUser), Edit (UserWizard) and Delete. A deleted set is taken from the computers and
    ''' groups that carry it.
    ''' </summary>
    Friend NotInheritable Class frmPermissionManagementMain
        Inherits Docking.DockChild

        Private ReadOnly Myc As PermissionManagementPlugin
        Private ReadOnly SetList As New ListView
        Private WithEvents cmdNew, cmdEdit, cmdDelete As Button
        ''' <summary>
        ''' The wizard that is open, which waits for the start menus it asked for.
        ''' </summary>
        Private OpenWizard As UserWizard

        Public Sub New(ByVal Mycs As PermissionManagementPlugin)
            MyBase.New()
            Myc = Mycs
            Text = "Berechtigungen bearbeiten"
            Dim Title As New Label With {.Text = "Berechtigungen:", .Location = New Point(8, 8), .AutoSize = True}
            With SetList
                .View = View.Details
                .FullRowSelect = True
                .HideSelection = False
                .MultiSelect = False
                .Location = New Point(8, 28)
                .Size = New Size(464, 280)
                .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
                .Columns.Add("Name", 150)
                .Columns.Add("Beschreibung", 220)
                .Columns.Add("Computer", 80)
            End With
            cmdNew = NewButton("Neu...", 0)
            cmdEdit = NewButton("Bearbeiten...", 1)
            cmdDelete = NewButton("Löschen", 2)
            MainForm.Controls.AddRange(New Control() {Title, SetList, cmdNew, cmdEdit, cmdDelete})
            MainForm.Size = New Size(480, 350)
            AddHandler SetList.DoubleClick, AddressOf cmdEdit_Click
            AddHandler Shown, AddressOf RefreshList
            RefreshList()
        End Sub

        Private Function NewButton(ByVal Caption As String, ByVal Index As Integer) As Button
            Return New Button With {.Text = Caption, .FlatStyle = FlatStyle.Flat, .Size = New Size(96, 23), .Location = New Point(8 + Index * 104, 316), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Left}
        End Function

        Public Sub RefreshList()
            SetList.Items.Clear()
            For Each R As RightSet In Myc.RightSets
                SetList.Items.Add(New ListViewItem(New String() {R.Name, R.Info, R.ComputersLoadedOn.Count.ToString}) With {.Tag = R})
            Next
        End Sub

        Private Function SelectedSet() As RightSet
            If SetList.SelectedItems.Count = 0 Then
                MsgBox("Bitte markieren Sie in der Liste eine Berechtigung.", MsgBoxStyle.Exclamation, "Keine Berechtigung markiert")
                Return Nothing
            End If
            Return CType(SetList.SelectedItems(0).Tag, RightSet)
        End Function

        Private Sub cmdNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdNew.Click
            Dim NewSet As RightSet = frmCreateUser.CreateNewUser(Myc)
            If NewSet Is Nothing Then Exit Sub
            If Myc.RightSets.Contains(NewSet.Name) OrElse NewSet.Name = Myc.DefaultUser.Name Then
                MsgBox("Eine Berechtigung mit dem Namen """ & NewSet.Name & """ existiert bereits.", MsgBoxStyle.Exclamation, "Name bereits vergeben")
                Exit Sub
            End If
            Myc.RightSets.Add(NewSet)
            If Not Edit(NewSet, Crownwood.Magic.Controls.WizardControl.Profiles.Install) Then Myc.RightSets.Remove(NewSet)
            RefreshList()
        End Sub

        Private Sub cmdEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEdit.Click
            Dim R As RightSet = SelectedSet()
            If R Is Nothing Then Exit Sub
            ' Computers and groups that carry the set get it again as changed.
            If Edit(R, Crownwood.Magic.Controls.WizardControl.Profiles.Configure) Then Myc.RefreshComputersLoadedOn(R)
            RefreshList()
        End Sub

        Private Function Edit(ByVal R As RightSet, ByVal Profile As Crownwood.Magic.Controls.WizardControl.Profiles) As Boolean
            OpenWizard = New UserWizard(Myc)
            Try
                OpenWizard.LoadProfile(R, Profile)
                Return OpenWizard.ShowDialog() = DialogResult.OK
            Finally
                OpenWizard.Dispose()
                OpenWizard = Nothing
                Myc.Basenode = Nothing
            End Try
        End Function

        Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDelete.Click
            Dim R As RightSet = SelectedSet()
            If R Is Nothing Then Exit Sub
            If MsgBox("Soll die Berechtigung """ & R.Name & """ gelöscht werden? Die Computer, auf denen sie gesetzt ist, erhalten die Standardberechtigung.", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Berechtigung löschen") <> MsgBoxResult.Yes Then Exit Sub
            Myc.RightSets.Remove(R)
            Myc.RefreshComputersLoadedOn(R, True)
            RefreshList()
        End Sub

        ''' <summary>
        ''' One start menu the open wizard asked for has arrived; when all are there it may ask again.
        ''' </summary>
        Public Sub StartmenuArrived()
            If OpenWizard Is Nothing Then Exit Sub
            OpenWizard.StartmenusToLoad -= 1
            If OpenWizard.StartmenusToLoad <= 0 Then
                OpenWizard.cmdLoadMyMenu.Enabled = OpenWizard.chkAdjustProgs.Checked
                OpenWizard.cmdLoadOtherMenu.Enabled = OpenWizard.chkAdjustProgs.Checked
            End If
        End Sub
    End Class
End Namespace
