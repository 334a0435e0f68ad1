' Collects log events as FehlerItem entries and either shows them in a filterable list or forwards
' them to the teacher machine, depending on whether Softplug reports admin software. Events from
' Log, ThreadException and the BasePlug event handlers all go through DoLogError. On admin
' software, DoLogError looks up the computer's department, then AddError stores the entry in
' FehlerListe and RefreshFehlerListe syncs the ListView through ItemsInList and the filter form.
' On other software, the entry is serialized into a Message and queued in PendingElements, then
' sent by SendPendingItems once a teacher is available; ItemArrival on the receiving side parses
' it back. OnInsert must run first because it creates every collection and form; OnBeforeRemove
' saves the client queue and then releases them.
#Region " Imports "

Imports System.net.sockets
Imports System.Web.HttpUtility
Imports System.Net
Imports SolbeLio.CommTeaching.Engine.Networking

#End Region

Namespace Plugins.Logging

    ''' <summary>
    ''' Takes one of two roles, chosen by Softplug.IsAdminSoftware at insert time. Admin software
    ''' has the menu, the event form, the filter form and Roomview, while other software only has
    ''' the send queue and the thread-exception hook, so members that touch one role's objects must
    ''' not run in the other.
    ''' </summary>
    Public NotInheritable Class LoggingPlugin
        Inherits CommBase.PluginPrototypes.CommPluginPrototype

#Region " Declarations "

        ''' <summary>
        ''' The event view form, created only on admin software; WithEvents lets its Hidden and
        ''' Shown events keep EditMnu.Checked in step with what the user sees.
        ''' </summary>
        Friend WithEvents FrmFehler As frmEreignisanzeige

        ''' <summary>
        ''' Every entry recorded here, keyed by FehlerItem.GUID. Being a SortedList, it enumerates
        ''' in GUID string order, not in time order.
        ''' </summary>
        Friend FehlerListe As SortedList
        ''' <summary>
        ''' Messages waiting for the teacher, each holding one serialized FehlerItem. It is filled
        ''' on non-admin software, drained in FIFO order by SendPendingItems, and persisted across
        ''' runs by SaveLastElements and LoadLastElements.
        ''' </summary>
        Private PendingElements As Queue

        Friend WithEvents Softplug As SoftWare.SoftPlugin
        ''' <summary>
        ''' Its Checked state stands for "event view is shown", and it is stored under "EdtMnu" in
        ''' the config. It exists only on admin software.
        ''' </summary>
        Friend WithEvents EditMnu As Crownwood.Magic.Menus.MenuCommand

        ''' <summary>
        ''' Source of the engine error, connection, computer state and teacher availability events
        ''' handled below; it also supplies the teacher endpoint and the computer lookup.
        ''' </summary>
        Private WithEvents BasePlug As CommBase.BasePlugin

        ''' <summary>
        ''' Used to turn a computer name into the name of the container it sits in, which is stored
        ''' as Abteilung.
        ''' </summary>
        Friend Roomview As Plugins.Roomview.RoomviewPlugin
        ''' <summary>
        ''' True only while SendPendingItems is inside SendSomething, so EngineError returns early.
        ''' Otherwise an engine error raised by that send would log a new entry that enqueues
        ''' another message and re-enters SendPendingItems while the queue is draining.
        ''' </summary>
        Private IgnoreEngineErrors As Boolean

        ''' <summary>
        ''' The subset of FehlerListe currently shown as ListView rows, keyed by the same GUID that
        ''' each row carries in its Tag.
        ''' </summary>
        Friend ItemsInList As SortedList
        ''' <summary>
        ''' Filter form whose eight combo box texts are substring filters on PC, plugin, type, code,
        ''' message, tip, department and date; RefreshFehlerListe applies them and fills their
        ''' dropdowns.
        ''' </summary>
        Friend MyFilter As frmFilter

#End Region

        Public Overrides ReadOnly Property GUIName() As String
            Get
                Return "Ereignisanzeige"
            End Get
        End Property

        Public Overrides ReadOnly Property Description() As String
            Get
                Return "Stellt Protokollierfunktionen und eine Ereignisliste zur Verfügung"
            End Get
        End Property
        ''' <summary>
        ''' Rebuilds PendingElements from the text SaveLastElements stored: Unicode bytes, split on
        ''' "=/=", each piece parsed by Message.FromString. Because every saved entry ends with the
        ''' separator, the split also yields a trailing empty piece. A failure there, or on any
        ''' other unparsable piece, is swallowed by the inner Catch, so one bad entry does not stop
        ''' the rest.
        ''' </summary>
        Private Sub LoadLastElements()
            Dim ByteArray As Byte()
            Softplug.LoadFromGlobalConfig(ByteArray, Me.Name, "LastItems")
            Dim XMLString As String
            If Not ByteArray Is Nothing Then
                ' Unicode (UTF-16) matches the encoding SaveLastElements writes with; any other
                ' encoding would garble the text.
                XMLString = System.Text.Encoding.Unicode.GetString(ByteArray)
            End If
            ' An empty string comes from the empty byte array SaveLastElements writes for an empty
            ' queue, and is skipped.
            If Not XMLString Is Nothing AndAlso XMLString <> "" Then
                Try
                    Dim Job As String() = Split(XMLString, "=/=")
                    For i As Integer = 0 To UBound(Job)
                        Dim ThisMsg As New CommNetworking.Message

                        Try
                            ThisMsg = CommNetworking.Message.FromString(Job(i))
                            ' Reset to this plugin's name so that, once sent, the message is
                            ' delivered to ItemArrival of the logging plugin on the teacher side.
                            ThisMsg.DestinationPlugin = Me.Name
                            ' The messages are only queued here; they go out when SendPendingItems
                            ' runs, on TeacherAvailable or on the next DoLogError while the
                            ' teacher is available.
                            Me.PendingElements.Enqueue(ThisMsg)

                        Catch

                        End Try
                    Next
                Catch

                End Try
            End If
        End Sub


        ''' <summary>
        ''' Empties the queue while writing it, so it must only run when the queue is no longer
        ''' needed, as in OnBeforeRemove. Example: messages A and B are stored as the Unicode bytes
        ''' of "A=/=B=/=".
        ''' </summary>
        Private Sub SaveLastElements()
            ' An empty queue writes an empty value, so nothing stored under LastItems earlier is
            ' loaded again.
            If Me.PendingElements.Count < 1 = True Then
                Me.Softplug.SaveIntoGlobalConfig(Me.Name, "LastItems", New Byte() {})
                Return
            End If

            ' Starts as Nothing; VB string concatenation treats Nothing as an empty string, so the
            ' first append works.
            Dim pp As String
            While (Me.PendingElements.Count > 0)
                Dim CurrentMsg As CommNetworking.Message = DirectCast(Me.PendingElements.Dequeue, CommNetworking.Message)
                pp &= CurrentMsg.ToString & "=/="
            End While

            Me.Softplug.SaveIntoGlobalConfig(Me.Name, "LastItems", System.Text.Encoding.Unicode.GetBytes(pp))
        End Sub


#Region " Addfehler "

        ''' <summary>
        ''' Needs EditMnu and FrmFehler, which OnInsert creates only on admin software. Example:
        ''' Fehler "X", empty tip and PC, Quelle Engine and code 0 give the status text "Ereignis
        ''' aufgetreten: X Quelle: Engine ".
        ''' </summary>
        Friend Sub AddError(ByVal Fehler As FehlerItem)
            ' Either a Critical type or an ExtremelyImportant priority alone is enough to bring
            ' the view forward.
            If Fehler.Typ = ErrorType.Critical OrElse Fehler.Priority = ErrorImportance.ExtremelyImportant Then
                ' When the view is already meant to be shown and has docked content, an
                ' auto-hidden pane is slid into view instead of being added again.
                If Me.EditMnu.Checked = True AndAlso Not Me.FrmFehler.DockContent Is Nothing Then
                    Me.FrmFehler.DockManager.BringAutoHideIntoView(Me.FrmFehler.DockContent)
                Else
                    If Me.FrmFehler.ShowWhenErrorOccurs.Checked = True Then
                        ' Only when the user enabled the option on the form. EditMnu_Click toggles
                        ' Checked and then adds or removes the docked form to match.
                        EditMnu_Click(Nothing, Nothing)
                    End If
                End If
            End If
            Dim olddebug As String
            olddebug = "Ereignis aufgetreten: " & Fehler.Fehler & " "
            If Fehler.FehlerExtraInfo <> "" Then
                olddebug &= "Tipp: " & Fehler.FehlerExtraInfo & " "
            End If
            If Fehler.PC <> "" Then
                olddebug &= "Computer: " & Fehler.PC & " "
            End If
            ' EnumName keeps the source label the same whichever alias the caller used, so
            ' "Quelle" stays stable for equal values.
            olddebug &= "Quelle: " & EnumName(Fehler.Quelle) & " "
            ' Code 0 means "no code" throughout this plugin; the list view shows it as "-".
            If Fehler.FehlerCode <> 0 Then
                olddebug &= "Fehlercode: " & CStr(Fehler.FehlerCode) & " "
            End If
            Me.Softplug.SetStatusText(olddebug)

            ' SortedList.Add throws ArgumentException if the GUID is already stored, and nothing
            ' here catches it. A received entry that repeats a GUID therefore fails in the caller
            ' after the status text has already been set.
            Me.FehlerListe.Add(Fehler.GUID, Fehler)
        End Sub

#End Region

#Region " Write Txt Log "

        ''' <summary>
        ''' Despite the name, writes an HTML page in UTF-8 listing every entry in FehlerListe; the
        ''' filters in MyFilter are not applied. Rows alternate between two background colours.
        ''' </summary>
        Public Sub WriteTXTLog(ByVal TXTLogFile As String)
            Try
                ' FileMode.Create replaces an existing file, and SetLength(0) leaves it empty
                ' before writing.
                Dim stream As New System.IO.FileStream(TXTLogFile, IO.FileMode.Create, IO.FileAccess.Write)
                stream.SetLength(0)

                Dim writer As New System.IO.StreamWriter(stream, System.Text.Encoding.UTF8)

                ' The time is read once here for the title and page heading; the table heading
                ' below reads Now again.
                Dim datum As String = Now.ToShortDateString & ", " & Now.ToShortTimeString

                writer.Write("<!DOCTYPE HTML PUBLIC ""-//W3C//DTD HTML 4.0 Transitional//EN"">" & _
"<html>" & _
"	<head><title>" & _
CommBase.Localization.CurrentSoftwareName & " Ereignisanzeige. Auswertung vom " & datum & _
"</title><meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8"">" & _
"<style type=""text/css"">" & _
"			<!--.BotBord {" & _
"	border-top-width: 0px;" & _
"	border-right-width: 0px;" & _
"	border-bottom-width: 1px;" & _
"	border-left-width: 0px;" & _
"	border-top-style: none;" & _
"	border-right-style: none;" & _
"	border-bottom-style: solid;" & _
"	border-left-style: none;" & _
"	border-top-color: #666666;" & _
"	border-right-color: #666666;" & _
"	border-bottom-color: #666666;" & _
"	border-left-color: #666666;" & _
"	font-size: 10pt;" & _
"}" & _
".TopBord {" & _
"	border-top-width: 1px;" & _
"	border-right-width: 0px;" & _
"	border-bottom-width: 0px;" & _
"	border-left-width: 0px;" & _
"	border-top-style: solid;" & _
"	border-right-style: none;" & _
"	border-bottom-style: none;" & _
"	border-left-style: none;" & _
"	border-top-color: #666666;" & _
"	border-right-color: #666666;" & _
"	border-bottom-color: #666666;" & _
"	border-left-color: #666666;" & _
"	font-size: 11pt;" & _
"}" & _
".NoMargin {" & _
"	margin: 0px;" & _
"	padding: 0px;" & _
"}" & _
"td {font-size: 10pt;}--></style></head>" & _
"	<body class=""NoMargin"">" & _
"		<table width=""100%"" height=""100%"" border=""0"" cellspacing=""2"">  <tr>" & _
"				<td height=""30"" bgcolor=""#FFFFCC"" class=""BotBord""><font face=""Tahoma, Verdana, Arial""><i>" & CommBase.Localization.CurrentSoftwareName & " Hilfe</i><br><b>" & CommBase.Localization.CurrentSoftwareName & " Ereignisanzeige. Auswertung vom " & datum & _
                "</b></font></td>" & _
"			</tr>" & _
"			<tr>" & _
"				    <td style=""font-size: 10pt; line-height: 16pt;"" valign=""top""><font face=""Tahoma, Verdana, Arial"">")

                writer.Write("<table cellpadding=""4"" cellspacing=""2"">" & _
            "<tr bgcolor=""orange"">" & _
            "<td colspan=""8""><b>" & CommBase.Localization.CurrentSoftwareName & " Ereignisanzeige. Datum: " & _
                        DateTime.Now.ToShortDateString() & " um " & _
                        DateTime.Now.ToShortTimeString() & _
                        "</b></td>" & _
            "</tr>")
                writer.Write("<tr bgcolor=""#FFFFCC"">")
                writer.Write("<td>Datum</td>")
                writer.Write("<td>Typ</td>")
                writer.Write("<td>Code</td>")
                writer.Write("<td>Computer</td>")
                writer.Write("<td>Ereignis</td>")
                writer.Write("<td>Tipp/Info</td>")
                writer.Write("<td>Plugin</td>")
                writer.Write("<td>Raum</td>")
                writer.Write("</tr>")

                Dim LineCounter As Integer
                ' FehlerListe enumerates by GUID key, so rows come out in GUID order rather than
                ' by Datum.
                For Each CurrentFehler As FehlerItem In Me.FehlerListe.Values
                    LineCounter += 1
                    ' Example: the first row has LineCounter 1, which is odd, so it gets #D5EEFF;
                    ' the second gets #FFFFCC, and so on.
                    If LineCounter Mod 2 = 0 Then
                        writer.Write("<tr bgcolor=""#FFFFCC"">")
                    Else
                        writer.Write("<tr bgcolor=""#D5EEFF"">")
                    End If

                    ' Date, type and code are generated text and written as they are. The
                    ' free-text fields below go through HtmlEncode, so characters such as < or &
                    ' in a message appear as text instead of becoming markup.
                    writer.Write("<td>" & CurrentFehler.Datum.ToString & "</td>")
                    writer.Write("<td>" & EnumName(CurrentFehler.Typ) & "</td>")
                    writer.Write("<td>" & CurrentFehler.FehlerCode & "</td>")
                    writer.Write("<td>" & HtmlEncode(CurrentFehler.PC) & "</td>")
                    writer.Write("<td>" & HtmlEncode(CurrentFehler.Fehler) & "</td>")
                    writer.Write("<td>" & HtmlEncode(CurrentFehler.FehlerExtraInfo) & "</td>")
                    writer.Write("<td>" & HtmlEncode(CurrentFehler.PLugIn) & "</td>")
                    writer.Write("<td>" & HtmlEncode(CurrentFehler.Abteilung) & "</td>")
                    writer.Write("</tr>")
                Next

                writer.Write("</table></font></td>" & _
"			</tr>" & _
"			<tr>" & _
"				<td style=""font-size: 10pt"" height=""30"" bgcolor=""#FFFFCC"" class=""TopBord""><font color=""#333333"" face=""Tahoma, Verdana, Arial"">&copy; " & _
"						2005 by SolbeLio Software. <a href=""http://www.vendor.example"">" & CommBase.Localization.CurrentSoftwareName & " Homepage</a>." & _
                        "						<a href=""http://www.vendor.example/" & CommBase.Localization.CurrentSoftwareName & "/"">SolbeLio Homepage</a>." & _
"</font></td>" & _
"			</tr>" & _
"		</table>" & _
"	</body></html>")


                ' Flush writes the buffered text, and closing the writer also closes the
                ' FileStream under it.
                writer.Flush()
                writer.Close()
            Catch ex As Exception
                ' Any exception inside the Try, whatever its cause, ends here with this access
                ' message; nothing is rethrown.
                MsgBox("Auf die Datei konnte nicht zugegriffen werden. " & _
                                    "Stellen Sie sicher, dass Sie genügend Zugriffsrechte besitzen. " & _
                                    "Melden Sie sich evt. als Administrator am System an.", MsgBoxStyle.Exclamation, "Zugriff verweigert")
            End Try
        End Sub

#End Region

        'Für Exceptions
        Public Overrides Sub ItemArrival(ByVal Item As CommNetworking.CommTeachingSendableType, ByVal SenderSocket As CommNetworking.CommSocket)
            ' Accepts entries forwarded by DoLogError on other machines: Message.Message holds a
            ' FehlerItem.ToString text. Items of any other type are ignored.
            If TypeOf Item Is CommNetworking.Message Then
                Dim m As CommNetworking.Message = DirectCast(Item, CommNetworking.Message)

                ' FromString throws when fields are missing or a number does not parse; there is
                ' no Try here, so the exception reaches the caller.
                Dim newfehler As FehlerItem = FehlerItem.FromString(m.Message)
                ' Whatever PC the sender wrote is replaced by the sending socket's key, and the
                ' department is worked out again from this side's Roomview.
                newfehler.PC = SenderSocket.OwnKey
                newfehler.Abteilung = "(keiner)"

                ' A department is only looked up when both BasePlug and Roomview know the computer
                ' by this key; otherwise it stays "(keiner)".
                If Not Me.BasePlug Is Nothing AndAlso Me.BasePlug.ContainsComputer(newfehler.PC) AndAlso _
                        Not Me.Roomview Is Nothing AndAlso Me.Roomview.Children.ContainsComputerByName(newfehler.PC) Then
                    Dim MyComputer As Plugins.Roomview.Computer = DirectCast(Me.Roomview.Children.GetByComputerName(newfehler.PC), Plugins.Roomview.Computer)
                    ' A computer placed directly in the root container, or with no parent, counts
                    ' as having no department.
                    If MyComputer.ParentContainer Is Me.Roomview.RootContainer OrElse MyComputer.ParentContainer Is Nothing Then
                        newfehler.Abteilung = "(keiner)"
                    Else
                        newfehler.Abteilung = MyComputer.ParentContainer.Name
                    End If
                End If

                ' "RemThreadEx" is the event text that ThreadException logs on the sending
                ' machine. Such entries open the bug report dialog with the sender's diagnostic
                ' text instead of being listed.
                If newfehler.Fehler = "RemThreadEx" Then
                    'Transmitted Error in unknown Thread
                    If GUIExtensions.Reporting.BugSender.ShowErrorInfo("Fehler beim Client- Computer """ & SenderSocket.OwnKey & """ aufgetreten." & vbNewLine & _
                         newfehler.FehlerExtraInfo) = DialogResult.OK Then
                        MsgBox("Senden erfolgreich. Vielen Dank für Ihre Unterstützung! Falls Sie Ihren Namen oder Ihre Email- Adresse angegeben haben, werden wir Sie sobald wie möglich kontaktieren.", MsgBoxStyle.Information, "Danke für Ihre Unterstützung")
                    End If
                Else
                    ' Added before refreshing. A failure in RefreshFehlerListe is swallowed, so a
                    ' display problem does not fail message handling, while an AddError failure
                    ' still propagates.
                    Me.AddError(newfehler)
                    Try
                        Me.RefreshFehlerListe()
                    Catch

                    End Try
                End If
            End If
        End Sub

        ''' <summary>
        ''' The single path every event takes. On admin software it stores and shows the entry
        ''' locally. On other software it serializes the entry into a Message and queues it, sending
        ''' right away only if the teacher is reachable.
        ''' </summary>
        Private Sub DoLogError(ByVal Importance As ErrorImportance, ByVal Type As ErrorType, ByVal Source As ErrorSource, ByVal ErrorMessage As String, ByVal ErrorTip As String, ByVal ErrorCode As Integer, ByVal Debug As Boolean, ByVal Plugin As String, ByVal PC As String)
            Dim NewError As New LoggingPlugin.FehlerItem
            NewError.Priority = Importance
            NewError.Datum = Now
            NewError.Typ = Type
            NewError.Quelle = Source
            NewError.Fehler = ErrorMessage
            NewError.FehlerExtraInfo = ErrorTip
            NewError.FehlerCode = ErrorCode
            NewError.PLugIn = Plugin
            NewError.PC = PC
            ' On non-admin software Abteilung stays Nothing and is written as an empty field;
            ' ItemArrival on the receiving side sets both PC and Abteilung itself.
            If Me.Softplug.IsAdminSoftware = True Then
                NewError.Abteilung = "(keiner)"
                If Not Me.BasePlug Is Nothing AndAlso Me.BasePlug.ContainsComputer(NewError.PC) AndAlso _
                            Not Me.Roomview Is Nothing AndAlso Me.Roomview.Children.ContainsComputerByName(NewError.PC) Then
                    Dim MyComputer As Plugins.Roomview.Computer = DirectCast(Me.Roomview.Children.GetByComputerName(NewError.PC), Plugins.Roomview.Computer)
                    If MyComputer.ParentContainer Is Me.Roomview.RootContainer OrElse MyComputer.ParentContainer Is Nothing Then
                        NewError.Abteilung = "(keiner)"
                    Else
                        NewError.Abteilung = MyComputer.ParentContainer.Name
                    End If
                End If

                Me.AddError(NewError)
                Me.RefreshFehlerListe()
            Else
                Dim Message As New CommNetworking.Message
                Message.DestinationPlugin = Me.Name
                ' Serialized with FehlerItem.ToString, the format ItemArrival reads back with
                ' FehlerItem.FromString.
                Message.Message = NewError.ToString

                Me.PendingElements.Enqueue(Message)

                ' The new message is queued before sending, so messages still waiting from earlier
                ' go out first and order is kept.
                If Me.BasePlug.TeacherIsAvailable = True Then
                    Me.SendPendingItems()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Sends in FIFO order until the queue is empty. Recipient is the teacher at send time, not
        ''' at the time of queueing, so items saved in an earlier run reach the current teacher.
        ''' </summary>
        Private Sub SendPendingItems()
            While Me.PendingElements.Count > 0
                ' The message leaves the queue before it is sent, so a failed send does not put it
                ' back.
                Dim Message As CommNetworking.Message = DirectCast(Me.PendingElements.Dequeue, CommNetworking.Message)
                Message.Recipient = Me.BasePlug.Teacher
                Me.IgnoreEngineErrors = True
                Me.SendSomething(Message)
                Me.IgnoreEngineErrors = False
            End While
        End Sub

#Region " Logging- Function "

        ''' <summary>
        ''' Public entry point for other plugins; the argument order matches LogDelegate, and False
        ''' is always passed for DoLogError's Debug parameter.
        ''' </summary>
        Public Sub Log(ByVal Importance As ErrorImportance, ByVal Type As ErrorType, ByVal Source As ErrorSource, ByVal [Event] As String, ByVal InfoOrTip As String, ByVal Code As Integer, ByVal Plugin As String, ByVal PC As String)
            Me.DoLogError(Importance, Type, Source, [Event], InfoOrTip, Code, False, Plugin, PC)
        End Sub

#End Region

        ''' <summary>
        ''' Hooked only on non-admin software. It collects OS version, installed version, edition
        ''' and the full exception text, and logs them under the event text "RemThreadEx" with code
        ''' -1 and an empty PC. ItemArrival on the teacher side recognizes that event text.
        ''' </summary>
        Private Sub ThreadException(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
            Dim InfoText As String

            Dim Version As String = "(n/a)"
            Try
                ' Any failure to read the installed version leaves "(n/a)" in the report.
                Version = Extensions.MsiUpdater.GetVersionInstalled
            Catch ex As Exception
                Version = "(n/a)"
            End Try

            InfoText = "Betriebssystem: " & Environment.OSVersion.ToString() & vbNewLine & _
            "Installierte Version: " & Version & vbNewLine & _
            "Installierte Edition: " & CommBase.Localization.CurrentSoftwareName & " " & _
            CommBase.Localization.CurrentEditionName & vbNewLine & _
            "Fehler: " & e.Exception.ToString()

            Me.Log(ErrorImportance.ExtremelyImportant, ErrorType.Critical, ErrorSource.Engine, "RemThreadEx", InfoText, -1, Me.Name, "")
        End Sub

#Region " Initialisierung "

#Region " Init "
        ''' <summary>
        ''' Softplug and BasePlug are fetched first because everything after uses them. The
        ''' collections are created before LoadLastElements, which enqueues into PendingElements,
        ''' and before anything can call AddError or DoLogError.
        ''' </summary>
        Public Overrides Sub OnInsert()
            Me.Softplug = DirectCast(Me.PluginInterface(SoftWare.SoftPlugin.DefaultName), SoftWare.SoftPlugin)
            Me.BasePlug = Me.PluginInterface.GetPlugin(CommBase.BasePlugin.DefaultName)
            If Me.Softplug.IsAdminSoftware = True Then
                Me.EditMnu = New Crownwood.Magic.Menus.MenuCommand("Ereignisanzeige anzeigen", Shortcut.F8)
                Me.BasePlug.AddSubMenu(Me.EditMnu)

                ' May return Nothing if Roomview is not inserted yet; the lookups in DoLogError
                ' and ItemArrival check for Nothing.
                Me.Roomview = DirectCast(Me.PluginInterface.GetPlugin(Plugins.Roomview.RoomviewPlugin.DefaultName), Plugins.Roomview.RoomviewPlugin)
            Else
                'Nicht für Admin Remote
                AddHandler System.Windows.Forms.Application.ThreadException, AddressOf Me.ThreadException
            End If

            Me.ItemsInList = New SortedList
            Me.FehlerListe = New SortedList
            Me.PendingElements = New Queue
            Dim myByte As Byte()

            If Me.Softplug.IsAdminSoftware = True Then
                Me.MyFilter = New frmFilter
                Me.FrmFehler = New frmEreignisanzeige(Me)
                ' "EdtMnu" holds the menu's checked state as the single byte written by
                ' BitConverter.GetBytes in Softplug_BeforeConfigSave.
                Me.Softplug.LoadFromConfig(myByte, Me.Name, "EdtMnu")
                If Not myByte Is Nothing Then
                    ' Set to the opposite of the saved value because EditMnu_Click toggles it back
                    ' and then acts. Example: a saved True becomes False here, and the click sets
                    ' it to True and adds the docked form.
                    Me.EditMnu.Checked = Not BitConverter.ToBoolean(myByte, 0)
                    EditMnu_Click(Nothing, Nothing)
                End If
            Else
                'Load the Queue- Items
                Me.LoadLastElements()
            End If
        End Sub

        ''' <summary>
        ''' The admin software inserts Roomview after this plugin, so it is taken when it comes.
        ''' </summary>
        Public Overrides Sub OnOtherPluginInserted(ByVal Plugin As PluginIFace.Plugin)
            ' Any other plugin being inserted, and any insert on non-admin software, leaves
            ' Roomview unchanged.
            If Me.Softplug.IsAdminSoftware AndAlso TypeOf Plugin Is Plugins.Roomview.RoomviewPlugin Then Me.Roomview = DirectCast(Plugin, Plugins.Roomview.RoomviewPlugin)
        End Sub
#End Region

#Region " Remove "
        ''' <summary>
        ''' After this method the collections, forms and plugin references are Nothing, so no other
        ''' member of this plugin that uses them may run afterwards.
        ''' </summary>
        Public Overrides Sub OnBeforeRemove()
            If Me.Softplug.IsAdminSoftware = False Then
                'SaveLastElements
                Me.SaveLastElements()

                'Hook out
                RemoveHandler System.Windows.Forms.Application.ThreadException, AddressOf Me.ThreadException
            Else
                Me.BasePlug.RemoveSubMenu(Me.EditMnu)

                Me.Softplug.RemoveContent(SoftWare.SoftPlugin.ContentTypeEnum.DockedForm, Me.FrmFehler)
                Me.FrmFehler.Dispose()
                Me.FrmFehler = Nothing

                Me.MyFilter.Dispose()
                Me.MyFilter = Nothing
                Me.Roomview = Nothing
            End If

            Me.PendingElements.Clear()
            Me.PendingElements = Nothing
            Me.FehlerListe.Clear()
            Me.FehlerListe = Nothing
            Me.ItemsInList.Clear()
            Me.ItemsInList = Nothing

            Me.BasePlug = Nothing
            Me.Softplug = Nothing
        End Sub

#End Region
#End Region

#Region " Queueitem "

        ''' <summary>
        ''' One log entry. ToString writes its eleven fields in a fixed order and FromString reads
        ''' them back by index. GUID is the key in FehlerListe and ItemsInList and the Tag of its
        ''' list row.
        ''' </summary>
        Friend NotInheritable Class FehlerItem
            Public Priority As ErrorImportance
            Public Typ As ErrorType
            Public PC As String
            Public Quelle As ErrorSource
            Public PLugIn As String
            Public FehlerCode As Integer
            Public Fehler As String
            Public FehlerExtraInfo As String
            Public Abteilung As String
            Public Datum As Date
            ''' <summary>
            ''' Each new instance gets a fresh GUID; FromString overwrites it with the sender's
            ''' value, so an entry keeps its identity across machines.
            ''' </summary>
            Public GUID As String = System.Guid.NewGuid.ToString
            ''' <summary>
            ''' Field text containing this separator would split into extra pieces and shift every
            ''' later index in FromString.
            ''' </summary>
            Private Const Mysep As String = ":asd;"

            ''' <summary>
            ''' Declared Overloads, not Overrides, so it replaces Object.ToString only where the
            ''' static type is FehlerItem. Enum fields are written as invariant integers; for
            ''' example Priority Important and Typ Critical start the text as "2:asd;1:asd;".
            ''' </summary>
            Public Overloads Function ToString() As String
                Return CInt(Priority).ToString(System.Globalization.NumberFormatInfo.InvariantInfo) & Mysep &
                    CInt(Typ).ToString(System.Globalization.NumberFormatInfo.InvariantInfo) & Mysep &
                    PC & Mysep &
                    CInt(Quelle).ToString(System.Globalization.NumberFormatInfo.InvariantInfo) & Mysep &
                    PLugIn & Mysep & _
                    FehlerCode.ToString(System.Globalization.NumberFormatInfo.InvariantInfo) & Mysep & _
                    Fehler & Mysep & _
                    FehlerExtraInfo & Mysep & _
                    Abteilung & Mysep & _
                    GUID & Mysep & _
                    Datum.ToString(System.Globalization.NumberFormatInfo.InvariantInfo)
            End Function

            ''' <summary>
            ''' Needs at least eleven pieces: fewer throw IndexOutOfRangeException, and a
            ''' non-numeric number field throws FormatException. Integers are cast to the enums
            ''' without checking that a name exists for them.
            ''' </summary>
            Public Shared Function FromString(ByVal TheString As String) As FehlerItem
                Dim temp As String() = Split(TheString, Mysep)
                Dim NewItem As New FehlerItem

                NewItem.Priority = CType(Integer.Parse(temp(0), Globalization.NumberFormatInfo.InvariantInfo), ErrorImportance)
                NewItem.Typ = CType(Integer.Parse(temp(1), Globalization.NumberFormatInfo.InvariantInfo), ErrorType)
                NewItem.PC = temp(2)
                NewItem.Quelle = CType(Integer.Parse(temp(3), Globalization.NumberFormatInfo.InvariantInfo), ErrorSource)
                NewItem.PLugIn = temp(4)
                NewItem.FehlerCode = Integer.Parse(temp(5), Globalization.NumberFormatInfo.InvariantInfo)
                NewItem.Fehler = temp(6)
                NewItem.FehlerExtraInfo = temp(7)
                NewItem.Abteilung = temp(8)
                NewItem.GUID = temp(9)
                Try
                    ' Only the date is tolerated when broken: if it does not parse, the local time
                    ' at parsing replaces it.
                    NewItem.Datum = Date.Parse(temp(10), Globalization.NumberFormatInfo.InvariantInfo)
                Catch
                    NewItem.Datum = Now
                End Try

                Return NewItem
            End Function

            Public Sub New()

            End Sub
        End Class

#End Region

#Region " Monitoring of CommBase Events (Connection to Client) "
        ''' <summary>
        ''' Ignored while SendPendingItems is sending (see IgnoreEngineErrors). Every engine error
        ''' is logged as Critical, so AddError always brings the view forward on admin software; the
        ''' priority chosen below mainly changes the row's image.
        ''' </summary>
        Friend Sub EngineError(ByVal Sender As CommNetworking.CommSocket, ByVal Connection As IPEndPoint, ByVal ErrorCode As WinsockErrorCodeConstants) Handles BasePlug.EngineError
            'Errorcode
            'Errorcode Meaning

            'Connect
            '0 Couldn't connect

            'Disconnect
            '3 Error in BeginDisconnecting
            '7 Not connected

            'Listen
            '4 Error in BeginListening

            'Send Data
            '2 Error in BeginSending
            '32000 Internal Error
            '16000 Unknown Error

            'Send Header
            '5 Error in BeginWaitingConnect
            '1 Header could not be sent

            'Encryption
            '8 No certificate
            '9 Wrong Certificate / Wrong encrypted data

            'CommRoom
            '10 Already connected

            If Me.IgnoreEngineErrors = True Then Return

            ' NewFehler only gathers values here; DoLogError builds its own FehlerItem from the
            ' arguments, so the GUID and Datum set here are not carried over.
            Dim NewFehler As New FehlerItem
            NewFehler.Datum = Now
            ' GetErrorMessageForErrorCode returns Nothing for an unlisted code, which concatenates
            ' as empty and leaves just "Enginefehler: ".
            NewFehler.Fehler = "Enginefehler: " & _
                (Me.GetErrorMessageForErrorCode(ErrorCode))
            NewFehler.FehlerCode = CType(ErrorCode, Integer)
            NewFehler.FehlerExtraInfo = "Weitere Informationen: " & _
                Me.GetExtraInfoMessageForErrorCode(ErrorCode)
            ' The endpoint is appended only when both it and its address are known.
            If Not Connection Is Nothing AndAlso Not Connection.Address Is Nothing Then
                NewFehler.FehlerExtraInfo &= " Adresse: " & _
                    Connection.Address.ToString() & ", Port " & _
                    Connection.Port.ToString()
            End If
            NewFehler.GUID = Guid.NewGuid.ToString()
            NewFehler.PC = Sender.OwnKey

            ' These six codes get ExtremelyImportant; every other code, such as NotConnected or
            ' InternalError, gets Important.
            If ErrorCode = WinsockErrorCodeConstants.erWaitingConnect OrElse ErrorCode = WinsockErrorCodeConstants.erClosing OrElse _
                        ErrorCode = WinsockErrorCodeConstants.erConnecting OrElse ErrorCode = WinsockErrorCodeConstants.erFailedListening OrElse _
                        ErrorCode = WinsockErrorCodeConstants.erSendingData OrElse ErrorCode = WinsockErrorCodeConstants.erSendingHeader Then
                NewFehler.Priority = ErrorImportance.ExtremelyImportant
            Else
                NewFehler.Priority = ErrorImportance.Important
            End If
            ' "N/A" as the plugin keeps the Plugin column uncoloured in RefreshFehlerListe.
            Me.DoLogError(NewFehler.Priority, ErrorType.Critical, ErrorSource.Engine, NewFehler.Fehler, NewFehler.FehlerExtraInfo, NewFehler.FehlerCode, False, "N/A", Sender.OwnKey)
        End Sub


        ''' <summary>
        ''' Logs connects and disconnects only on admin software, as Irrelevant Information entries.
        ''' Connection must be non-null here, since its address is read without a check.
        ''' </summary>
        Public Sub ConnectionStateChanged(ByVal Sender As CommNetworking.CommSocket, ByVal Connection As IPEndPoint, ByVal IsConnected As Boolean) Handles BasePlug.ConnectionStateChanged
            If IsConnected = True Then
                If Me.Softplug.IsAdminSoftware = True Then
                    ' "Lokaler Computer" is the PC value that RefreshFehlerListe leaves uncoloured
                    ' in the Computer column.
                    Me.DoLogError(ErrorImportance.Irrelevant, ErrorType.Information, ErrorSource.Engine, "Verbunden mit IP: " & Connection.Address.ToString() & " an Port " & Connection.Port.ToString(), "Die Verbindung wurde erfolgreich hergestellt.", 0, False, "N/A", "Lokaler Computer")
                End If
            Else
                If Me.Softplug.IsAdminSoftware = True Then
                    Me.DoLogError(ErrorImportance.Irrelevant, ErrorType.Information, ErrorSource.Engine, "Verbindung mit IP: " & Connection.Address.ToString() & " an Port " & Connection.Port.ToString() & " wurde getrennt.", "Die Verbindung wurde geschlossen.", 0, False, "N/A", "Lokaler Computer")
                End If
            End If
        End Sub

#End Region

        ''' <summary>
        ''' Also called directly with Nothing arguments from OnInsert and AddError. Checking
        ''' recreates the form if it was dropped and docks it; unchecking removes the docked form
        ''' but keeps the instance.
        ''' </summary>
        Friend Sub EditMnu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditMnu.Click
            Me.EditMnu.Checked = Not Me.EditMnu.Checked
            If Me.EditMnu.Checked = True Then
                If Me.FrmFehler Is Nothing Then
                    Me.FrmFehler = New frmEreignisanzeige(Me)
                End If
                Me.Softplug.AddContent(SoftWare.SoftPlugin.ContentTypeEnum.DockedForm, Me.FrmFehler)
            Else
                Me.Softplug.RemoveContent(SoftWare.SoftPlugin.ContentTypeEnum.DockedForm, FrmFehler)
            End If
        End Sub

        ''' <summary>
        ''' Keeps the menu in step when the form is hidden by means other than the menu.
        ''' </summary>
        Private Sub FrmFehler_Hidden() Handles FrmFehler.Hidden
            Me.EditMnu.Checked = False
        End Sub

        ''' <summary>
        ''' Likewise when the form is shown by means other than the menu.
        ''' </summary>
        Private Sub FrmFehler_Shown() Handles FrmFehler.Shown
            Me.EditMnu.Checked = True
        End Sub

        Public Overrides ReadOnly Property ReloadOnNextStartup() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Stores the current checked state under "EdtMnu", which OnInsert reads back on the next
        ''' start.
        ''' </summary>
        Private Sub Softplug_BeforeConfigSave() Handles Softplug.BeforeConfigSave
            If Me.Softplug.IsAdminSoftware = True Then
                Dim myBoolean As Boolean = Me.EditMnu.Checked
                Me.Softplug.SaveIntoConfig(Me.Name, "EdtMnu", BitConverter.GetBytes(myBoolean))
            End If
        End Sub

        ''' <summary>
        ''' Doubles as the config section name through Name, so changing it drops the saved
        ''' "LastItems" and "EdtMnu" values.
        ''' </summary>
        Public Shared ReadOnly Property DefaultName() As String
            Get
                Return "SolbeLio.CommTeaching.Plugins.Logging.LoggingPlugin"
            End Get
        End Property

        Public Overrides ReadOnly Property Name() As String
            Get
                Return DefaultName()
            End Get
        End Property

        ''' <summary>
        ''' Parsed as Not (IsAvailable = False), so the queue is flushed only when the teacher
        ''' becomes available.
        ''' </summary>
        Private Sub BasePlug_TeacherAvailable(ByVal IsAvailable As Boolean, ByVal Teacher As System.Net.IPEndPoint) Handles BasePlug.TeacherAvailable
            If Not IsAvailable = False Then
                Me.SendPendingItems()
            End If
        End Sub

        ''' <summary>
        ''' Admin software only. Added, Removed, LoggedOn and LoggedOff each log an Irrelevant
        ''' Information entry under the computer's key; any other change type is ignored.
        ''' </summary>
        Private Sub ComputerStateChanged(ByVal PC As CommNetworking.CommSocket, ByVal ChangeType As CommBase.BasePlugin.ComputerStateChangedEnumeration) Handles BasePlug.ComputerStateChanged
            If Me.Softplug.IsAdminSoftware = True Then
                If ChangeType = CommBase.BasePlugin.ComputerStateChangedEnumeration.Added Then
                    'Computer added
                    Me.DoLogError(ErrorImportance.Irrelevant, ErrorType.Information, ErrorSource.Engine, _
                       "Computer """ & PC.OwnKey & """ (IP/Name: """ & _
                      PC.StandardRemoteEndPoint.Address.ToString() & """) wurde erfolgreich hinzugefügt.", "", 0, False, "N/A", PC.OwnKey)

                ElseIf ChangeType = CommBase.BasePlugin.ComputerStateChangedEnumeration.Removed Then
                    'Computer removed
                    Me.DoLogError(ErrorImportance.Irrelevant, ErrorType.Information, ErrorSource.Engine, "Der Computer """ & PC.OwnKey & """ wurde entfernt.", "", 0, False, "N/A", PC.OwnKey)

                ElseIf ChangeType = CommBase.BasePlugin.ComputerStateChangedEnumeration.LoggedOn Then
                    'Logged on
                    Me.DoLogError(ErrorImportance.Irrelevant, ErrorType.Information, ErrorSource.Engine, "Windows- Anmeldung: Am Computer " & PC.OwnKey & " ist der Benutzer """ & PC.UserLoggedOn & """ angemeldet", "", 0, False, "N/A", PC.OwnKey)

                ElseIf ChangeType = CommBase.BasePlugin.ComputerStateChangedEnumeration.LoggedOff Then
                    'Logged off
                    Me.DoLogError(ErrorImportance.Irrelevant, ErrorType.Information, ErrorSource.Engine, "Windows- Abmeldung: Am Computer " & PC.OwnKey & " ist der Benutzer abgemeldet", "", 0, False, "N/A", PC.OwnKey)
                End If
            End If
        End Sub

#Region " Fehlerverarbeitung "

        ''' <summary>
        ''' Returns Nothing for any code not listed here, which EngineError concatenates as an empty
        ''' string.
        ''' </summary>
        Private Function GetErrorMessageForErrorCode(ByVal ErrorCode As WinsockErrorCodeConstants) As String
            Select Case ErrorCode
                Case WinsockErrorCodeConstants.erWaitingConnect
                    Return "Konnte asynchronen Wartevorgang für das Herstellen einer Verbindung nicht beginnen"
                Case WinsockErrorCodeConstants.erClosing
                    Return "Verbindung konnte nicht ordnungsgemäß geschlossen werden"
                Case WinsockErrorCodeConstants.erConnecting
                    Return "Verbindung konnte nicht hergestellt werden"
                Case WinsockErrorCodeConstants.erFailedListening
                    Return "Port konnte nicht abgehört werden"
                Case WinsockErrorCodeConstants.erSendingData
                    Return "Daten konnten nicht gesendet werden"
                Case WinsockErrorCodeConstants.erSendingHeader
                    Return "Header konnte nicht gesendet werden"
                Case WinsockErrorCodeConstants.InternalError
                    Return "Interner Fehler"
                Case WinsockErrorCodeConstants.NotConnected
                    Return "Verbindung besteht nicht"
                Case WinsockErrorCodeConstants.UnknownError
                    Return "Unbekannter Fehler"
                Case WinsockErrorCodeConstants.erSecurity
                    Return "Falsches Zertifikat oder fehlerhafte Daten"
                Case WinsockErrorCodeConstants.cmNoSecureKey
                    Return "Kein Zertifikat zum Entschlüsseln der Daten vorhanden"
                Case WinsockErrorCodeConstants.crSocketAlreadyConnected
                    Return "Ein weiterer Admin- Computer ist bereits verbunden"
            End Select
        End Function

        ''' <summary>
        ''' erWaitingConnect shares the support hint. Unlisted codes, cmNoSecureKey among them,
        ''' return Nothing, leaving only "Weitere Informationen: " plus any address.
        ''' </summary>
        Private Function GetExtraInfoMessageForErrorCode(ByVal ErrorCode As WinsockErrorCodeConstants) As String
            Select Case ErrorCode
                Case WinsockErrorCodeConstants.erClosing
                    Return "-."

                Case WinsockErrorCodeConstants.erConnecting
                    Return "Stellen Sie sicher, dass der Zielcomputer über dieses Subnetz erreichbar ist."

                Case WinsockErrorCodeConstants.erFailedListening
                    Return "Stellen Sie sicher, dass keine andere Software den von Ihnen eingestellten Port abhört."

                Case WinsockErrorCodeConstants.erSendingData, WinsockErrorCodeConstants.erWaitingConnect, WinsockErrorCodeConstants.InternalError, WinsockErrorCodeConstants.UnknownError, WinsockErrorCodeConstants.erSendingHeader
                    Return "Kontaktieren Sie bei Folgeproblemen die Support- Abteilung des Herstellers."

                Case WinsockErrorCodeConstants.NotConnected
                    Return "Versuchen Sie, die Verbindung erneut herzustellen."

                Case WinsockErrorCodeConstants.erSecurity
                    Return "Versuchen Sie, die Computer erneut abzusichern."

                Case WinsockErrorCodeConstants.crSocketAlreadyConnected
                    Return "Stellen Sie sicher, dass keine weiteren Admin- Computer verbunden sind."
            End Select
        End Function

#End Region

#Region " Fehlerliste updaten "

        ' Fehlerliste updaten
        Friend Sub RefreshFehlerListe()
            ' Works in three passes inside BeginUpdate/EndUpdate. First it collects entries not
            ' yet shown that pass all eight filters and fills the filter dropdowns. Then it adds
            ' those entries as rows. Finally it removes shown rows that no longer pass. With an
            ' empty FehlerListe nothing happens.
            If Me.FehlerListe.Count > 0 Then
                Me.FrmFehler.ListView1.BeginUpdate()
                Dim Removedqueue As Queue = New Queue()
                For Each CurrentFehler As FehlerItem In Me.FehlerListe.Values
                    If Me.ItemsInList.ContainsKey(CurrentFehler.GUID) = False Then
                        ' InStr returns a position above zero when the filter text occurs in the
                        ' value, and an empty filter matches everything. Example: PC filter "Raum"
                        ' matches PC "Raum1-PC" because InStr returns 1.
                        If InStr(CurrentFehler.PC, Me.MyFilter.ComboBox1.Text) > 0 OrElse Me.MyFilter.ComboBox1.Text = "" Then
                            If InStr(CurrentFehler.PLugIn, Me.MyFilter.ComboBox2.Text) > 0 OrElse Me.MyFilter.ComboBox2.Text = "" Then
                                If InStr(EnumName(CurrentFehler.Typ), Me.MyFilter.ComboBox3.Text) > 0 OrElse Me.MyFilter.ComboBox3.Text = "" Then
                                    If InStr(CurrentFehler.FehlerCode.ToString, Me.MyFilter.ComboBox4.Text) > 0 OrElse Me.MyFilter.ComboBox4.Text = "" Then
                                        If InStr(CurrentFehler.Fehler, Me.MyFilter.ComboBox5.Text) > 0 OrElse Me.MyFilter.ComboBox5.Text = "" Then
                                            If InStr(CurrentFehler.FehlerExtraInfo, Me.MyFilter.ComboBox6.Text) > 0 OrElse Me.MyFilter.ComboBox6.Text = "" Then
                                                If InStr(CurrentFehler.Abteilung, Me.MyFilter.ComboBox7.Text) > 0 OrElse Me.MyFilter.ComboBox7.Text = "" Then
                                                    If InStr(CurrentFehler.Datum.ToString, Me.MyFilter.ComboBox8.Text) > 0 OrElse Me.MyFilter.ComboBox8.Text = "" Then
                                                        ' Entries queued here are the ones turned into new
                                                        ' rows in the While loop below.
                                                        Removedqueue.Enqueue(CurrentFehler)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' Every entry's values go into the dropdowns, whether or not it passes the
                    ' filters; Contains keeps each value listed once, and an empty department is
                    ' not added.
                    If Me.MyFilter.ComboBox1.Items.Contains(CurrentFehler.PC) = False Then Me.MyFilter.ComboBox1.Items.Add(CurrentFehler.PC)
                    If Me.MyFilter.ComboBox2.Items.Contains(CurrentFehler.PLugIn) = False Then Me.MyFilter.ComboBox2.Items.Add(CurrentFehler.PLugIn)
                    If Me.MyFilter.ComboBox3.Items.Contains(EnumName(CurrentFehler.Typ)) = False Then Me.MyFilter.ComboBox3.Items.Add(EnumName(CurrentFehler.Typ))
                    If Me.MyFilter.ComboBox4.Items.Contains(CurrentFehler.FehlerCode.ToString) = False Then Me.MyFilter.ComboBox4.Items.Add(CurrentFehler.FehlerCode.ToString)
                    If Me.MyFilter.ComboBox5.Items.Contains(CurrentFehler.Fehler) = False Then Me.MyFilter.ComboBox5.Items.Add(CurrentFehler.Fehler)
                    If Me.MyFilter.ComboBox6.Items.Contains(CurrentFehler.FehlerExtraInfo) = False Then Me.MyFilter.ComboBox6.Items.Add(CurrentFehler.FehlerExtraInfo)
                    If CurrentFehler.Abteilung <> "" AndAlso Me.MyFilter.ComboBox7.Items.Contains(CurrentFehler.Abteilung) = False Then Me.MyFilter.ComboBox7.Items.Add(CurrentFehler.Abteilung)
                    If Me.MyFilter.ComboBox8.Items.Contains(CurrentFehler.Datum.ToString) = False Then Me.MyFilter.ComboBox8.Items.Add(CurrentFehler.Datum.ToString)
                Next
                While Removedqueue.Count > 0
                    Try
                        Dim CurrentFehler As FehlerItem = DirectCast(Removedqueue.Dequeue, FehlerItem)
                        '$Priority:Typ:PC:Quelle:PLugIn:FehlerCode:Fehler:FehlerExtraInfo:Abteilung:GUID:Datum

                        Dim NewType As String = ""
                        Dim bgcolor As Color
                        ' Aliases share the five base values, so for example an entry logged as
                        ' Crash shows as "Kritisch". A value outside these leaves an empty type
                        ' text and the default colour.
                        Select Case CurrentFehler.Typ
                            Case ErrorType.Critical
                                NewType = "Kritisch"
                                bgcolor = Color.Red
                            Case ErrorType.FalseParameters
                                NewType = "Falsche Parameter"
                                bgcolor = Color.LightGray
                            Case ErrorType.Information
                                NewType = "Info"
                                bgcolor = Color.LightBlue
                            Case ErrorType.OutOfResources
                                NewType = "Überlastung"
                                bgcolor = Color.Yellow
                            Case ErrorType.Uncritical
                                NewType = "Harmlos"
                                bgcolor = Color.LightGreen
                        End Select

                        Dim myerrorID As String
                        myerrorID = "-"
                        If CurrentFehler.FehlerCode <> 0 Then myerrorID = CurrentFehler.FehlerCode.ToString

                        Dim Liste As String() = {CurrentFehler.Datum.ToString, NewType, myerrorID, CurrentFehler.PC, CurrentFehler.Fehler, CurrentFehler.FehlerExtraInfo, CurrentFehler.PLugIn, CurrentFehler.Abteilung}
                        ' The image index is the Priority integer, 0 to 3, taken from the
                        ' ListView's image list.
                        Dim newitem As New ListViewItem(Liste, CType(CurrentFehler.Priority, Integer))
                        ' Without this, the row style would override the BackColor set on the
                        ' single sub-items below.
                        newitem.UseItemStyleForSubItems = False
                        newitem.SubItems(1).BackColor = bgcolor

                        If CurrentFehler.FehlerCode <> 0 Then
                            newitem.SubItems(2).BackColor = Color.PaleGreen
                        End If
                        If CurrentFehler.PLugIn <> "N/A" Then
                            newitem.SubItems(6).BackColor = Color.PaleGreen
                        End If

                        If CurrentFehler.PC <> "Lokaler Computer" Then
                            newitem.SubItems(3).BackColor = Color.PaleGreen
                        End If

                        ' The GUID in Tag links the row back to ItemsInList for the re-filter pass
                        ' and RemoveItem.
                        newitem.Tag = CurrentFehler.GUID

                        ' Each new row goes to the top, so within one refresh the entry with the
                        ' last GUID ends up first, and rows from later refreshes sit above older
                        ' ones.
                        Me.FrmFehler.ListView1.Items.Insert(0, newitem)
                        ' Guarded by the ContainsKey check in the first pass; any exception while
                        ' building a row is swallowed and that entry is skipped.
                        Me.ItemsInList.Add(CurrentFehler.GUID, CurrentFehler)
                    Catch ex As Exception

                    End Try
                End While

                ' Every shown row is checked again because the filter texts may have changed since
                ' it was added. GUIDs are collected first and removed afterwards, so the Items
                ' collection is not changed while it is being enumerated.
                Dim al As New ArrayList
                For Each it As ListViewItem In Me.FrmFehler.ListView1.Items
                    Dim currentitem As FehlerItem
                    currentitem = DirectCast(Me.ItemsInList(it.Tag), FehlerItem)
                    If InStr(currentitem.PC, Me.MyFilter.ComboBox1.Text) > 0 OrElse Me.MyFilter.ComboBox1.Text = "" Then
                        If InStr(currentitem.PLugIn, Me.MyFilter.ComboBox2.Text) > 0 OrElse Me.MyFilter.ComboBox2.Text = "" Then
                            If InStr(EnumName(currentitem.Typ), Me.MyFilter.ComboBox3.Text) > 0 OrElse Me.MyFilter.ComboBox3.Text = "" Then
                                If InStr(currentitem.FehlerCode.ToString, Me.MyFilter.ComboBox4.Text) > 0 OrElse Me.MyFilter.ComboBox4.Text = "" Then
                                    If InStr(currentitem.Fehler, Me.MyFilter.ComboBox5.Text) > 0 OrElse Me.MyFilter.ComboBox5.Text = "" Then
                                        If InStr(currentitem.FehlerExtraInfo, Me.MyFilter.ComboBox6.Text) > 0 OrElse Me.MyFilter.ComboBox6.Text = "" Then
                                            If InStr(currentitem.Abteilung, Me.MyFilter.ComboBox7.Text) > 0 OrElse Me.MyFilter.ComboBox7.Text = "" Then
                                                If InStr(currentitem.Datum.ToString, Me.MyFilter.ComboBox8.Text) > 0 OrElse Me.MyFilter.ComboBox8.Text = "" Then
                                                    'do nothing
                                                Else
                                                    al.Add(currentitem.GUID)
                                                End If
                                            Else
                                                al.Add(currentitem.GUID)
                                            End If
                                        Else
                                            al.Add(currentitem.GUID)
                                        End If
                                    Else
                                        al.Add(currentitem.GUID)
                                    End If
                                Else
                                    al.Add(currentitem.GUID)
                                End If
                            Else
                                al.Add(currentitem.GUID)
                            End If
                        Else
                            al.Add(currentitem.GUID)
                        End If
                    Else
                        al.Add(currentitem.GUID)
                    End If
                Next
                For Each Item As String In al
                    Me.RemoveItem(Item)
                Next


                Me.FrmFehler.ListView1.EndUpdate()
            End If

        End Sub

        ''' <summary>
        ''' Removes the row whose Tag equals the GUID and drops the matching ItemsInList entry, so
        ''' the entry can be shown again on a later refresh if it passes the filters then.
        ''' </summary>
        Private Sub RemoveItem(ByVal Guid As String)
            For Each it As ListViewItem In Me.FrmFehler.ListView1.Items
                If it.Tag.ToString = Guid Then
                    it.Remove()
                    Me.ItemsInList.Remove(Guid)
                End If
            Next
        End Sub

#End Region

#Region " EnumFehlerDefinitionen "

        ''' <summary>
        ''' The first declared name of an enum value. The enums below give several names to one value,
        ''' and ToString may give any of them.
        ''' </summary>
        Friend Shared Function EnumName(ByVal Value As [Enum]) As String
            ' Compares boxed values, so both type and number must match. When no name matches,
            ' ToString is used; for example ErrorSource 3, which FromString can produce, defines
            ' no name and gives "3".
            For Each Field As Reflection.FieldInfo In Value.GetType().GetFields(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static)
                If Field.GetValue(Nothing).Equals(Value) Then Return Field.Name
            Next
            Return Value.ToString()
        End Function

        ' Enumerationen 
        Enum ErrorImportance
            ''' <summary>
            ''' These integers are what FehlerItem.ToString sends and what the ListView uses as
            ''' image index, so changing them alters the meaning of queued, stored and received
            ''' entries.
            ''' </summary>
            Unimportant = 0
            Irrelevant = 1
            Important = 2
            ExtremelyImportant = 3
            ' The names other parts log with.
            Verbose = Unimportant
            Info = Irrelevant : Notification = Irrelevant
            Warning = Important : [Error] = Important : HR_Fehler = Important
            MustSolve = ExtremelyImportant : Criticial = ExtremelyImportant
        End Enum

        Enum ErrorSource
            ''' <summary>
            ''' The base values are 0, 1, 2, 4 and 8; the aliases below reuse them, so values such
            ''' as 3 have no name.
            ''' </summary>
            Plugin = 0
            ExternalPlugin = 1
            Windows = 2
            User = 4
            Engine = 8
            NotSet = Plugin : Unknown = Plugin : LogicalError = Plugin
            [Module] = ExternalPlugin : [Sub] = ExternalPlugin
            OSError = Windows : SystemError = Windows
        End Enum

        Enum ErrorType
            ''' <summary>
            ''' RefreshFehlerListe gives each of these five base values its own label and colour;
            ''' the aliases below map onto them.
            ''' </summary>
            Information = 0
            Critical = 1
            Uncritical = 2
            FalseParameters = 4
            OutOfResources = 8
            None = Information : Internal = Information : [Module] = Information
            Crash = Critical : Laufzeitfehler = Critical : SoftwareError = Critical : FileSystem = Critical
            UI = Uncritical : FuntionNotAvaiable = Uncritical
            MissingArguments = FalseParameters
        End Enum

#End Region

        ''' <summary>
        ''' Matches Log's signature, so Log can be handed to other code as a LogDelegate.
        ''' </summary>
        Public Delegate Sub LogDelegate(ByVal Importance As ErrorImportance, ByVal Type As ErrorType, ByVal Source As ErrorSource, ByVal [Event] As String, ByVal InfoOrTip As String, ByVal Code As Integer, ByVal Plugin As String, ByVal PC As String)

    End Class

End Namespace
