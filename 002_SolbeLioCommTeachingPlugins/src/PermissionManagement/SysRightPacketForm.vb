Namespace PermissionManagement
    ''' <summary>
    ''' Edits one system right preset: which policies it sets (checked) and whether each is set to
    ''' its "aktiviert" or "deaktiviert" value; policies are added by hand (AddPolicy) or imported
    ''' from an administrative template (.adm). The preset changes only with OK.
    ''' </summary>
    Friend NotInheritable Class SysRightPacketForm
        Inherits GUIExtensions.IconForm

        Private ReadOnly Collection As PolicyCollection
        Private ReadOnly PolicyList As New ListView
        Private WithEvents cmdToggle, cmdAdd, cmdImport, cmdRemove, cmdOK, cmdCancel As Button

        Public Sub New(ByVal Collection As PolicyCollection)
            MyBase.New()
            Me.Collection = Collection
            Text = "Systemrechte- Vorlage """ & Collection.Name & """"
            ClientSize = New Size(600, 400)
            With PolicyList
                .View = View.Details
                .CheckBoxes = True
                .FullRowSelect = True
                .HideSelection = False
                .SetBounds(8, 8, 584, 348)
                .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
                .Columns.Add("Systemrecht", 300)
                .Columns.Add("Kategorie", 170)
                .Columns.Add("Einstellung", 90)
            End With
            cmdToggle = NewButton("Umschalten", 8)
            cmdAdd = NewButton("Hinzufügen...", 96)
            cmdImport = NewButton("Importieren...", 184)
            cmdRemove = NewButton("Entfernen", 272)
            cmdOK = NewButton("OK", 416)
            cmdCancel = NewButton("Abbrechen", 504)
            cmdOK.DialogResult = DialogResult.OK
            cmdCancel.DialogResult = DialogResult.Cancel
            AcceptButton = cmdOK
            CancelButton = cmdCancel
            Controls.AddRange(New Control() {PolicyList, cmdToggle, cmdAdd, cmdImport, cmdRemove, cmdOK, cmdCancel})
            For Each P As Policy In Collection
                AddItem(Copy(P))
            Next
        End Sub

        Private Function NewButton(ByVal Caption As String, ByVal Left As Integer) As Button
            Return New Button With {.Text = Caption, .FlatStyle = FlatStyle.Flat, .Bounds = New Rectangle(Left, 366, 84, 23), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Left}
        End Function

        Private Shared Function Copy(ByVal P As Policy) As Policy
            Dim Result As Policy = CType(P.CreateInstance, Policy)
            Result.Restore(P.Save)
            Return Result
        End Function

        Private Sub AddItem(ByVal P As Policy)
            Dim Item As New ListViewItem(New String() {P.Name, P.Category, ""}) With {.Tag = P, .Checked = P.Enabled, .ToolTipText = P.Explanation}
            PolicyList.Items.Add(Item)
            ShowSetting(Item)
        End Sub

        Private Shared Sub ShowSetting(ByVal Item As ListViewItem)
            Item.SubItems(2).Text = If(CType(Item.Tag, Policy).Activated, "aktiviert", "deaktiviert")
        End Sub

        Private Sub cmdToggle_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdToggle.Click
            For Each Item As ListViewItem In PolicyList.SelectedItems
                CType(Item.Tag, Policy).Activated = Not CType(Item.Tag, Policy).Activated
                ShowSetting(Item)
            Next
        End Sub

        Private Sub cmdAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAdd.Click
            Dim Dialog As New AddPolicy
            If Dialog.ShowDialog(Me) = DialogResult.OK Then
                Dim Hash As Integer = 1
                For Each Item As ListViewItem In PolicyList.Items
                    Hash = Math.Max(Hash, CType(Item.Tag, Policy).Hash + 1)
                Next
                Dim P As New Policy(Dialog.txtName.Text, Dialog.txtKey.Text, Dialog.txtValueName.Text, Dialog.txtSupportedBy.Text, Integer.Parse(Dialog.txtValueOn.Text), Integer.Parse(Dialog.txtValueOff.Text), Dialog.txtDescr.Text, Dialog.txtCat.Text, Hash)
                P.Enabled = True
                AddItem(P)
            End If
            Dialog.Dispose()
        End Sub

        Private Sub cmdImport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdImport.Click
            Dim Open As New OpenFileDialog With {.Filter = "Administrative Vorlagen (*.adm)|*.adm|Alle Dateien (*.*)|*.*"}
            If Open.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            Try
                Dim Reader As New AdmFileReader(Open.FileName)
                Reader.LoadFromFile()
                For Each P As Policy In Reader.PolicyCollection
                    AddItem(P)
                Next
            Catch ex As Exception
                MsgBox("Die Datei """ & Open.FileName & """ ist keine gültige administrative Vorlage.", MsgBoxStyle.Exclamation, "Import nicht möglich")
            End Try
        End Sub

        Private Sub cmdRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdRemove.Click
            While PolicyList.SelectedItems.Count > 0
                PolicyList.SelectedItems(0).Remove()
            End While
        End Sub

        Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
            Collection.Clear()
            For Each Item As ListViewItem In PolicyList.Items
                CType(Item.Tag, Policy).Enabled = Item.Checked
                Collection.Add(CType(Item.Tag, Policy))
            Next
        End Sub
    End Class
End Namespace
