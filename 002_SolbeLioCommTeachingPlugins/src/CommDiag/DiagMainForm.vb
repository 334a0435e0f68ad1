' Checks the computers selected in the room view and turns the result into an HTML report. RunTest
' builds one list-view row per computer with six cells: the name, then connection, logged-on user,
' plugins, admin password and service status, each colored green, yellow, red or white. For each
' connected computer it also sends ApplyList, IsAdminPWSet and IsService commands. Button4_Click
' later reads only the cell colors, so a status changed without recoloring its cell does not reach
' the report. The plugin's Results collection holds the same row objects that the list view shows.
Imports SolbeLio.CommTeaching.Plugins.Roomview
Imports SolbeLio.CommTeaching.Engine.Networking
Imports SolbeLio.CommTeaching.Engine.Serialization
Imports SolbeLio.CommTeaching.PluginIFace
Imports SolbeLio.CommTeaching.Plugins.CommBase.PluginPrototypes
Imports SolbeLio.CommTeaching.Plugins.CommBase
Imports SolbeLio.CommTeaching.Plugins.Help
Imports System.IO
Imports System.Text

Namespace CommDiag

    ''' <summary>
    ''' Dock child window holding the diagnosis list. It takes the selection from the room view
    ''' plugin, and sockets, results, browser and help from the diagnosis plugin.
    ''' </summary>
    Friend NotInheritable Class DiagMainForm
        Inherits SolbeLio.CommTeaching.Docking.DockChild

        Private RV As RoomviewPlugin
        Private CD As CommDiagPlugin

        Public Computers As SortedList

        ''' <summary>
        ''' Keeps the last generated report file referenced after Button4_Click returns.
        ''' </summary>
        Private L As SupportFile

        ''' <summary>
        ''' Only stores the two plugin references. RunTest and the click handlers use both without a
        ''' null check, so they must not be Nothing.
        ''' </summary>
        Public Sub New(ByVal RVP As RoomviewPlugin, ByVal CDP As CommDiagPlugin)
            InitializeComponent()
            RV = RVP
            CD = CDP
        End Sub

        Private Sub cmdStart_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdStart.Click
            RunTest()
        End Sub

        Public Sub RunTest()
            ' Only the computers currently selected in the room view are tested.
            Dim c As ComputerCollection = RV.GetAllSelectedComputers
            ' With an empty selection only the message is shown, and the previous rows and results
            ' stay unchanged.
            If c.Count = 0 Then
                MsgBox("Bitte wählen Sie mindestens einen Computer in der Raumansicht aus.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Nicht genügend Computer ausgewählt")
            Else
                ' Pairs with EndUpdate after the loop, so the list is redrawn once instead of once
                ' per added cell.
                lvRes.BeginUpdate()
                ' Both collections are cleared together so they describe the same set of
                ' computers.
                CD.Results.Clear()
                lvRes.Items.Clear()
                For Each Z As Roomview.Computer In c
                    Dim LI As New ListViewItem(Z.Name)
                    ' Without this the per-cell colors added below would be ignored and every cell
                    ' would use the row's style.
                    LI.UseItemStyleForSubItems = False
                    ' Stores the row under the computer's name in the plugin's Results.
                    CD.Results.Add(Z.Name, LI)
                    lvRes.Items.Add(LI)
                    If Z.ComputerIsOn Then
                        LI.SubItems.Add("Hergestellt", Color.Black, Color.LimeGreen, LI.Font)
                    Else
                        ' A disconnected computer gets a red connection cell, then one plus three
                        ' white "(unbekannt)" cells. This keeps the row at six cells like
                        ' connected rows, so index-based access elsewhere stays valid.
                        LI.SubItems.Add("Nicht verbunden", Color.Black, Color.Red, LI.Font)
                        LI.SubItems.Add("(unbekannt)", Color.Black, Color.White, LI.Font)
                        For i As Integer = 0 To 2
                            LI.SubItems.Add("(unbekannt)", Color.Black, Color.White, LI.Font)
                        Next
                        ' No commands are sent to a disconnected computer.
                        Continue For
                    End If
                    If Z.UserLoggedOn Then
                        LI.SubItems.Add("Angemeldet", Color.Black, Color.LimeGreen, LI.Font)
                    Else
                        ' Yellow counts as a problem in the report, just like red.
                        LI.SubItems.Add("Kein Benutzer angemeldet", Color.Black, Color.Yellow, LI.Font)
                    End If
                    ' The plugin cell starts red, so the report lists the computer under missing
                    ' plugins unless the cell is recolored. The password and service cells start
                    ' white and are never reported as they are.
                    LI.SubItems.Add("(unbekannt)", Color.Black, Color.Red, LI.Font)
                    For i As Integer = 0 To 1
                        LI.SubItems.Add("(unbekannt)", Color.Black, Color.White, LI.Font)
                    Next

                    ' Starts as Nothing. VB concatenation treats Nothing as empty, so for plugins
                    ' named A and B the loop yields "A;B;" with a trailing separator.
                    Dim SendAs As String = Nothing
                    For Each P As Plugin In DirectCast(CD.PluginInterface, SortedList).Values
                        ' Plugins that are not CommPluginPrototype are always listed; prototypes
                        ' are listed only when RequiredOnStudentPCs is True.
                        If Not (TypeOf P Is CommPluginPrototype) OrElse DirectCast(P, CommPluginPrototype).RequiredOnStudentPCs Then
                            SendAs += P.Name + ";"
                        End If
                    Next
                    ' Looks up this computer's socket by name; every command below goes to its
                    ' StandardRemoteEndPoint.
                    Dim NS As CommNetworking.CommSocket = CD.BasePlug.GetComputer(Z.Name)
                    ' In VB, Nothing = "" is True. When no plugin qualified, no ApplyList is sent
                    ' and the plugin cell (index 3) is marked green "Vorhanden" directly.
                    If SendAs <> "" Then
                        NS.SendSomething(CommNetworking.Command.FromData("ApplyList", CD.Name, New CommNetworking.Argument("Plugins", SendAs)), NS.StandardRemoteEndPoint, CD.Name)
                    Else
                        LI.SubItems.Item(3).Text = "Vorhanden"
                        LI.SubItems.Item(3).BackColor = Color.LimeGreen
                    End If

                    ' Sent to every connected computer, whatever the plugin outcome. The password
                    ' and service cells stay white here.
                    NS.SendSomething(CommNetworking.Command.FromData("IsAdminPWSet", CD.Name), NS.StandardRemoteEndPoint, CD.Name)
                    NS.SendSomething(CommNetworking.Command.FromData("IsService", CD.Name), NS.StandardRemoteEndPoint, CD.Name)
                Next
                lvRes.EndUpdate()
            End If
        End Sub

        ''' <summary>
        ''' Builds the report from the current cell colors, not from the plugin's Results.
        ''' </summary>
        Private Sub Button4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button4.Click
            ' Slots 0 to 4 in s, ERR and page match cells 1 to 5 of each row, in column order.
            Dim s(4) As String
            Dim FError As Boolean
            Dim ERR(4) As Boolean
            For Each Z As ListViewItem In lvRes.Items
                For iCol As Integer = 0 To 4
                    ' Color.Equals also compares whether a color is a named known color, so a cell
                    ' set to the same red through Color.FromArgb would not match. Example: a
                    ' disconnected computer is red only in cell 1, so it appears only under
                    ' problem 1; its white cells add nothing.
                    If Z.SubItems.Item(iCol + 1).BackColor.Equals(Color.Red) Or Z.SubItems.Item(iCol + 1).BackColor.Equals(Color.Yellow) Then
                        ' Each entry becomes "Name; ", so two failing computers give "PC1; PC2; ".
                        s(iCol) += Z.Text + "; "
                        ERR(iCol) = True
                        FError = True
                    End If
                Next
            Next

            ' One HTML section per problem in slot order, each embedding its list of computer
            ' names.
            Dim page(4) As String
            page(0) = "<h3>Problem 1: Computer nicht verbunden</h3>" + _
                "<p>Diese Problem trat bei den folgenden Computern auf: " + s(0) + _
                "</p><p>Dieses Problem tritt auf, wenn der Computer nicht verbunden werden konnte. " + _
            "</p><p><i>Behebung:</i> Verbinden Sie die betreffenden Computer manuell, indem Sie mit " + _
             "der rechten Maustaste auf die betreffenden Computer klicken und anschließend auf ""Verbinden"" klicken. Wenn nun eine " + _
             "Fehlermeldung erscheint, konnte der Computer nicht verbunden werden. Überprüfen Sie dann, ob der Computer erreichtbar ist, " + _
             "indem Sie zum Beispiel im Startmenü auf ""Ausführen..."" klicken und dort ping [NAME] eingeben. [NAME] steht für den Computernamen, " + _
             "zu dem Sie die Verbindung herstellen möchten. Sollten weiterhin Probleme bestehen, wenden Sie sich bitte an den SolbeLio Support " + _
             "unter http://www.SolbeLio.de.</p>"
            page(1) = "<h3>Problem 2: Kein Windows- Benutzer angemeldet</h3>" + _
                "<p>Diese Problem trat bei den folgenden Computern auf: " + s(1) + _
                "</p><p>Dieses Problem hat zur Folge, dass die Aufgaben nicht zur Verfügung stehen, die " + _
                "voraussetzen, dass ein Benutzer auf den in der Raumansicht markierten Computern angemeldet ist. " + _
                "</p><p><i>Behebung:</i> Melden Sie auf allen in der Raumansicht markierten Computern einen Windows- Benutzer an.</p>"
            page(2) = "<h3>Problem 3: Plugins fehlen</h3>" + _
                "<p>Diese Problem trat bei den folgenden Computern auf: " + s(2) + _
                "</p><p>Die Plugins, welche auf Ihrem Computer zur Zeit installiert sind, sind nicht allesamt auf den in der Raumansicht markierten Computern installiert. " + _
                "Dies kann zur Folge haben, dass einige Funktionen nicht mehr ordnungsgemäß ausgeführt werden. " + _
                "</p><p><i>Behebung:</i> Um dieses Problem zu beheben, wenden Sie sich bitte an Ihren Administrator. " + _
                "Falls Sie der Administrator sind, können Sie im Menü ""Extras"" unter ""Optionen..."" in der Registerkarte ""Plugins"" die Plugins synchronisieren.</p>"
            page(3) = "<h3>Problem 4: Sicherheitspasswort nicht gesetzt</h3>" + _
                "<p>Dieses Problem trat bei den folgenden Computern auf: " + s(3) + _
                "</p><p>Wenn das Sicherheitspasswort nicht gesetzt ist, kann die Software auf den Client- Computern nicht manuell beendet werden. " + _
                "Wenn Sie dies wünschen, sollten Sie das Sicherheitspasswort mit der entsprechenden Aufgabe in der Aufgabenliste setzen.</p>"
            ' The software's display name comes from CommBase.Localization and appears in the
            ' heading and text.
            page(4) = "<h3>Problem 5: " + CommBase.Localization.CurrentSoftwareName + " nicht als Dienst installiert</h3>" + _
                "<p>Diese Problem trat bei den folgenden Computern auf: " + s(4) + _
                "</p><p>Dieses Problem tritt auf, wenn " + CommBase.Localization.CurrentSoftwareName + " unter Windows NT/2000/XP oder neuer läuft und dort nicht als Dienst angemeldet ist, sondern unter einem Benutzeraccount läuft. " + _
                "</p><p><i>Behebung:</i> Installieren Sie " + CommBase.Localization.CurrentSoftwareName + " erneut.</p>"
            ' Fixed page head and style sheet; the title and the top heading both carry today's
            ' short date.
            Dim s1 As String = "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd""><html xmlns=""http://www.w3.org/1999/xhtml"">" + _
             "<head>" + _
             "<meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8"" />" + _
             "<title>Diagnose vom " + Now.ToShortDateString + "</title>" + _
             "<style type=""text/css""><!--" + _
             "body {" + _
             "font-family: Arial, Helvetica, sans-serif;" + _
             "font-size: 10pt;" + _
             "margin-left: 3px;" + _
             "margin-top: 3px;" + _
             "margin-right: 3px;" + _
             "margin-bottom: 3px;" + _
             "}" + _
             "table {" + _
             "font-size: 10pt;" + _
             "}" + _
             "h1 {" + _
             "font-size: 13pt;" + _
             "font-weight: bold;" + _
             "padding:2px 5px 1px 10px;" + _
             "margin:5px 0px 5px 0px;" + _
             "border-top-width: 0px;" + _
             "border-right-width: 0px;" + _
             "border-bottom-width: 2px;" + _
             "border-left-width: 0px;" + _
             "border-top-style: none;" + _
             "border-right-style: none;" + _
             "border-bottom-style: solid;" + _
             "border-left-style: none;" + _
             "border-top-color: #AFB3C9;" + _
             "border-right-color: #AFB3C9;" + _
             "border-bottom-color: #AFB3C9;" + _
             "border-left-color: #AFB3C9;" + _
             "}" + _
             "h2 {" + _
             "font-size: 12pt;" + _
             "font-weight: bold;" + _
             "padding:2px 0px 1px 0px;" + _
             "margin:5px 5px 5px 10px;" + _
             "}" + _
             "h3 {" + _
             "font-size: 10pt;" + _
             "font-weight: bold;" + _
             "padding:2px 0px 1px 0px;" + _
             "margin:5px 5px 5px 10px;" + _
             "background-color:#EEEEEE;" + _
             "padding-left:5px;" + _
             "margin-left:5px;" + _
             "}" + _
             "h3.noMargin {" + _
             "margin-left:2px;" + _
             "}" + _
             "p {" + _
             "line-height: 16pt;" + _
             "margin:5px 5px 5px 10px}" + _
             "li {" + _
             "line-height: 16pt;" + _
             "list-style-position: outside;" + _
             "color: #000000;" + _
             "margin-top: 0px;" + _
             "margin-right: 0px;" + _
             "margin-bottom: 5px;" + _
             "margin-left: 0px;" + _
             "}" + _
             ".marginLeft{" + _
             "margin:5px 5px 5px 10px;" + _
             "}" + _
             "a:link {" + _
             "text-decoration: none;" + _
             "color: #000099;" + _
             "}" + _
             "a:hover {" + _
             "text-decoration: none;" + _
             "color: #000099;" + _
             "}" + _
             "a:visited {" + _
             "text-decoration: none;" + _
             "color: #000099;" + _
             "}" + _
             "a:active {" + _
             "text-decoration: none;" + _
             "}" + _
             "--></style>" + _
             "</head>" + _
             "<body><table width=""100%"" border=""0"" cellpadding=""0"" cellspacing=""0"">" + _
             "<tr>" + _
             "<td><h3>Diagnose </h3>" + _
             "    <h1>Ergebnis der Diagnose vom " + DateTime.Now.ToShortDateString + " </h1></td>" + _
             "</tr>" + _
             "<tr>" + _
             "<td>"
            ' The summary line depends on FError, which is set when any cell of any row matched.
            If FError Then
                s1 += "<p>Es sind Fehler aufgetreten.</p>"
            Else
                s1 += "<p>Es sind <b>keine</b> Fehler aufgetreten.</p>"
            End If
            ' Only sections with at least one flagged computer are added, in order 1 to 5. With no
            ' errors only the summary line and the link remain.
            For i As Integer = 0 To 4
                If ERR(i) Then s1 += "<p>" + page(i) + "</p>"
            Next
            s1 += "<p><a href=""cl://HIDEDIAGNOSTICS"">Diagnose schließen</a></p>" + _
             "</td>" + _
             "</tr></table></body></html>"
            ' Encoded as UTF-8 to match the charset declared in the meta tag.
            Dim b As Byte() = Encoding.UTF8.GetBytes(s1)


            ' Uses the fixed name Diagnosis.htm in the user's temp folder, so every report gets
            ' the same path.
            L = New SupportFile(b, Path.Combine(Path.GetTempPath, "Diagnosis.htm"))

            ' The report is opened through SoftPlug by the file path, not by its contents.
            CD.SoftPlug.ShowBrowser(L.Path)
        End Sub

        ''' <summary>
        ''' Opens the help topic given by CD.StartDiagnosis. Without a loaded help plugin, it shows
        ''' an error message instead.
        ''' </summary>
        Private Sub helpControl1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles helpControl1.Click
            If CD.HelpPlug Is Nothing Then
                MsgBox("Die Hilfe ist nicht verfügbar, bitte wenden Sie sich an Ihren Administrator oder fügen Sie das Hilfe- Plugin mit dem Pluginmanager " + _
                 "unter ""Extras"", ""Optionen..."" unter ""Plugins"" ein.", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Hilfe nicht verfügbar")
            Else
                CD.HelpPlug.ShowContent(CD.StartDiagnosis)
            End If
        End Sub
    End Class


End Namespace
