' A settings panel whose two buttons each open a modal setup dialog for the plugin, one for
' internet sharing and one for folder sharing. Using disposes each dialog once ShowDialog returns.
Namespace PermissionManagement
Friend NotInheritable Class frmSettingsPanel
    Inherits Docking.DockChild


    Private MYc As PermissionManagementPlugin


    Sub New(ByVal My As PermissionManagementPlugin)
        MyBase.New()
        InitializeComponent()
        MYc = My

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Using InternetSet As New InternetSetup(MYc)
            InternetSet.ShowDialog()
        End Using
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Using FolderSet As New FolderSetup(MYc)
            FolderSet.ShowDialog()
        End Using
    End Sub
End Class
End Namespace
