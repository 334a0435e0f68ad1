' Locks the computers selected in the room view and opens help for the panel. The plugin passed to
' the constructor supplies the selected sockets, the logon check, the lock command and the help
' plugin. It must therefore be set before either click handler runs.
Namespace PermissionManagement
Partial Friend NotInheritable Class frmLockComputerPanel

    Private Myc As PermissionManagementPlugin
    Public Sub New(ByVal Mycs As PermissionManagementPlugin)
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Myc = Mycs
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim LockedCount As Integer
        ' Only computers that have a logged-on user are sent the command and counted. Each skipped
        ' computer gets its own message box, so three selected computers without users produce
        ' three boxes and then the summary box.
        For Each s As Engine.Networking.CommNetworking.CommSocket In Myc.Roomview.GetSelectedCommSockets.Values
            If Myc.BasePlug.ComputerLoggedOn(s) Then
                LockedCount += 1
                ' The checkbox state selects which lock command the plugin builds.
                s.SendSomething(Myc.GetLockCommand(Me.CheckBox1.Checked), s.StandardRemoteEndPoint, Myc.Name)
            Else
                MsgBox("Der Computer " & s.OwnKey & " wird nicht gesperrt, da kein Benutzer auf ihm angemeldet ist.", MsgBoxStyle.Information, "Kein Benutzer angemeldet")
            End If
        Next
        If LockedCount = 0 Then
            MsgBox("Sie haben keine verbundenen Computer mit angemeldetem Benutzer in der Raumansicht ausgewählt.", MsgBoxStyle.Information, "Keine Computer gesperrt")
        End If
        ' The dialog result is set to OK even when nothing was locked.
        Me.Button1.FindForm.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub HelpControl1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpControl1.Click
        If Myc.HelpPlug Is Nothing Then
            MsgBox("Die Hilfe ist nicht verfügbar, bitte wenden Sie sich an Ihren Administrator oder fügen Sie das Hilfe- Plugin mit dem Pluginmanager unter ""Extras"", ""Optionen..."" unter ""Plugins"" ein.", MsgBoxStyle.Critical, "Hilfe nicht verfügbar")
        Else
            Myc.HelpPlug.ShowContent(Myc.LockComputerHelp)
        End If
    End Sub
End Class
End Namespace
