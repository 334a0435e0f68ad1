Imports Microsoft.Win32
Imports System.Xml.Serialization
Imports SolbeLio.CommTeaching.Engine.Networking

Namespace Updater
Partial Friend NotInheritable Class frmUpdateClient

    ''' <summary>
    ''' The owning update plugin, stored once by the constructor and used throughout for its
    ''' connection list, its name as sender, logging and the help plugin.
    ''' </summary>
    Private MYConnection As UpdatePlugin
    Public Sub New(ByVal Myc As UpdatePlugin)
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        Me.InitializeComponent()

        'Fügen Sie alle Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.MYConnection = Myc
    End Sub

    ''' <summary>
    ''' Checks each distinct installed version for an available update and writes the result into a
    ''' third column. Rows are grouped by the version text in column 1, so one availability check
    ''' covers every computer that reports that version.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            ' With an empty list, GetList is run first so that at least the local computer's row
            ' exists before checking.
            If ListView1.Items.Count = 0 Then
                Me.GetList()
            End If
            Dim Key As String
            Dim Lv As ListViewItem
            Dim UpdateObject As New SortedList
            For Each Lv In ListView1.Items
                ' The version text is the key, so duplicate versions are checked once. For
                ' example, three rows reporting versions A, A and B lead to two checks, one for A
                ' and one for B.
                If Not UpdateObject.ContainsKey(Lv.SubItems(1).Text) Then
                    UpdateObject.Add(Lv.SubItems(1).Text, Lv)
                End If
            Next
            For Each Key In UpdateObject.Keys
                Dim o As Extensions.MsiUpdater.UpdateError
                Dim t As String
                Dim UpdateHash As String

                o = SolbeLio.CommTeaching.Extensions.MsiUpdater.GetUpdateIsAvailable(Key, t, True, UpdateHash)
                If o = Extensions.MsiUpdater.UpdateError.UpdateOK Then
                    For Each Lv In ListView1.Items
                        If Lv.SubItems(1).Text = Key Then
                            ' Rows can still have only name and version, so a status column is
                            ' added before index 2 is written to.
                            If Lv.SubItems.Count = 2 Then
                                Lv.SubItems.Add("")
                            End If
                            Lv.SubItems(2).Text = "Das Update kann heruntergeladen werden."
                            Lv.Checked = True
                            ' The download address and the expected hash are packed into the Tag
                            ' with "-ö-" between them. Button3_Click splits on this separator,
                            ' taking part 0 as the address and part 1 as the hash.
                            Lv.Tag = t & "-ö-" & UpdateHash
                        End If
                    Next
                ElseIf o = Extensions.MsiUpdater.UpdateError.UpdaterServerIsDown Then
                    For Each Lv In ListView1.Items
                        If Lv.SubItems(1).Text = Key Then
                            If Lv.SubItems.Count = 2 Then
                                Lv.SubItems.Add("")
                            End If
                            ' A row is unchecked here but its Tag is not cleared, so an address
                            ' from an earlier successful check stays in place.
                            Lv.Checked = False
                            Lv.SubItems(2).Text = "Die Update- Seite konnte nicht kontaktiert werden."
                        End If
                    Next
                ElseIf o = Extensions.MsiUpdater.UpdateError.NothingToUpdate Then
                    For Each Lv In ListView1.Items
                        If Lv.SubItems(1).Text = Key Then
                            If Lv.SubItems.Count = 2 Then
                                Lv.SubItems.Add("")
                            End If
                            Lv.Checked = False
                            Lv.SubItems(2).Text = "Das System ist auf dem neuesten Stand."
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            ' Every error in the check is logged as a critical software error instead of being
            ' shown to the user.
            Me.MYConnection.Logging.Log(Logging.LoggingPlugin.ErrorImportance.Criticial, Logging.LoggingPlugin.ErrorType.SoftwareError, Logging.LoggingPlugin.ErrorSource.Unknown, "Fehler beim Updaten der Computer: " & ex.ToString, "Wenden Sie sich an den Hersteller, falls weiter Probleme auftreten", 0, "Updater", "Lokaler Computer")
        End Try
    End Sub
    ''' <summary>
    ''' Clears the list and sends a GetInstalledVersion command to every open connection. Only the
    ''' local computer's row is added here, with the installed version taken from the updater.
    ''' </summary>
    Friend Sub GetList()
        Try
            Dim Socks As CommBase.CommSocketList = Me.MYConnection.BasePlug.Connections
            Dim CSock As CommNetworking.CommSocket
            ListView1.Items.Clear()
            For Each CSock In Socks.Values
                CSock.SendSomething(CommNetworking.Command.FromData("GetInstalledVersion", "", MYConnection.Name), CSock.StandardRemoteEndPoint, MYConnection.Name)
            Next
            ListView1.Items.Add("(lokaler Computer)").SubItems.Add(SolbeLio.CommTeaching.Extensions.MsiUpdater.GetVersionInstalled)
        Catch ex As Exception
            Me.MYConnection.Logging.Log(Logging.LoggingPlugin.ErrorImportance.Criticial, Logging.LoggingPlugin.ErrorType.SoftwareError, Logging.LoggingPlugin.ErrorSource.Unknown, "Fehler beim Updaten der Computer: " & ex.ToString, "Wenden Sie sich an den Hersteller, falls weiter Probleme auftreten", 0, "Updater", "Lokaler Computer")
        End Try
    End Sub

    ''' <summary>
    ''' Downloads each checked version once and verifies it against the stored hash. It then sends
    ''' the package to every checked remote computer with that version and installs it locally if
    ''' the local row is checked.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Try
            Dim UpdatePackages As New SortedList
            Dim Fname() As String
            Dim Data()() As Byte
            Dim LocalUpdate As Byte()
            Dim CSock As CommNetworking.CommData
            ' ReDim to -1 gives empty arrays whose UBound is -1, so the first ReDim Preserve makes
            ' index 0.
            ReDim Data(-1)
            ReDim Fname(-1)
            '1. Zu allererst kommt der Download
            Dim o As ListViewItem
            For Each o In ListView1.Items
                If o.Checked Then
                    ' Only rows given a status column and a non-empty Tag by Button1_Click are
                    ' downloaded.
                    If o.SubItems.Count = 3 AndAlso CStr(o.Tag) <> "" Then
                        If Not UpdatePackages.ContainsKey(o.SubItems(1).Text) Then
                            'Download durchführen
                            ReDim Preserve Data(UBound(Data) + 1)
                            ' Data and Fname grow together, so index i in both refers to the same
                            ' download. On a hash mismatch, the Fname slot stays Nothing and the
                            ' send loop can never match it.
                            ReDim Preserve Fname(UBound(Fname) + 1)
                            Me.Label1.Text = "Update wird heruntergeladen von " & Split(o.Tag.ToString, "-ö-")(0) & ". Bitte warten..."
                            Me.Cursor = Cursors.WaitCursor
                            Data(UBound(Data)) = GUIExtensions.Downloader.GetURL(Split(o.Tag.ToString(), "-ö-")(0), True)
                            If Data(UBound(Data)) Is Nothing Then
                                Me.Label1.Text = "Update konnte nicht heruntergeladen werden"
                            End If
                            Me.Cursor = Cursors.Default
                            'MD5!
                            If SolbeLio.CommTeaching.Extensions.MD5Hasher.Hash(Data(UBound(Data))) = Split(o.Tag.ToString, "-ö-")(1) Then
                                Me.Label1.Text = "Update wurde heruntergeladen von " & Split(o.Tag.ToString, "-ö-")(0) & "."
                                Fname(UBound(Fname)) = o.SubItems(1).Text
                                UpdatePackages.Add(o.SubItems(1).Text, o.SubItems(0).Text)
                            Else
                                Me.Label1.Text = "Update ist korrupt: " & Split(o.Tag.ToString, "-ö-")(0) & "."
                            End If
                        End If
                    End If
                End If
            Next
            If UpdatePackages.Count > 0 Then
                Label1.Text = "Alle Updates wurden heruntergeladen"
            Else
                ' When nothing valid was downloaded, the method returns here, nothing is sent or
                ' installed and the label keeps its last download message.
                Return
            End If
            'Jetzt senden wir die Update Datein an die 
            CSock = CommNetworking.CommData.FromData(Me.MYConnection.Name, Nothing, "UpdatePC")
            For Each o In ListView1.Items
                If o.Checked Then
                    If o.SubItems.Count = 3 AndAlso CStr(o.Tag) <> "" Then
                        Dim i As Integer
                        ' Finds the download whose version matches this row. Exit For stops at the
                        ' first match, so a row is served by only one package.
                        For i = 0 To UBound(Fname)
                            If (o.SubItems(1).Text = Fname(i)) And (UpdatePackages.ContainsKey(Fname(i))) And (o.SubItems(1).Text <> "") And (CStr(o.Tag) <> "") Then
                                If o.Text = "(lokaler Computer)" Then
                                    LocalUpdate = Data(i)
                                Else
                                    CSock.Buffer = Data(i)
                                    CSock.Compress = True
                                    Me.Label1.Text = "Das Update wird auf den Computer " & o.Text & " übertragen und anschließend asynchron installiert."
                                    ' The row's display text is used as the key into the
                                    ' connection list, so remote rows must carry their connection
                                    ' name as text.
                                    Me.MYConnection.SendSomething(CSock, Me.MYConnection.BasePlug.Connections.Item(o.Text).StandardRemoteEndPoint)
                                    o.SubItems(2).Text = "Update wurde gesendet..."
                                End If
                                Exit For
                            End If
                        Next
                    End If
                End If
            Next
            If Not LocalUpdate Is Nothing Then
                Label1.Text = "Das Update wird asynchron lokal installiert..."
                Dim tempf As String = System.IO.Path.GetTempPath
                ' Makes sure the temp folder ends in a backslash before the file name is appended.
                If Not tempf.EndsWith("\") Then
                    tempf &= "\"
                End If
                Try
                    Dim tempfs As New System.IO.FileStream(tempf & "update.msp", IO.FileMode.OpenOrCreate, IO.FileAccess.Write)
                    ' OpenOrCreate keeps the content of an existing file, so it is truncated
                    ' first. Otherwise a shorter patch would leave old bytes at the end.
                    tempfs.SetLength(0)
                    tempfs.Write(LocalUpdate, 0, LocalUpdate.Length)
                    tempfs.Flush()
                    tempfs.Close()
                    ' Installation runs asynchronously with MyCallBack as its completion callback,
                    ' so the following label text and "Bereit." are shown before the install
                    ' finishes.
                    UpdaterApp.InstallUpdate(tempf & "update.msp", False, New UpdaterApp.Ready(AddressOf MyCallBack))
                    Me.Label1.Text = "Das Update wird nun lokal installiert..."
                Catch ex As Exception
                    ' Any failure while writing the temp file or starting the install is reported
                    ' as a missing access right.
                    MsgBox("Auf die Aktualisierungs- Datei konnte nicht zugegriffen werden. Stellen Sie sicher, dass Sie genügend Zugriffsrechte besitzen. Melden Sie sich evt. als Administrator am System an.", MsgBoxStyle.Exclamation, "Zugriff verweigert")
                End Try

            End If
            Me.Label1.Text = "Bereit."
        Catch ex As Exception
            Me.MYConnection.Logging.Log(Logging.LoggingPlugin.ErrorImportance.Criticial, Logging.LoggingPlugin.ErrorType.SoftwareError, Logging.LoggingPlugin.ErrorSource.Unknown, "Fehler beim Updaten der Computer: " & ex.ToString, "Wenden Sie sich an den Hersteller, falls weiter Probleme auftreten", 0, "Updater", "Lokaler Computer")
        End Try
    End Sub

    ''' <summary>
    ''' Runs when the local install completes. It refreshes the local row's version and clears its
    ''' status, Tag and check mark, so a later Button3_Click does not install the same package
    ''' again.
    ''' </summary>
    Public Sub MyCallBack()
        For Each lv As ListViewItem In Me.ListView1.Items
            If lv.Text = "(lokaler Computer)" Then
                If lv.SubItems.Count >= 2 Then
                    lv.SubItems(1).Text = SolbeLio.CommTeaching.Extensions.MsiUpdater.GetVersionInstalled
                    If lv.SubItems.Count = 3 Then
                        lv.SubItems(2).Text = ""
                        lv.Tag = ""
                        lv.Checked = False
                    End If
                End If
                ' Only the first row named as the local computer is updated.
                Exit For
            End If
        Next
        Me.Label1.Text = "Das Update wurde lokal ausgeführt."
    End Sub

    Public Overrides ReadOnly Property DockingInfo() As SolbeLio.CommTeaching.Docking.DockChild.DockInfo
        Get
            ' Reports no docking and uses the form's current size for all three size arguments.
            Return New SolbeLio.CommTeaching.Docking.DockChild.DockInfo(System.Windows.Forms.DockStyle.None, False, False, False, False, Me.Size, Me.Size, Me.Size)
        End Get
    End Property

    Private Sub HelpControl1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpControl1.Click
        ' Without a loaded help plugin, the user gets instructions for adding it instead of help
        ' content.
        If Me.MYConnection.HelpPlug Is Nothing Then
            MsgBox("Die Hilfe ist nicht verfügbar, bitte wenden Sie sich an Ihren Administrator oder fügen Sie das Hilfe- Plugin mit dem Pluginmanager unter ""Extras"", ""Optionen..."" unter ""Plugins"" ein.", MsgBoxStyle.Critical, "Hilfe nicht verfügbar")
        Else
            Me.MYConnection.HelpPlug.ShowContent(MYConnection.UpdateSoftware)
        End If
    End Sub

End Class
End Namespace
