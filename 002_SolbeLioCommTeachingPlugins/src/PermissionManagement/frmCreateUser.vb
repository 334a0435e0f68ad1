' Dialog that asks for the name of a new permission set and offers help through the plugin passed
' in. CreateNewUser is the entry point. It shows the form modally, reads the text box before the
' Using block disposes the form, and turns the entered name into a new RightSet.
Namespace PermissionManagement
Partial Friend NotInheritable Class frmCreateUser
    Inherits SolbeLio.CommTeaching.GUIExtensions.IconForm

#Region " Variablen "

    Private myc As PermissionManagementPlugin
#End Region

    Public Sub New(ByVal myc As PermissionManagementPlugin)
        MyBase.New()
        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        Me.myc = myc
    End Sub

    Public Shared Function CreateNewUser(ByVal Myc As PermissionManagementPlugin) As RightSet
        Using frm As New frmCreateUser(Myc)
        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim prefset As New RightSet
            ' Only exactly empty text is rejected. The user is told, and Nothing is returned
            ' instead of a nameless set, the same as on cancel.
            If (frm.txtUsername.Text = "") Then
                MsgBox("Sie müssen einen Namen für die Berechtigung eingeben, um sie erstellen zu können.", 64, "Ungültiger Name")
                prefset = Nothing
            Else
                prefset.Name = frm.txtUsername.Text
            End If
            Return prefset
        End If
        End Using
        Return Nothing
    End Function

    Private Sub HelpControl1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpControl1.Click
        ' Without a help plugin, only an error message appears. Otherwise the help plugin is given
        ' myc.CreateSets.
        If myc.HelpPlug Is Nothing Then
            MsgBox("Die Hilfe ist nicht verfügbar, bitte wenden Sie sich an Ihren Administrator oder fügen Sie das Hilfe- Plugin mit dem Pluginmanager unter ""Extras"", ""Optionen..."" unter ""Plugins"" ein.", 16, "Hilfe nicht verfügbar")
            Exit Sub
        Else
            myc.HelpPlug.ShowContent(myc.CreateSets)
        End If

    End Sub
End Class
End Namespace
