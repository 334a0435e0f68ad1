' Docked settings panel that lets an administrator choose a network share as the root folder for
' the permission plugin's folders. Choosing a folder shows it in the label and creates the
' general, user and teacher subfolders beneath it. OK copies the label text into the shared
' RootFolder, writes it into every right set and the default user, refreshes their computers and
' saves the settings. The label text also carries state: the placeholder sentence means no folder
' is set, and the clear button deletes known subfolders under the saved RootFolder.
#Region "Namespaces"

Imports SolbeLio.CommTeaching.GUIExtensions
Imports System.Windows.Forms
Imports SolbeLio.CommTeaching.Plugins.CommBase
Imports System.IO
Imports System.Net

#End Region

Namespace PermissionManagement
Friend NotInheritable Class FolderSetup
    Inherits Docking.DockChild

#Region "Globals"

    ''' <summary>
    ''' Plugin instance that supplies the right sets, the default user, the help plugin and settings
    ''' persistence.
    ''' </summary>
    Dim MyConnection As PermissionManagementPlugin

#End Region


#Region "New"

    Public Sub New(ByVal Myc As PermissionManagementPlugin)
        MyBase.New()

        'set Connection
        MyConnection = Myc

        'Initialize Control
        InitializeComponent()

        ' RootFolder is read through the type, so the label starts out showing the saved folder;
        ' when it is empty the label keeps its initial text.
        If PermissionManagementPlugin.RootFolder <> "" Then
            Label10.Text = PermissionManagementPlugin.RootFolder
        End If


    End Sub

#End Region

#Region "Events"

    Private Sub CtDialogControl1_OkClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CtDialogControl1.OkClicked
        ' The placeholder is turned into an empty string, so a disabled folder ends up saved as an
        ' empty RootFolder.
        If Label10.Text = "(Sie haben noch keinen Ordner festgelegt)" Then
            Label10.Text = ""
        End If

        ' Only skipped when both are empty; for example, disabling an existing folder gives a
        ' label of "" and a non-empty RootFolder, so the block runs and RootFolder becomes "".
        If Label10.Text <> "" OrElse PermissionManagementPlugin.RootFolder <> "" Then

            ' Right sets are rewritten and refreshed only when the path actually changed, while
            ' SaveSettings below runs in every case.
            If PermissionManagementPlugin.RootFolder <> Label10.Text Then
                'set RootFolder
                PermissionManagementPlugin.RootFolder = Label10.Text

                'change folder information
                For Each aRightSet As RightSet In MyConnection.RightSets
                    aRightSet.FolderAccessRights.ServerRootPath = PermissionManagementPlugin.RootFolder

                    'update
                    MyConnection.RefreshComputersLoadedOn(aRightSet)
                Next

                ' The default user is not part of RightSets, so it is updated and refreshed
                ' separately.
                MyConnection.DefaultUser.FolderAccessRights.ServerRootPath = PermissionManagementPlugin.RootFolder

                'update
                MyConnection.RefreshComputersLoadedOn(MyConnection.DefaultUser)

            End If

        End If

        ' SAVE!
        MyConnection.SaveSettings()
    End Sub

    Private Sub HelpControl1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpControl1.Click
        If MyConnection.HelpPlug Is Nothing Then
            MsgBox("Die Hilfe ist nicht verfügbar, bitte wenden Sie sich an Ihren Administrator oder fügen Sie das Hilfe- Plugin mit dem Pluginmanager unter ""Extras"", ""Optionen..."" unter ""Plugins"" ein.", MsgBoxStyle.Critical, "Hilfe nicht verfügbar")
        Else
            ' Opens the help content that the plugin exposes for setting up folder sharing.
            MyConnection.HelpPlug.ShowContent(MyConnection.SetupFolderSharing)
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdChoose.Click
        Dim dlg As New OpenDirectoryDialog()

        dlg.Description = "Bitte wählen Sie einen Ordner aus, der als Hauptordner für alle " + Localization.CurrentSoftwareName + "- Ordner gelten soll."

        If dlg.ShowDialog(OpenDirectoryDialog.FolderBrowserFolder.NetworkNeighborhood) = DialogResult.OK Then
            ' Only UNC paths are accepted; a local path such as C:\Data leaves the label
            ' unchanged.
            If Not dlg.ReturnPath.StartsWith("\\") Then
                MsgBox("Sie müssen einen Netzwerkordner auswählen. Sie finden diesen unter Netzwerkumgebung unter " + Dns.GetHostName + ".")
                Exit Sub
            End If


            ' Clearing works on the saved RootFolder and not on the label, so a chosen but unsaved
            ' folder is not the one emptied.
            If Label10.Text <> "(Sie haben noch keinen Ordner festgelegt)" Then
                'mbox
                If MsgBox("Wollen Sie den alten Ordner leeren?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Alten Ordner leeren?") = MsgBoxResult.Yes Then
                    Button2_Click(Nothing, Nothing)
                End If
            End If

            ' The label is set before the subfolders are created, so it keeps the new path even if
            ' creation fails, and OK would then save it.
            Label10.Text = dlg.ReturnPath

            'add folders here
            Dim di As New DirectoryInfo(dlg.ReturnPath)
            'Benutzerpermissions
            Try
                di.CreateSubdirectory(FolderAccessInfo.GeneralFolderName)
                di.CreateSubdirectory(FolderAccessInfo.UserFolderName)
                di.CreateSubdirectory(FolderAccessInfo.TeacherFolderName)
            Catch ex As Exception
                MsgBox("Auf den Ordner konnte nicht geschrieben werden. Stellen Sie sicher, dass die Benutzer auf den Ordner Zugriff haben. Falls weiter Probleme bestehen, wenden Sie sich bitte an den " + Localization.CurrentSoftwareName + " Support.", MsgBoxStyle.Critical)
            End Try
        End If
    End Sub


    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        If PermissionManagementPlugin.RootFolder = "" Then
            Exit Sub
        End If

        'clear old folders
        Dim di As New DirectoryInfo(PermissionManagementPlugin.RootFolder)

        Try
            ' CreateSubdirectory returns the folder and creates it if it is missing, so
            ' Delete(True) removes it recursively either way; errors are swallowed so the
            ' remaining deletions still run.
            di.CreateSubdirectory("Etagen").Delete(True)
        Catch
        End Try

        Try
            di.CreateSubdirectory("Berechtigungen").Delete(True)
        Catch
        End Try

        Try
            di.CreateSubdirectory("Allgemein").Delete(True)
        Catch
        End Try

        Try
            di.CreateSubdirectory("Räume").Delete(True)
        Catch
        End Try

        Try
            di.CreateSubdirectory(FolderAccessInfo.UserFolderName).Delete(True)
        Catch
        End Try
        ' The teacher folder is deleted only after a separate confirmation.
        If MsgBox("Soll auch der Lehrer/Administrator- Ordner gelöscht werden?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Lehrer- Ordner löschen?") = MsgBoxResult.Yes Then
            Try
                di.CreateSubdirectory("Lehrerordner").Delete(True)
            Catch
            End Try
        End If

    End Sub


#End Region

    Private Sub cmdDisable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDisable.Click
        ' Only shows the placeholder; RootFolder itself is cleared when OK is clicked.
        Label10.Text = "(Sie haben noch keinen Ordner festgelegt)"
    End Sub
End Class
End Namespace
