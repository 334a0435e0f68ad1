' A docked settings panel that edits the proxy setup of a PermissionManagementPlugin: which
' computer runs the proxy, whether an upstream proxy is used, and the HTTP and FTP ports. On load
' it copies ProxySettings into the controls, using defaults for ports that are not positive. It
' keeps ProxyComputer only if it is the local-PC text or matches a connection of the base plugin.
' Label2 holds the chosen address, the local-PC text or a placeholder text, and most handlers test
' against that placeholder. Choosing or clearing a computer first disables and saves the old
' proxy, and OK writes every control back before saving and refreshing.
Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking
Imports SolbeLio.CommTeaching.Plugins.CommBase


Namespace PermissionManagement
Friend NotInheritable Class InternetSetup
    Inherits Docking.DockChild

    ''' <summary>
    ''' Plugin whose settings every handler reads or writes; it must not be Nothing, because Load
    ''' and every handler dereference it.
    ''' </summary>
    Dim MyConnection As PermissionManagementPlugin

    Public Sub New(ByVal Myc As PermissionManagementPlugin)
        MyBase.New()

        MyConnection = Myc

        'Dieser Aufruf ist für den Windows Form Designer erforderlich.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' UseProxy is the inverse of the gateway option. Upstream addresses are kept only in proxy
    ''' mode, but all ports are copied in either mode.
    ''' </summary>
    Private Sub CtDialogControl1_OkClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CtDialogControl1.OkClicked
        If OptionGateway.Checked Then
            MyConnection.ProxySettings.UseProxy = False
        Else
            MyConnection.ProxySettings.UseProxy = True
        End If
        If Not Label2.Text = "(kein Computer ausgewählt)" Then
            MyConnection.ProxyComputer = Label2.Text
            MyConnection.ProxySettings.EnableProxy = True
        Else
            MyConnection.ProxySettings.EnableProxy = False
        End If
        If txtHTTPProxy.Text <> "" AndAlso OptionGateway.Checked = False Then
            MyConnection.ProxySettings.HTTPProxyAddress = txtHTTPProxy.Text
        Else
            MyConnection.ProxySettings.HTTPProxyAddress = ""
        End If

        MyConnection.ProxySettings.HTTPPort = CInt(nudHTTPPort.Value)

        If txtFTPProxy.Text <> "" AndAlso OptionGateway.Checked = False Then
            MyConnection.ProxySettings.FTPProxyAddress = txtFTPProxy.Text
        Else
            MyConnection.ProxySettings.FTPProxyAddress = ""
        End If

        MyConnection.ProxySettings.FTPPort = CInt(nudFTPPort.Value)
        MyConnection.ProxySettings.FTPListenPort = CInt(FTPListenPort.Value)
        ' An unticked FTP box is stored as listen port 0, which Load reads back as the unticked
        ' state.
        If CheckBox1.Checked = False Then MyConnection.ProxySettings.FTPListenPort = 0
        MyConnection.ProxySettings.HTTPListenPort = CInt(HTTPListenPort.Value)
        MyConnection.SaveSettings()
        MyConnection.RefreshProxySettings()

    End Sub



    ''' <summary>
    ''' A Nothing selection changes nothing, and an empty one aborts with a warning. Otherwise any
    ''' previously chosen computer has its proxy disabled, saved, refreshed and cleared. After that,
    ''' only the first selected socket's remote address is used.
    ''' </summary>
    Private Sub cmdChoosePC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChoosePC.Click
        Dim Lst As CommSocketList
        Dim BasePlug As BasePlugin
        BasePlug = DirectCast(MyConnection.PluginInterface.GetPlugin(BasePlugin.DefaultName), BasePlugin)
        Lst = BasePlug.GetSelection("Bitte wählen Sie den Computer aus, auf dem der Proxy laufen soll.", False, True)

        If Not Lst Is Nothing Then
            If Lst.Count = 0 Then
                MsgBox("Sie haben keinen Computer ausgewahlt, deshalb wird der Vorgang abgebrochen.", MsgBoxStyle.Exclamation, "Kein Computer ausgewählt.")
                Exit Sub
            End If
            If Label2.Text <> "(kein Computer ausgewählt)" Then
                If Label2.Text <> "(kein Computer ausgewählt)" Then
                    MyConnection.ProxySettings.EnableProxy = False
                    MyConnection.SaveSettings()
                    MyConnection.RefreshProxySettings()
                    MyConnection.ProxyComputer = ""
                End If
            End If
            Label2.Text = CType(Lst.GetByIndex(0), CommSocket).StandardRemoteEndPoint.Address.ToString()
            RefSets()

        End If
    End Sub

    Sub RefSets()
        If Not Label2.Text = "(kein Computer ausgewählt)" Then
            txtProxyInfo.Text = "HTTP- Proxy: " & Label2.Text & " Port: " & CInt(HTTPListenPort.Value) & ", Socks- Proxy: " & Label2.Text & " Port: " & CInt(FTPListenPort.Value)
        Else
            txtProxyInfo.Text = "(kein Proxy)"
        End If
    End Sub


    Private Sub frmInternetSetup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Dummy As CommSocket
        ' A remote computer stays selected only while it matches a connection's remote address. On
        ' a match, the jump to MakeOK skips the clearing below, so a computer that is no longer
        ' connected shows as the placeholder.
        If Not MyConnection.ProxyComputer = PermissionManagementPlugin.LocalPCText Then

            For Each Dummy In DirectCast(MyConnection.PluginInterface.GetPlugin(BasePlugin.DefaultName), BasePlugin).Connections
                ' The double negation reads as "the address equals ProxyComputer".
                If Not Dummy.StandardRemoteEndPoint.Address.ToString() <> MyConnection.ProxyComputer Then
                    GoTo MakeOK
                End If
            Next

            MyConnection.ProxyComputer = ""

        End If
MakeOK:
        If MyConnection.ProxyComputer <> "" Then
            Label2.Text = MyConnection.ProxyComputer
        Else
            Label2.Text = "(kein Computer ausgewählt)"
        End If


        txtHTTPProxy.Text = MyConnection.ProxySettings.HTTPProxyAddress
        txtFTPProxy.Text = MyConnection.ProxySettings.FTPProxyAddress

        ' A port of 0 or less falls back to 8080 for HTTP and 2121 for FTP.
        If MyConnection.ProxySettings.HTTPPort > 0 Then
            nudHTTPPort.Value = MyConnection.ProxySettings.HTTPPort
        Else
            nudHTTPPort.Value = 8080
        End If
        ' Setting these options raises OptionGateway_CheckedChanged, which enables the upstream
        ' controls to match.
        OptionGateway.Checked = Not MyConnection.ProxySettings.UseProxy
        OptionUseProxy.Checked = MyConnection.ProxySettings.UseProxy
        If MyConnection.ProxySettings.FTPPort > 0 Then
            nudFTPPort.Value = MyConnection.ProxySettings.FTPPort
        Else
            nudFTPPort.Value = 2121
        End If

        If MyConnection.ProxySettings.HTTPListenPort > 0 Then
            HTTPListenPort.Value = MyConnection.ProxySettings.HTTPListenPort
        Else
            HTTPListenPort.Value = 8080
        End If


        ' A listen port of 0 shows 2121 but turns FTP forwarding off in the form, mirroring what
        ' OK stores when the box is unticked.
        If MyConnection.ProxySettings.FTPListenPort > 0 Then
            FTPListenPort.Value = MyConnection.ProxySettings.FTPListenPort
        Else
            FTPListenPort.Value = 2121
            FTPListenPort.Enabled = False
            CheckBox1.Checked = False
        End If
        RefSets()

    End Sub

    ''' <summary>
    ''' Clears the selection, first tearing down an active proxy in the same order cmdChoosePC uses.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If Label2.Text <> "(kein Computer ausgewählt)" Then
            MyConnection.ProxySettings.EnableProxy = False
            MyConnection.SaveSettings()
            MyConnection.RefreshProxySettings()
            MyConnection.ProxyComputer = ""
        End If
        Label2.Text = "(kein Computer ausgewählt)"
        RefSets()
    End Sub

    ''' <summary>
    ''' The upstream FTP fields are usable only when FTP is ticked and proxy mode is chosen.
    ''' CheckBox1_CheckedChanged applies the same rule, so the result does not depend on which
    ''' control changed last.
    ''' </summary>
    Private Sub OptionGateway_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionGateway.CheckedChanged
        GroupBox2.Enabled = Not OptionGateway.Checked
        nudFTPPort.Enabled = CheckBox1.Checked AndAlso Not OptionGateway.Checked
        txtFTPProxy.Enabled = CheckBox1.Checked AndAlso Not OptionGateway.Checked
        Label6.Enabled = CheckBox1.Checked AndAlso Not OptionGateway.Checked
    End Sub


    Private Sub HTTPListenPort_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HTTPListenPort.ValueChanged
        RefSets()
    End Sub

    Private Sub FTPListenPort_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FTPListenPort.ValueChanged
        RefSets()
    End Sub

    ''' <summary>
    ''' Runs the same teardown, then selects the local PC, which OK stores as ProxyComputer with
    ''' EnableProxy True.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If Label2.Text <> "(kein Computer ausgewählt)" Then
            MyConnection.ProxySettings.EnableProxy = False
            MyConnection.SaveSettings()
            MyConnection.RefreshProxySettings()
            MyConnection.ProxyComputer = ""
        End If
        Label2.Text = PermissionManagementPlugin.LocalPCText
        RefSets()
    End Sub


    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' The listen-port field depends only on the checkbox, unlike the upstream FTP fields
        ' below.
        FTPListenPort.Enabled = CheckBox1.Checked
        nudFTPPort.Enabled = CheckBox1.Checked AndAlso Not OptionGateway.Checked
        txtFTPProxy.Enabled = CheckBox1.Checked AndAlso Not OptionGateway.Checked
        Label6.Enabled = CheckBox1.Checked AndAlso Not OptionGateway.Checked
    End Sub

    Private Sub HelpControl2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpControl2.Click
        ' Without a help plugin, a message box is shown instead of the SetupInternet topic.
        If MyConnection.HelpPlug Is Nothing Then
            MsgBox("Die Hilfe ist nicht verfügbar, bitte wenden Sie sich an Ihren Administrator oder fügen Sie das Hilfe- Plugin mit dem Pluginmanager unter ""Extras"", ""Optionen..."" unter ""Plugins"" ein.", MsgBoxStyle.Critical, "Hilfe nicht verfügbar")
        Else
            MyConnection.HelpPlug.ShowContent(MyConnection.SetupInternet)
        End If
    End Sub
End Class
End Namespace
