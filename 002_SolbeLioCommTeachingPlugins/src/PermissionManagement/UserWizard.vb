' Edits one rights set (RightSet) in a wizard dialog. LoadProfile copies the set into the
' controls: name, notes, internet addresses and words, system-right presets, the start-menu and
' extra-program trees, and folder and drive access. The event handlers then let the user change
' those controls. PrepareClose, run on Finish or Update, writes everything back into the same
' RightSet object and into the plugin's shared lists. The form shares CurrentRightSet,
' MyConnection, ProgNode and MyConnection.Basenode across these steps, so LoadProfile must run
' before any handler or PrepareClose.
Namespace PermissionManagement
Friend NotInheritable Class UserWizard
    ''' <summary>
    ''' Keeps the plugin object that supplies the preset list, the rights-set list, the start-menu
    ''' root node and free hashes; every later method reads it through MyConnection.
    ''' </summary>
    Sub New(ByVal Connection As PermissionManagementPlugin)
        MyConnection = Connection

        InitializeComponent()
        ' Gives the wizard footer a lighter background and all seven navigation buttons a popup
        ' flat style.
        Wizard.TrailerPanel.BackColor = System.Windows.Forms.ControlPaint.Light(SystemColors.Control)
        Wizard.FinishButton.FlatStyle = FlatStyle.Popup
        Wizard.CancelButton.FlatStyle = FlatStyle.Popup
        Wizard.NextButton.FlatStyle = FlatStyle.Popup
        Wizard.UpdateButton.FlatStyle = FlatStyle.Popup
        Wizard.CloseButton.FlatStyle = FlatStyle.Popup
        Wizard.BackButton.FlatStyle = FlatStyle.Popup
        Wizard.HelpButton.FlatStyle = FlatStyle.Popup


        ' Das ListView-Control mit Elementen füllen
        Dim GroupFolderItm As New ListViewItem("Zugriff auf " & FolderAccessInfo.GroupFolderName & " zulassen (verfügbar, sobald Kurs gestartet)")
        ' Only the first item keeps the default font; the other four are built with an explicit
        ' 11-unit Tahoma font in world units.
        Dim UserFolderItm As New ListViewItem(New String() {"Zugriff auf " & FolderAccessInfo.UserFolderName & " gestatten (verfügbar, sobald Kurs gestartet)"}, -1, SystemColors.WindowText, SystemColors.Window, New Drawing.Font("Tahoma", 11.0!, FontStyle.Regular, GraphicsUnit.World))
        Dim TeacherFolderItem As New ListViewItem(New String() {"Zugriff auf " & FolderAccessInfo.TeacherFolderName & " zulassen"}, -1, SystemColors.WindowText, SystemColors.Window, New Drawing.Font("Tahoma", 11.0!, FontStyle.Regular, GraphicsUnit.World))
        Dim GeneralFolderItem As New ListViewItem(New String() {"Zugriff auf " & FolderAccessInfo.GeneralFolderName & " gewähren"}, -1, SystemColors.WindowText, SystemColors.Window, New Drawing.Font("Tahoma", 11.0!, FontStyle.Regular, GraphicsUnit.World))
        Dim LinkDocsItm As New ListViewItem(New String() {"Ordner ""Eigene Dateien"" mit dem " & FolderAccessInfo.UserFolderName & " verknüpfen (verfügbar, sobald Kurs gestartet)"}, -1, SystemColors.WindowText, SystemColors.Window, New Drawing.Font("Tahoma", 11.0!, FontStyle.Regular, GraphicsUnit.World))

        GroupFolderItm.StateImageIndex = 0
        UserFolderItm.StateImageIndex = 0
        TeacherFolderItem.StateImageIndex = 0
        GeneralFolderItem.StateImageIndex = 0
        LinkDocsItm.StateImageIndex = 0

        ' The order added here fixes the indexes that LoadProfile, ListView1_ItemCheck and
        ' PrepareClose use: 0 group folder, 1 user (pupil) folder, 2 teacher folder, 3 general
        ' folder, 4 document link.
        FolderAccessList.Items.AddRange(New ListViewItem() {GroupFolderItm, UserFolderItm, TeacherFolderItem, GeneralFolderItem, LinkDocsItm})

    End Sub
#Region " LADE- OPERATIONEN "
    ''' <summary>
    ''' Fills every page from RightSet and stores it as CurrentRightSet for PrepareClose to write
    ''' back into. Profile selects the wizard profile and the dialog height. _Initialized is set
    ''' only at the very end, so tree-check cascading stays off while the trees are filled.
    ''' </summary>
    Public Sub LoadProfile(ByVal RightSet As RightSet, ByVal Profile As Crownwood.Magic.Controls.WizardControl.Profiles)
        CurrentRightSet = RightSet

        ' Service- Informationen laden
        txtName.Text = CurrentRightSet.Name
        txtNotes.Text = CurrentRightSet.Info

        ' No control on this form shows these two values, so they are cached in fields.
        ' cmdMoreInternetOps_Click can change them, and PrepareClose passes them into the new
        ' InternetAccessInfo.
        _CanAccessAllPorts = CurrentRightSet.InternetAccessRights.CanAccessAllPorts
        _ForbiddenExtensions = CurrentRightSet.InternetAccessRights.ForbiddenExtensions


        chkAllowExtraAddresses.Checked = CurrentRightSet.InternetAccessRights.AllowExtra

        ' Internetrechte laden, Adressen:
        lvAddresses.Items.Clear()
        ' Allowed hosts are added checked and forbidden hosts unchecked. PrepareClose splits the
        ' list again by check state, so the check box is the allow/forbid flag.
        For Each StrEntry As String In CurrentRightSet.InternetAccessRights.AllowedHosts
            lvAddresses.Items.Add(StrEntry).Checked = True
        Next
        For Each DontAllowed As String In CurrentRightSet.InternetAccessRights.ForbiddenHosts
            lvAddresses.Items.Add(DontAllowed).Checked = False
        Next

        ' Wörter:
        lvWords.Items.Clear()
        For Each StrEntry As String In CurrentRightSet.InternetAccessRights.ForbiddenWordsSafe
            lvWords.Items.Add(StrEntry)
        Next


        ' Systemrechte:
        ' 1. Vorlagen laden
        SysPresetList.Items.Clear()
        ' Each preset row carries its PolicyCollection in Tag; the matching below, the delete and
        ' rename handlers and PrepareClose all cast Tag back.
        For Each item As PolicyCollection In MyConnection.PolicyCollections
            SysPresetList.Items.Add(item.Name).Tag = item
        Next
        ' 2. Aktuelle Rechte laden
        Dim Found As Boolean
        Dim SeemsArrived As Boolean
        Dim NewCollection As PolicyCollection
        Dim CurrentID As Integer
        ' Each stored WindowsRight is matched to a preset whose Hash equals Rights.Hash1, and the
        ' first match is checked. Unmatched rights lead to one question per load, guarded by
        ' SeemsArrived. On Yes, all unmatched rights go into one new collection, with IDs starting
        ' at 2. Example: three rights, the first matching a preset, gives one question; Yes yields
        ' policies with IDs 2 and 3.
        For Each Rights As WindowsRight In CurrentRightSet.WindowsAccessRights
            ' Sehen, ob coll vorhanden ist
            Found = False
            For Each CurrColl As ListViewItem In SysPresetList.Items
                If CType(CurrColl.Tag, PolicyCollection).Hash = Rights.Hash1 Then
                    CurrColl.Checked = True
                    Found = True
                    Exit For
                End If
            Next
            If Not Found Then
                If NewCollection Is Nothing Then
                    If Not SeemsArrived Then
                        SeemsArrived = True
                        ' On No, NewCollection stays Nothing, so no later unmatched right is kept.
                        ' PrepareClose rebuilds WindowsAccessRights only from checked presets.
                        If MsgBox("Die Berechtigung enthält Systemrechts- Optionen, die nicht in Ihren Vorlagen existieren. Soll automatisch eine neue Vorlage angelegt werden?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Systemrechte importieren?") = MsgBoxResult.Yes Then
                            NewCollection = New PolicyCollection(MyConnection.GetFreeHash, "Konvertierte Vorlage")
                            CurrentID = 2
                        End If
                    End If
                End If
                If Not NewCollection Is Nothing Then
                    ' Und welchen Wert?
                    Dim Pol As New Policy(Rights.RightOldDesc, Rights.RightKey, Rights.RightName, "Alle Plattformen", Rights.OptionEnabledValue, 0, "Keine Erläuterungen", "Alte Konfiguration", CurrentID)
                    ' The policy's Enabled flag takes the old right's RightValue.
                    Pol.Enabled = Rights.RightValue
                    NewCollection.Add(Pol)
                    CurrentID = CurrentID + 1
                End If
            End If
        Next
        ' The converted collection is shown checked and added to the plugin's global preset list,
        ' so it remains a preset even if the dialog is later cancelled.
        If Not NewCollection Is Nothing Then
            Dim neuesitm As ListViewItem = SysPresetList.Items.Add(NewCollection.Name)
            neuesitm.Tag = NewCollection
            neuesitm.Checked = True
            MyConnection.PolicyCollections.Add(NewCollection)
        End If

        ' Programdetektion und Startmenüanpassung
        chkAdjustProgs.Checked = CurrentRightSet.ProgramAccessRights.Enabled Or CurrentRightSet.StartmenuRights.EnableCustomization
        chkAllowOtherProgs.Checked = CurrentRightSet.StartmenuRights.AllowExtra Or CurrentRightSet.ProgramAccessRights.AllowExtra
        chkOnlyExact.Checked = CurrentRightSet.StartmenuRights.DontCopyFileNamesFromStartMenu

        ' Two root nodes are rebuilt on every load. ProgNode holds one ProcessRule per child, and
        ' Basenode holds the start-menu tree. Basenode is stored on the plugin object, not on this
        ' form.
        ProgNode = New TreeNode("Weitere Programme")
        ProgNode.ImageIndex = 2
        ProgNode.SelectedImageIndex = 2
        ProgNode.Checked = True

        MyConnection.Basenode = New TreeNode("Programme im Startmenü")
        ProgsTree.Nodes.Clear()
        ProgsTree.Sorted = True
        MyConnection.Basenode.Checked = True
        MyConnection.Basenode.ImageIndex = 1
        MyConnection.Basenode.SelectedImageIndex = 1
        ProgsTree.Nodes.Add(MyConnection.Basenode)
        ProgsTree.Nodes.Add(ProgNode)

        ' Die Hauptebene laden
        PermissionManagementPlugin.AddSubFolder(MyConnection.Basenode, CurrentRightSet.StartmenuRights.RootEntry)
        MyConnection.Basenode.Expand()

        ' Jetzt die "sonstigen" Programme laden
        For Each item As ProcessRule In CurrentRightSet.ProgramAccessRights.Items
            Dim CurrNode As New TreeNode()
            CurrNode.Tag = item
            CurrNode.Text = item.Name
            CurrNode.Checked = item.Enabled
            ProgNode.Nodes.Add(CurrNode)
        Next
        ProgNode.ExpandAll()


        ' Ordnerzugriffsrechte abarbeiten
        FolderAccessList.Items(0).Checked = CurrentRightSet.FolderAccessRights.HasGroupFolder
        FolderAccessList.Items(1).Checked = CurrentRightSet.FolderAccessRights.HasPupilFolder
        FolderAccessList.Items(2).Checked = CurrentRightSet.FolderAccessRights.HasTeacherFolder
        FolderAccessList.Items(3).Checked = CurrentRightSet.FolderAccessRights.HasGeneralFolder
        FolderAccessList.Items(4).Checked = CurrentRightSet.FolderAccessRights.LinkDocuments

        ' Laufwerkszugriffsrechte abarbeiten
        CheckBox9.Checked = Not CurrentRightSet.FolderAccessRights.DisallowFloppy
        CheckBox10.Checked = Not CurrentRightSet.FolderAccessRights.DisallowCDRoms

        ' Profil einstellen:
        Wizard.Profile = Profile

        ' Configure and Install profiles get a client height of 513; any other profile gets 460.
        Select Case Profile
            Case Crownwood.Magic.Controls.WizardControl.Profiles.Configure, Crownwood.Magic.Controls.WizardControl.Profiles.Install
                Me.ClientSize = New System.Drawing.Size(776, 513)
            Case Else
                Me.ClientSize = New System.Drawing.Size(776, 460)
        End Select


        _Initialized = True
    End Sub
    ''' <summary>
    ''' The rights set being edited in place; PrepareClose changes this object, not a copy.
    ''' </summary>
    Private CurrentRightSet As RightSet
    Private MyConnection As PermissionManagementPlugin
    ''' <summary>
    ''' Root node "Weitere Programme"; its direct children are the ProcessRule entries.
    ''' </summary>
    Private ProgNode As TreeNode
    Private _ForbiddenExtensions() As String
    Private _CanAccessAllPorts As Boolean


#End Region

#Region " SYSTEMRECHTEVERWALTUNG "

    ''' <summary>
    ''' Creates a collection with a free hash and default contents and opens it in
    ''' SysRightPacketForm. Only on OK is it listed checked, registered in the plugin's preset list,
    ''' and its label opened for editing. SysPresetList_AfterLabelEdit then stores the typed name.
    ''' </summary>
    Private Sub AddRight_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddSysPreset.Click
        Dim NewCollection As New PolicyCollection(MyConnection.GetFreeHash, "Neue Vorlage")
        NewCollection.LoadDefault()
        Dim Edit As New SysRightPacketForm(NewCollection)
        If Edit.ShowDialog = DialogResult.OK Then
            Dim item As ListViewItem = New ListViewItem(NewCollection.Name)
            item.Tag = NewCollection
            SysPresetList.Items.Add(item).Checked = True
            item.Text = NewCollection.Name
            item.BeginEdit()
            MyConnection.PolicyCollections.Add(NewCollection)
        End If
    End Sub

    ''' <summary>
    ''' The loop always takes the first selected row. Protected presets are deselected, and all
    ''' others are removed from the global list and from the view, so each pass shrinks the
    ''' selection and the loop ends.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        If SysPresetList.SelectedItems.Count > 0 Then
            While SysPresetList.SelectedItems.Count > 0
                Dim item As ListViewItem = SysPresetList.SelectedItems.Item(0)
                Dim Collection As PolicyCollection = item.Tag
                ' Collections whose Hash is below 11 are refused as predefined. For example,
                ' selecting hashes 3 and 15 gives one message, and only the preset with hash 15 is
                ' removed.
                If Collection.Hash < 11 Then
                    MsgBox("Die Systemrechte- Vorlage """ & Collection.Name & """ ist vorgegeben und kann nicht entfernt werden.", MsgBoxStyle.Information, "Vorgegebene Systemrechte- Vorlage")
                    item.Selected = False
                Else
                    MyConnection.PolicyCollections.Remove(Collection)
                    item.Remove()
                End If
            End While
        Else
            MsgBox("Keine Elemente markiert.", MsgBoxStyle.Exclamation, "Keine Elemente markiert")
        End If
    End Sub

    ''' <summary>
    ''' Opens the first selected collection in the editor; with nothing selected it only shows a
    ''' message.
    ''' </summary>
    Private Sub ChangeSysPreset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeSysPreset.Click
        If SysPresetList.SelectedItems.Count > 0 Then
            Dim Edit As New SysRightPacketForm(SysPresetList.SelectedItems(0).Tag)
            If Edit.ShowDialog = DialogResult.OK Then

            End If

        Else
            MsgBox("Bitte markieren Sie in der Liste eine Vorlage.", MsgBoxStyle.Exclamation, "Keine Vorlage gewählt")
        End If
    End Sub

    ''' <summary>
    ''' Editing needs exactly one selected preset; deleting works on any number above zero.
    ''' </summary>
    Private Sub SysPresetList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SysPresetList.SelectedIndexChanged
        ChangeSysPreset.Enabled = SysPresetList.SelectedItems.Count = 1
        Button2.Enabled = SysPresetList.SelectedItems.Count > 0
    End Sub


    ''' <summary>
    ''' A cancelled edit, or a Label of Nothing (text left unchanged), keeps the collection name;
    ''' otherwise the new text becomes PolicyCollection.Name.
    ''' </summary>
    Private Sub SysPresetList_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles SysPresetList.AfterLabelEdit
        If e.CancelEdit OrElse e.Label Is Nothing Then

        Else
            CType(SysPresetList.Items(e.Item).Tag, PolicyCollection).Name = e.Label
        End If
    End Sub

#End Region

#Region " LEGT EINEN RECHTESATZ AUF EINE FREIGABE "
    ''' <summary>
    ''' ItemCheck fires before the state changes, so e.NewValue is read instead of Checked. Item 4
    ''' depends on item 1: unchecking 1 unchecks 4, and checking 4 checks 1. Both cascades set
    ''' Checked and re-enter this handler.
    ''' </summary>
    Private Sub ListView1_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles FolderAccessList.ItemCheck
        Select Case e.Index
            Case 0
                DestGroupFolder = e.NewValue = CheckState.Checked
            Case 1
                DestPupilFolder = e.NewValue = CheckState.Checked
                If Not DestPupilFolder Then
                    FolderAccessList.Items(4).Checked = False
                End If
            Case 2
                DestTeacherFolder = e.NewValue = CheckState.Checked
            Case 3
                DestGeneralFolder = e.NewValue = CheckState.Checked
            Case 4
                If e.NewValue = CheckState.Checked AndAlso Not FolderAccessList.Items(1).Checked Then
                    FolderAccessList.Items(1).Checked = True
                End If
                DestLinkDocs = e.NewValue = CheckState.Checked
        End Select
    End Sub
    ''' <summary>
    ''' Last new check state of each folder item, as seen by ListView1_ItemCheck.
    ''' </summary>
    Private DestPupilFolder, DestGroupFolder, DestGeneralFolder, DestTeacherFolder, DestLinkDocs As Boolean
#End Region

#Region " OK BZW. ABBRECHEN "

    ''' <summary>
    ''' Finish and Update both write the controls back before setting DialogResult, which closes the
    ''' modal dialog with OK.
    ''' </summary>
    Private Sub Wizard_Ok(ByVal sender As Object, ByVal e As EventArgs) Handles Wizard.FinishClick, Wizard.UpdateClick
        PrepareClose()
        DialogResult = DialogResult.OK
    End Sub
    ''' <summary>
    ''' Cancel and Close write nothing back. Presets added, deleted or renamed on the preset page
    ''' were already changed in the plugin's list and stay that way.
    ''' </summary>
    Private Sub Wizard_Cancel(ByVal sender As Object, ByVal e As EventArgs) Handles Wizard.CancelClick, Wizard.CloseClick
        DialogResult = DialogResult.Cancel
    End Sub

    Private _Initialized As Boolean
    ''' <summary>
    ''' True from the end of LoadProfile until PrepareClose finishes; TreeView1_AfterCheck cascades
    ''' child checks only while it is true.
    ''' </summary>
    Public ReadOnly Property Initialized() As Boolean
        Get
            Return _Initialized
        End Get
    End Property

    ''' <summary>
    ''' Copies all controls into CurrentRightSet. A rename runs only if the text differs ignoring
    ''' case. It is refused with a message if the name already exists; otherwise the set is removed,
    ''' renamed and re-added to RightSets. Example: "Klasse A" to "KLASSE A" renames nothing. An
    ''' empty name only shows a message; the rest is still saved.
    ''' </summary>
    Public Sub PrepareClose()
        If txtName.Text <> "" Then
            If UCase(txtName.Text) <> UCase(CurrentRightSet.Name) Then
                If MyConnection.RightSets.Contains(txtName.Text) Then
                    MsgBox("Die Berechtigung kann nicht in """ & txtName.Text & """ umbenannt werden, weil eine gleichnamige Berechtigung bereits existiert.", MsgBoxStyle.Exclamation, "Umbenennen nicht möglich")
                Else
                    MyConnection.RightSets.Remove(CurrentRightSet)
                    CurrentRightSet.Name = txtName.Text
                    MyConnection.RightSets.Add(CurrentRightSet)
                End If
            End If
        Else
            MsgBox("Sie haben einen ungültigen Namen für die Berechtigung eingegeben. Der Name muss mindestens 1 Zeichen sein.")
        End If
        CurrentRightSet.StartmenuRights.EnableCustomization = chkAdjustProgs.Checked
        CurrentRightSet.StartmenuRights.AllowExtra = chkAllowOtherProgs.Checked
        CurrentRightSet.ProgramAccessRights.AllowExtra = chkAdjustProgs.Checked
        CurrentRightSet.Info = txtNotes.Text

        ' Ordnerzugriffsrechte speichern:
        CurrentRightSet.FolderAccessRights.DisallowFloppy = Not CheckBox9.Checked
        CurrentRightSet.FolderAccessRights.DisallowCDRoms = Not CheckBox10.Checked
        CurrentRightSet.FolderAccessRights.HasGeneralFolder = FolderAccessList.Items(3).Checked
        CurrentRightSet.FolderAccessRights.HasPupilFolder = FolderAccessList.Items(1).Checked
        CurrentRightSet.FolderAccessRights.HasTeacherFolder = FolderAccessList.Items(2).Checked
        CurrentRightSet.FolderAccessRights.HasGroupFolder = FolderAccessList.Items(0).Checked
        CurrentRightSet.FolderAccessRights.LinkDocuments = FolderAccessList.Items(4).Checked

        ' If any folder option is on while the plugin's RootFolder is empty, all five are cleared
        ' in the saved set and a tip balloon explains why.
        If (CurrentRightSet.FolderAccessRights.HasGroupFolder Or CurrentRightSet.FolderAccessRights.HasGeneralFolder Or CurrentRightSet.FolderAccessRights.HasPupilFolder Or CurrentRightSet.FolderAccessRights.HasTeacherFolder Or CurrentRightSet.FolderAccessRights.LinkDocuments) AndAlso PermissionManagementPlugin.RootFolder = "" Then
            CurrentRightSet.FolderAccessRights.HasGeneralFolder = False
            CurrentRightSet.FolderAccessRights.HasPupilFolder = False
            CurrentRightSet.FolderAccessRights.HasTeacherFolder = False
            CurrentRightSet.FolderAccessRights.HasGroupFolder = False
            CurrentRightSet.FolderAccessRights.LinkDocuments = False
            MyConnection.SoftPlug.ShowTipBalloon("Ordnerfreigabe nicht konfiguriert ", "Die Ordnerfreigabe ist nicht konfiguriert. Deshalb wird diese auf den Client- Computern nicht verfügbar sein." & vbCrLf & vbCrLf & "Richten Sie die Ordnerfreigabe im Menü ""Extras"", ""Optionen..."" unter ""Internet- und Ordnereinstellungen"" ein.", SolbeLio.CommTeaching.Plugins.SoftWare.GUI.IconConstants.Information, False)
        End If

        ' Programmrechte setzen
        CurrentRightSet.ProgramAccessRights.Items.Clear()
        Dim CurrNode As TreeNode
        For Each CurrNode In ProgNode.Nodes
            CType(CurrNode.Tag, ProcessRule).Enabled = CurrNode.Checked
            CurrentRightSet.ProgramAccessRights.Items.Add(CType(CurrNode.Tag, ProcessRule))
        Next
        CurrentRightSet.ProgramAccessRights.AllowExtra = chkAllowOtherProgs.Checked
        CurrentRightSet.ProgramAccessRights.Enabled = chkAdjustProgs.Checked

        ' Startmenüinformationen setzen
        Dim csi As New StartmenuInfo(CType(MyConnection.Basenode.Tag, StartmenuFolder))
        csi.AllowExtra = CurrentRightSet.StartmenuRights.AllowExtra
        csi.EnableCustomization = CurrentRightSet.StartmenuRights.EnableCustomization
        csi.DontCopyFileNamesFromStartMenu = chkOnlyExact.Checked
        CurrentRightSet.StartmenuRights = csi


        ' UserAccess- Rechte (Internetrechte, Wortfilter) einstellen
        Dim ForbiddenWords As New System.Collections.ArrayList
        Dim AllowedAddresses As New System.Collections.ArrayList
        Dim ForbiddenAddresses As New System.Collections.ArrayList

        ' Checked rows become allowed addresses, unchecked rows forbidden ones. Example: "a"
        ' checked and "b" unchecked gives Allowed {a} and Forbidden {b}.
        For Each item As System.Windows.Forms.ListViewItem In lvAddresses.Items
            If item.Checked Then
                AllowedAddresses.Add(item.Text)
            Else
                ForbiddenAddresses.Add(item.Text)
            End If
        Next
        For Each item As System.Windows.Forms.ListViewItem In lvWords.Items
            ForbiddenWords.Add(item.Text)
        Next

        ' The whole InternetAccessInfo is replaced with a new instance, taking the cached
        ' extension list and port flag back in; the last argument is passed as Nothing.
        CurrentRightSet.InternetAccessRights = New InternetAccessInfo(ForbiddenAddresses.ToArray(GetType(String)), ForbiddenWords.ToArray(GetType(String)), _ForbiddenExtensions, chkAllowExtraAddresses.Checked, AllowedAddresses.ToArray(GetType(String)), _CanAccessAllPorts, Nothing)


        ' Klassische Registerschlüssel kopieren, zunächst leeren:
        CurrentRightSet.WindowsAccessRights.Clear()

        ' Systemrichtlinien vorlagenweise aufnehmen:
        Dim CurrentItem As System.Windows.Forms.ListViewItem
        Dim CurrentCollection As PolicyCollection
        ' Only checked presets and, within them, only enabled policies produce rights. Each right
        ' gets ValueOn when Activated, else ValueOff, plus the collection and policy hashes.
        ' LoadProfile matches the collection hash as Hash1 on the next load.
        For Each CurrentItem In SysPresetList.CheckedItems
            Dim SingleRights As New System.Collections.ArrayList
            CurrentCollection = CurrentItem.Tag
            For Each PolicyGroup As Policy In CurrentCollection
                If PolicyGroup.Enabled Then
                    Dim LiValue As Integer
                    If PolicyGroup.Activated Then
                        LiValue = PolicyGroup.ValueOn
                    Else
                        LiValue = PolicyGroup.ValueOff
                    End If
                    CurrentRightSet.WindowsAccessRights.Add(New WindowsRight(PolicyGroup.ValueName, PolicyGroup.Key, True, LiValue, CurrentCollection.Hash, PolicyGroup.Hash))
                End If
            Next
        Next

        ' Nicht mehr initialisiert:
        _Initialized = False
    End Sub

#End Region

#Region " PROGRAMM- KONFIGURATION "

#Region " VUI SECTION FOR VIEWS "
    ''' <summary>
    ''' Unchecking a start-menu node sets its entry's Hide flag. While Initialized is true, the
    ''' node's check is copied to its direct children, and each of those raises AfterCheck again, so
    ''' the whole subtree follows.
    ''' </summary>
    Private Sub TreeView1_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles ProgsTree.AfterCheck
        If TypeOf e.Node.Tag Is StartmenuEntry Then
            CType(e.Node.Tag, StartmenuEntry).Hide = Not e.Node.Checked
        End If
        If Initialized Then
            Dim SubNode As TreeNode
            For Each SubNode In e.Node.Nodes
                SubNode.Checked = e.Node.Checked
            Next
        End If
    End Sub

#End Region

    ''' <summary>
    ''' The two root nodes cannot be removed. Any other node goes with its subtree, and for a
    ''' program node its rule is dropped at the next PrepareClose.
    ''' </summary>
    Private Sub RemoveEntry_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveEntry.Click
        If ProgsTree.SelectedNode Is Nothing Then
            MsgBox("Kein Element markiert. Der Vorgang kann nicht fortgesetzt werden.", MsgBoxStyle.Exclamation, "Kein Element markiert")
        ElseIf ProgsTree.SelectedNode Is MyConnection.Basenode OrElse ProgsTree.SelectedNode Is ProgNode Then
            MsgBox("Ungültige Auswahl. Vorgang kann wird nicht fortgesetzt. Bitte wählen Sie nicht die Oberpunkte ""Programme im Startmenü"" und ""Weitere Programme"" aus.", MsgBoxStyle.Exclamation, "Ungültige Auswahl")
        Else
            ProgsTree.SelectedNode.Remove()
        End If
    End Sub

#End Region

#Region " INTERNETZUGRIFFSRECHTE "

    ''' <summary>
    ''' The dialog takes and returns "block other ports", the inverse of _CanAccessAllPorts. Both
    ''' cached values change only on OK.
    ''' </summary>
    Private Sub cmdMoreInternetOps_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMoreInternetOps.Click
        Dim Forms As New frmErweitert(_ForbiddenExtensions, Not _CanAccessAllPorts)
        If Forms.ShowDialog = DialogResult.OK Then
            _ForbiddenExtensions = Forms.ForbiddenExtensions
            _CanAccessAllPorts = Not Forms.BlockOtherPorts
        End If
    End Sub

#Region " WÖRTER HINZ. / ENTF. "
    ''' <summary>
    ''' Empty input beeps and adds nothing, but the box is cleared and refocused in either case.
    ''' Duplicate words are not checked.
    ''' </summary>
    Private Sub cmdAddWord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddWord.Click
        If txtNewWord.Text <> "" Then
            lvWords.Items.Add(txtNewWord.Text)
        Else
            Beep()
        End If
        txtNewWord.Clear()
        txtNewWord.Focus()
    End Sub

    ''' <summary>
    ''' Removes the first selected row until none is selected, so every selected word goes.
    ''' </summary>
    Private Sub cmdDeleteWord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteWord.Click
        While lvWords.SelectedItems.Count > 0
            lvWords.SelectedItems.Item(0).Remove()
        End While
    End Sub

    Private Sub lvWords_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvWords.SelectedIndexChanged
        cmdDeleteWord.Enabled = lvWords.SelectedItems.Count > 0
    End Sub

    ''' <summary>
    ''' Enter adds the word; Handled stops the key from reaching the text box.
    ''' </summary>
    Private Sub txtNewWord_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNewWord.KeyPress
        If e.KeyChar = ChrW(13) Then
            e.Handled = True
            cmdAddWord_Click(cmdAddWord, System.EventArgs.Empty)
        End If
    End Sub

#End Region

#Region " ADRESSEN HINZ. / ENTF. "

    ''' <summary>
    ''' Removes every selected address, one first-selected row at a time.
    ''' </summary>
    Private Sub cmdDeleteAddress_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteAddress.Click
        While lvAddresses.SelectedItems.Count > 0
            lvAddresses.SelectedItems.Item(0).Remove()
        End While
    End Sub

    Private Sub lvAddresses_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvAddresses.SelectedIndexChanged
        cmdDeleteAddress.Enabled = lvAddresses.SelectedItems.Count > 0
    End Sub

    ''' <summary>
    ''' New rows start unchecked, so a typed address is saved as forbidden unless the user checks
    ''' it.
    ''' </summary>
    Private Sub cmdAddAddress_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddAddress.Click
        If txtNewAddress.Text <> "" Then
            lvAddresses.Items.Add(txtNewAddress.Text)
        Else
            Beep()
        End If
        txtNewAddress.Clear()
        txtNewAddress.Focus()
    End Sub

    ''' <summary>
    ''' Enter adds the address, as cmdAddAddress does.
    ''' </summary>
    Private Sub txtNewAddress_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNewAddress.KeyPress
        If e.KeyChar = ChrW(13) Then
            e.Handled = True
            cmdAddAddress_Click(cmdAddAddress, System.EventArgs.Empty)
        End If
    End Sub
#End Region
#End Region

#Region " STARTMENU LADEN "

    ' Anzahl noch zu ladender Startmenüs:
    Friend StartmenusToLoad As Integer

    ''' <summary>
    ''' Loads this computer's start menu synchronously while the button is disabled. It sets the
    ''' pending count to 1 before passing the result to MyConnection.StartmenuArrived, which is the
    ''' same counter that Button5_Click sets for remote requests.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoadMyMenu.Click
        Me.cmdLoadMyMenu.Enabled = False
        Dim StartInfo As New StartmenuInfo
        StartInfo.LoadLocalStartmenu(IntPtr.Zero, False, True)
        StartmenusToLoad = 1
        MyConnection.StartmenuArrived("lokaler Computer", StartInfo)
        Me.cmdLoadMyMenu.Enabled = True
    End Sub


#Region " DRAG & DROP PROGRAMMERKENNUNG "
    ''' <summary>
    ''' Only file drops get a drop effect; other data is refused.
    ''' </summary>
    Private Sub CheckedListBoxX_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ProgsTree.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop, False) Then
            e.Effect = e.AllowedEffect
        End If

    End Sub

    ''' <summary>
    ''' For each dropped existing file, an MSI shortcut's component path is tried first, then the
    ''' shortcut target. A failure in either keeps the dropped path. The resolved file becomes a
    ''' ProcName rule named after the file. Example: "Editor.exe" gives a checked node "Editor"
    ''' matching "Editor.exe".
    ''' </summary>
    Private Sub CheckedListBoxX_DragDrop(ByVal sende As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ProgsTree.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop, False) Then
            Dim currfile As String
            Dim SH As SolbeLio.CommTeaching.Plugins.PermissionManagement.Win32.Shell32FileInfo.SHFILEINFOA
            For Each currfile In CType(e.Data.GetData(DataFormats.FileDrop), String())
                If IO.File.Exists(currfile) Then
                    Dim CurrentShortcut As New Win32.ShellShortcut(currfile)
                    Try
                        ' The API calls fill these preset-length buffers with null-terminated
                        ' text; the trailing nulls are trimmed after each call.
                        Dim sProduct As String = New String(Chr(0), 39)
                        Dim sFunctionName As String = New String(Chr(0), 39)
                        Dim sComponent As String = New String(Chr(0), 39)
                        ' Wenn MSI zurückliefert, dann wird currfile verändert.
                        If PermissionManagementPlugin.MsiGetShortcutTarget(currfile, sProduct, sFunctionName, sComponent) = 0 Then
                            Dim sBuf As String = New String(Chr(0), 261)
                            Dim i As Integer = sBuf.Length
                            PermissionManagementPlugin.MsiGetComponentPath(sProduct, sComponent, sBuf, i)
                            currfile = sBuf.TrimEnd(vbNullChar)
                        Else
                            currfile = CurrentShortcut.Path
                        End If
                    Catch
                    End Try

                    ' A non-zero result from SHGetFileInfoA takes the file itself as the program;
                    ' otherwise FindExecutable looks up the program the file opens with.
                    If Not Object.Equals(Win32.Shell32FileInfo.SHGetFileInfoA(currfile, 0, SH, System.Runtime.InteropServices.Marshal.SizeOf(SH), &H2000), IntPtr.Zero) Then
                        Dim finfo As New System.IO.FileInfo(currfile)
                        Dim DropNode As TreeNode = ProgNode.Nodes.Add(finfo.Name.Substring(0, finfo.Name.Length - finfo.Extension.Length))
                        DropNode.Tag = New ProcessRule(ProcessRule.ProcessRuleConstants.ProcName, True, finfo.Name, DropNode.Text)
                        DropNode.Checked = True
                    Else
                        Dim sBuf As String = New String(Chr(0), 261)
                        Dim swp As Integer = PermissionManagementPlugin.FindExecutable(currfile, CurrentShortcut.WorkingDirectory, sBuf)
                        ' Results above 32 count as success, and a node is added only if the
                        ' returned path exists.
                        If swp > 32 Then
                            sBuf = sBuf.TrimEnd(vbNullChar)
                            If System.IO.File.Exists(sBuf) Then
                                Dim finfo As New System.IO.FileInfo(sBuf)
                                Dim DropNode As TreeNode = ProgNode.Nodes.Add(finfo.Name.Substring(0, finfo.Name.Length - finfo.Extension.Length))
                                DropNode.Tag = New ProcessRule(ProcessRule.ProcessRuleConstants.ProcName, True, finfo.Name, DropNode.Text)
                                DropNode.Checked = True
                            End If
                        End If
                    End If
                End If
            Next
        End If
    End Sub
#End Region

#Region " 'weitere Programme' VERWALTUNG / AUFZEICHNUNG "
    ''' <summary>
    ''' One dialog produces two enabled rules with the same description: one matching the typed hash
    ''' and one matching the chosen file name.
    ''' </summary>
    Private Sub AddProg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddProg.Click
        Dim prwdg As New frmAddProg()
        If prwdg.ShowDialog() = DialogResult.OK Then
            Dim KeyNode As New TreeNode(prwdg.txtDescription.Text & " (Programm mit dem Hash " & prwdg.txtHash.Text & ")")
            KeyNode.Tag = New ProcessRule(ProcessRule.ProcessRuleConstants.Hash, True, prwdg.txtHash.Text, KeyNode.Text)
            KeyNode.Checked = True
            ProgNode.Nodes.Add(KeyNode)
            KeyNode.EnsureVisible()
            KeyNode = New TreeNode(prwdg.txtDescription.Text & " (Programm mit dem Namen " & prwdg.FileName & ")")
            KeyNode.Tag = New ProcessRule(ProcessRule.ProcessRuleConstants.ProcName, True, prwdg.FileName, KeyNode.Text)
            KeyNode.Checked = True
            ProgNode.Nodes.Add(KeyNode)
            KeyNode.EnsureVisible()
        End If
    End Sub
#End Region

#Region " UI EVENTS "
    ''' <summary>
    ''' Program-page controls follow this box only once a rights set is loaded. During LoadProfile,
    ''' CurrentRightSet is already assigned, so the loaded state takes effect.
    ''' </summary>
    Private Sub chkAdjustProgs_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAdjustProgs.CheckedChanged
        If Not CurrentRightSet Is Nothing Then
            chkAllowOtherProgs.Enabled = chkAdjustProgs.Checked
            chkOnlyExact.Enabled = chkAdjustProgs.Checked
            cmdLoadMyMenu.Enabled = chkAdjustProgs.Checked
            cmdLoadOtherMenu.Enabled = chkAdjustProgs.Checked
            ProgsTree.Enabled = chkAdjustProgs.Checked
            AddProg.Enabled = chkAdjustProgs.Checked
            RemoveEntry.Enabled = chkAdjustProgs.Checked
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Sends "LoadStartMenu" to each selected computer that has a logged-on user and counts the
    ''' requests. Example: three selected with one not logged on gives one message and a count of 2.
    ''' Both load buttons are disabled only if at least one request went out.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoadOtherMenu.Click
        Dim PlugFunc As SolbeLio.CommTeaching.Plugins.CommBase.BasePlugin = DirectCast(MyConnection.PluginInterface.GetPlugin(SolbeLio.CommTeaching.Plugins.CommBase.BasePlugin.DefaultName), SolbeLio.CommTeaching.Plugins.CommBase.BasePlugin)
        Dim CompData As SolbeLio.CommTeaching.Plugins.CommBase.CommSocketList = PlugFunc.GetSelection("Bitte wählen Sie den Computer aus, von dem das Startmenü geladen werden soll.", False, False)
        If CompData Is Nothing OrElse CompData.Count = 0 Then
            MsgBox("Sie müssen eine Auswahl treffen, um das Startmenü zu laden!", MsgBoxStyle.Exclamation, "Keine Auswahl getroffen")
            Exit Sub
        End If
        StartmenusToLoad = 0
        Dim cmp As SolbeLio.CommTeaching.Engine.Networking.CommNetworking.CommSocket
        For Each cmp In CompData.Values
            If Not PlugFunc.ComputerLoggedOn(cmp) Then
                MsgBox("Auf dem Computer """ & cmp.OwnKey & """ ist kein Windows- Benutzer angemeldet. Deshalb kann das Startmenü dieses Computers nicht abgerufen werden.", MsgBoxStyle.Exclamation, "Kein Windows- Benutzer angemeldet")
            Else
                cmp.SendSomething(SolbeLio.CommTeaching.Engine.Networking.CommNetworking.Command.FromData("LoadStartMenu", "", MyConnection.Name), cmp.StandardRemoteEndPoint, MyConnection.Name)
                StartmenusToLoad += 1
            End If
        Next
        If StartmenusToLoad > 0 Then
            cmdLoadOtherMenu.Enabled = False
            cmdLoadMyMenu.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Without the help plugin only an error message is shown.
    ''' </summary>
    Private Sub HelpControl5_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpControl5.Click
        If MyConnection.HelpPlug Is Nothing Then
            MsgBox("Die Hilfe ist nicht verfügbar, bitte wenden Sie sich an Ihren Administrator oder fügen Sie das Hilfe- Plugin mit dem Pluginmanager unter ""Extras"", ""Optionen..."" unter ""Plugins"" ein.", MsgBoxStyle.Critical, "Hilfe nicht verfügbar")
        Else
            MyConnection.HelpPlug.ShowContent(MyConnection.CreateSets)
        End If
    End Sub

    ''' <summary>
    ''' A double-click toggles the single selected row's check and then opens that preset's editor.
    ''' </summary>
    Private Sub SysPresetList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SysPresetList.DoubleClick
        If SysPresetList.SelectedItems.Count = 1 Then
            SysPresetList.SelectedItems.Item(0).Checked = Not SysPresetList.SelectedItems.Item(0).Checked
            ChangeSysPreset_Click(sender, e)
        End If
    End Sub
#End Region
End Class
End Namespace
