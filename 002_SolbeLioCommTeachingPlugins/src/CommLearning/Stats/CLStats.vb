' Packs each unit's learning statistics into a length-prefixed byte buffer and reads such buffers
' back, either into this computer's own stats or into the stats kept for one group member. Each
' record is matched to a page in the chapter → lesson → page tree by GUID and version. Protocol
' keeps a log of member actions as ProtocolItems; each item has its own binary form, and the log
' nests the items with a similar length table. Player holds the units, the protocol and the player
' form, and builds the form in Start. Navigation, task and lesson calls are passed on to that
' form, so Start must run before them.
Imports SolbeLio.CommTeaching.Plugins.CommLearning.Student
Imports SolbeLio.CommTeaching.Extensions
Imports SolbeLio.CommTeaching.Plugins.CommGroup
Imports SolbeLio.CommTeaching.Plugins.Extensions

Namespace CommLearning.Stats
    ''' <summary>
    ''' Holds only shared members; the private constructor keeps it from being instantiated.
    ''' </summary>
    Public Class StatCollection
        Private Sub New()

        End Sub

        ''' <summary>
        ''' Parses a buffer in the CollectStats layout and restores each record into the matching
        ''' page's StatForThisComputer, so local stats are overwritten in place. Records whose GUID
        ''' and version match no page are skipped. U collects the lesson unit of each matched page.
        ''' </summary>
        Public Shared Sub LoadStatsStudent(ByVal Data As Byte(), ByVal LocalUnits As GUIExtensions.ListItem)
            Dim CurrentDataLength As Integer
            Dim U As New System.Collections.ArrayList
            Dim ItemData As Byte()
            Dim StatData As Byte()
            Dim Count As Integer
            Dim TCurrentUnit As Unit
            Dim CurrentStat As Stat
            Dim Unit As Unit
            Dim CurrentGUID As Guid
            Dim LoadedUnits As New System.Collections.ArrayList
            Dim TG As Byte()

            LoadedUnits.Clear()
            U.Clear()
            ' Count is the number of records, taken from the header. It throws ArgumentException
            ' if the header or length table does not fit in Data.
            Count = ReadItemCount(Data)
            TG = New Byte(15) {}
            For I As Integer = 0 To Count - 1
                ' CurrentDataLength is the total length of the earlier records, so this record
                ' starts at 4 + Count*4 + CurrentDataLength. With Count 2 and a 30-byte first
                ' record, the second record starts at 4 + 8 + 30 = 42.
                ReDim ItemData(ReadItemLength(Data, Count, I, CurrentDataLength) - 1)
                Array.Copy(Data, 4 + Count * 4 + CurrentDataLength, ItemData, 0, ItemData.Length)
                ' Bytes 0–15 of a record are the unit GUID and bytes 16–19 its version as Int32.
                ' ReadItemLength has already ensured that both are present.
                Array.Copy(ItemData, 0, TG, 0, 16)
                Dim TGuid As New Guid(TG)
                CurrentGUID = TGuid
                Dim TCurrentVersion As Integer = BitConverter.ToInt32(ItemData, 16)

                Unit = GetUnit(CurrentGUID, TCurrentVersion, LocalUnits, TCurrentUnit)

                If Not Unit Is Nothing Then
                    ' An upper bound of Length - 21 gives Length - 20 elements, which is
                    ' everything after the 20-byte prefix. A record of exactly 20 bytes restores
                    ' from an empty array.
                    ReDim StatData(ItemData.Length - 21)
                    Array.Copy(ItemData, 20, StatData, 0, StatData.Length)

                    CurrentStat = Unit.StatForThisComputer
                    CurrentStat.Restore(StatData)

                    LoadedUnits.Add(Unit)
                    U.Add(TCurrentUnit)
                End If

                ' This is advanced even when no unit matched, so the next record's offset stays
                ' correct.
                CurrentDataLength += ItemData.Length
            Next
        End Sub

        ''' <summary>
        ''' Uses the same parsing as LoadStatsStudent, but each matched record is restored into a
        ''' new Stat stored under Member through StatForAComputer. This computer's own stats stay
        ''' untouched, and the member's earlier stat for that unit is replaced.
        ''' </summary>
        Public Shared Sub LoadStats(ByVal Member As CommGroupPlugin.Group.Member, ByVal Data As Byte(), ByVal LocalUnits As GUIExtensions.ListItem)
            Dim CurrentDataLength As Integer
            Dim LoadedUnits As New System.Collections.ArrayList
            Dim ItemData As Byte()
            Dim StatData As Byte()
            Dim Count As Integer
            Dim TCurrentUnit As Unit
            Dim CurrentStat As Stat
            Dim Unit As Unit
            Dim CurrentGUID As Guid
            Dim TG As Byte()

            LoadedUnits.Clear()
            Count = ReadItemCount(Data)
            TG = New Byte(15) {}
            For I As Integer = 0 To Count - 1
                ReDim ItemData(ReadItemLength(Data, Count, I, CurrentDataLength) - 1)
                Array.Copy(Data, 4 + Count * 4 + CurrentDataLength, ItemData, 0, ItemData.Length)
                Array.Copy(ItemData, 0, TG, 0, 16)
                Dim TGuid As New Guid(TG)
                CurrentGUID = TGuid
                Dim TCurrentVersion As Integer = BitConverter.ToInt32(ItemData, 16)

                Unit = GetUnit(CurrentGUID, TCurrentVersion, LocalUnits, TCurrentUnit)

                If Not Unit Is Nothing Then
                    ReDim StatData(ItemData.Length - 21)
                    Array.Copy(ItemData, 20, StatData, 0, StatData.Length)

                    CurrentStat = New Stat
                    CurrentStat.Restore(StatData)

                    Unit.StatForAComputer(Member) = CurrentStat
                    LoadedUnits.Add(Unit)
                End If

                CurrentDataLength += ItemData.Length
            Next
        End Sub

        Private Shared Function ReadItemCount(ByVal Data As Byte()) As Integer
            ' The header holds the byte size of the length table, not the record count, so it is
            ' divided by 4. A header value of 8 means 2 records.
            Dim Count As Integer = BitConverter.ToInt32(Data, 0) \ 4
            ' The bound is computed in Long so that a huge count cannot overflow into a passing
            ' check. If Data is shorter than 4 bytes, BitConverter throws before this check is
            ' reached.
            If Count < 0 OrElse 4L + CLng(Count) * 4L > Data.Length Then
                Throw New ArgumentException("The stats data is malformed.", "Data")
            End If
            Return Count
        End Function

        Private Shared Function ReadItemLength(ByVal Data As Byte(), ByVal Count As Integer, ByVal Index As Integer, ByVal CurrentDataLength As Integer) As Integer
            Dim Length As Integer = BitConverter.ToInt32(Data, 4 + Index * 4)
            ' The minimum of 20 guarantees room for the GUID and version. The end bound, header +
            ' table + earlier records + this record, is evaluated in Long and must not pass the
            ' end of Data.
            If Length < 20 OrElse 4L + CLng(Count) * 4L + CurrentDataLength + Length > Data.Length Then
                Throw New ArgumentException("The stats data is malformed.", "Data")
            End If
            Return Length
        End Function

        ''' <summary>
        ''' Walks chapter → lesson → page and returns the first page unit whose DataBaseDirectory
        ''' and Version both equal the record's values. ParentUnit receives the ConnectedValue of
        ''' that page's lesson. Every page's ConnectedValue is treated as a Unit.
        ''' </summary>
        Private Shared Function GetUnit(ByVal GUID As Guid, ByVal Version As Integer, ByVal LocalUnits As CommTeaching.GUIExtensions.ListItem,
                                        ByRef ParentUnit As Unit) As Unit
            For Each Chapter As GUIExtensions.ListItem In LocalUnits.SubEntries.Values
                For Each Lesson As GUIExtensions.ListItem In Chapter.SubEntries.Values
                    For Each Page As GUIExtensions.ListItem In Lesson.SubEntries.Values
                        Dim T As Unit = Page.ConnectedValue

                        If T.DataBaseDirectory.Equals(GUID) AndAlso T.Version = Version Then
                            ParentUnit = Lesson.ConnectedValue
                            Return T
                        End If
                    Next
                Next
            Next
            ' When nothing matches, both the result and ParentUnit are Nothing, and the callers
            ' skip the record.
            ParentUnit = Nothing
            Return Nothing
        End Function

        ''' <summary>
        ''' Serializes StatForThisComputer of every page in the tree, in tree order, into the layout
        ''' that LoadStats and LoadStatsStudent read.
        ''' </summary>
        Friend Shared Function CollectStats(ByVal LocalUnits As GUIExtensions.ListItem) As Byte()
            Dim CurrentLength As Integer

            Dim Stats As New ArrayList
            Dim CurrentStat As Byte()
            Dim CurrentUnit As Unit
            Dim SorceUnit As New ArrayList
            For Each Chapter As GUIExtensions.ListItem In LocalUnits.SubEntries.Values
                For Each Lesson As GUIExtensions.ListItem In Chapter.SubEntries.Values
                    For Each Page As GUIExtensions.ListItem In Lesson.SubEntries.Values
                        CurrentStat = CType(Page.ConnectedValue, Unit).StatForThisComputer.Save
                        Stats.Add(CurrentStat)
                        SorceUnit.Add(Page.ConnectedValue)
                        ' The 20 bytes are the 16-byte GUID plus the 4-byte version that precede
                        ' each stat.
                        CurrentLength += 20 + CurrentStat.Length
                    Next
                Next
            Next

            ' Layout: Int32 table size, one Int32 length per record, then the records back to
            ' back. With stats of 10 and 6 bytes the header is 8, the lengths are 30 and 26, and
            ' the records start at offsets 12 and 42.
            Dim S(4 + Stats.Count * 4 + CurrentLength) As Byte
            ' Count*4 is written rather than the count itself, because ReadItemCount divides it
            ' back.
            BitConverter.GetBytes(Stats.Count * 4).CopyTo(S, 0)
            CurrentLength = 0
            For I As Integer = 0 To Stats.Count - 1
                CurrentStat = CType(Stats(I), Byte())
                CurrentUnit = CType(SorceUnit(I), Unit)

                ' The stored length includes the 20-byte prefix, which matches the minimum
                ' enforced by ReadItemLength.
                BitConverter.GetBytes(CurrentStat.Length + 20).CopyTo(S, 4 + I * 4)
                CurrentUnit.DataBaseDirectory.ToByteArray.CopyTo(S, 4 + Stats.Count * 4 + 0 + CurrentLength)
                BitConverter.GetBytes(CurrentUnit.Version).CopyTo(S, 4 + Stats.Count * 4 + 16 + CurrentLength)
                CurrentStat.CopyTo(S, 4 + Stats.Count * 4 + 20 + CurrentLength)
                CurrentLength += CurrentStat.Length + 20
            Next
            Return S
        End Function
    End Class

    ''' <summary>
    ''' A log of the actions a member performs in the lessons
    ''' </summary>
    Public Class Protocol
        Implements IRestorable

        ''' <summary>
        ''' Holds ProtocolItem instances in logging order. Save casts each entry to ProtocolItem.
        ''' </summary>
        Public Items As New System.Collections.ArrayList

        Public Function CreateInstance() As IRestorable Implements IRestorable.CreateInstance
            Dim Instance As IRestorable = New Protocol
            Return Instance
        End Function

        ''' <summary>
        ''' Reads the Save layout. The first Int32 is the full header size (4 + Count*4), the
        ''' lengths follow it, and the item bytes start at HeaderLength. Each slice is restored into
        ''' a new ProtocolItem.
        ''' </summary>
        Public Sub Restore(ByVal Data As Byte()) Implements IRestorable.Restore
            Dim Item As ProtocolItem
            Dim ItemLength As Integer
            Dim HeaderLength As Integer = BitConverter.ToInt32(Data, 0)
            ' The header must at least cover itself and must not exceed the buffer. A header value
            ' that is not a multiple of 4 is truncated by the division below.
            If HeaderLength < 4 OrElse HeaderLength > Data.Length Then
                Throw New ArgumentException("The protocol data is malformed.", "Data")
            End If
            Dim Count As Integer
            Dim CurrentDataLength As Integer = HeaderLength - 4
            Count = CurrentDataLength \ 4
            ' Existing items are dropped before parsing, so an exception partway through leaves
            ' only the items parsed so far.
            Items.Clear()
            CurrentDataLength = 0
            For I As Integer = 0 To Count - 1
                ItemLength = BitConverter.ToInt32(Data, 4 + I * 4)
                ' Rejects negative lengths and items running past the buffer. The sum is widened
                ' to Long by CLng.
                If ItemLength < 0 OrElse CLng(HeaderLength) + CurrentDataLength + ItemLength > Data.Length Then
                    Throw New ArgumentException("The protocol data is malformed.", "Data")
                End If
                Dim ItemData(ItemLength - 1) As Byte
                Array.Copy(Data, HeaderLength + CurrentDataLength, ItemData, 0, ItemLength)
                CurrentDataLength += ItemLength
                Item = New ProtocolItem
                Item.Restore(ItemData)
                Items.Add(Item)
            Next
        End Sub

        ''' <summary>
        ''' Writes the header size, one Int32 length per item, then the item bytes. Two items of 20
        ''' and 30 bytes give a header of 12, items at offsets 12 and 32, and 62 bytes in all. An
        ''' empty log gives 4 bytes holding 4.
        ''' </summary>
        Public Function Save() As Byte() Implements IRestorable.Save
            Dim ItemData(Items.Count - 1)() As Byte
            Dim I As Integer
            Dim CurrentLength As Integer
            Dim S As Byte()
            For I = 0 To Items.Count - 1
                ItemData(I) = CType(Items(I), ProtocolItem).Save
                CurrentLength += ItemData(I).Length
            Next
            ReDim S(4 + Items.Count * 4 + CurrentLength - 1)
            CurrentLength = 4 + Items.Count * 4
            BitConverter.GetBytes(CurrentLength).CopyTo(S, 0)
            For I = 0 To Items.Count - 1
                BitConverter.GetBytes(ItemData(I).Length).CopyTo(S, 4 + I * 4)
                ItemData(I).CopyTo(S, CurrentLength)
                CurrentLength += ItemData(I).Length
            Next
            Return S
        End Function

        ''' <summary>
        ''' Adds an item to the log and stamps it with the current time
        ''' </summary>
        Public Sub Log(ByVal Item As ProtocolItem)
            ' This replaces any time the item's constructor set, so the log time is the moment of
            ' logging.
            Item.Time = Now
            Items.Add(Item)
        End Sub

        ''' <summary>
        ''' One logged action: the page name, the action kind and a timestamp. ExtraInfo carries the
        ''' member and the lesson name.
        ''' </summary>
        Public Class ProtocolItem
            Implements IRestorable

            Public Time As DateTime
            Public Unit As String
            Public Action As ProtocolAction
            Private ExtraInfo As String

            Public Sub New(ByVal Member As String, ByVal ParentUnit As String, ByVal Unit As String, ByVal Action As ProtocolAction)
                Time = Now
                Me.Unit = Unit
                Me.Action = Action
                ' Member and lesson are joined by "±", and ToString splits them apart again. A
                ' member name containing "±" would shift the split parts.
                ExtraInfo = Member & "±" & ParentUnit
            End Sub

            Friend Sub New()
            End Sub

            ''' <summary>
            ''' Builds a German sentence for the action, followed by the local time in parentheses.
            ''' An action outside the four cases yields only the time part. Because this Shadows
            ''' rather than Overrides, a call through an Object-typed reference uses
            ''' Object.ToString.
            ''' </summary>
            Public Shadows Function ToString() As String
                Dim Text As String
                Select Case Action
                    Case ProtocolAction.PageClosed
                        Text = Text & "Mitglied """ & Split(ExtraInfo, "±")(0) & """ schließt die Seite """ & Me.Unit & """ der Lektion """ & Split(ExtraInfo, "±")(1) & """."
                    Case ProtocolAction.PageOpened
                        Text = Text & "Mitglied """ & Split(ExtraInfo, "±")(0) & """ öffnet die Seite """ & Me.Unit & """ der Lektion """ & Split(ExtraInfo, "±")(1) & """."
                    Case ProtocolAction.TaskAnsweredCorrect
                        Text = Text & "Mitglied """ & Split(ExtraInfo, "±")(0) & """ beantwortet eine Frage auf der Seite """ & Me.Unit & """ der Lektion """ & Split(ExtraInfo, "±")(1) & """ richtig."
                    Case ProtocolAction.TaskAnsweredIncorrect
                        Text = Text & "Mitglied """ & Split(ExtraInfo, "±")(0) & """ beantwortet eine Frage auf der Seite """ & Me.Unit & """ der Lektion """ & Split(ExtraInfo, "±")(1) & """ falsch."
                End Select
                Text = Text & " (" & Time.ToString & ")"
                Return Text
            End Function

            Public Function CreateInstance() As IRestorable Implements IRestorable.CreateInstance
                Dim Instance As IRestorable = New ProtocolItem
                Return Instance
            End Function

            ''' <summary>
            ''' Layout: byte 0 is the action, bytes 1–4 the byte length of Unit, bytes 5–12 the time
            ''' as an OLE Automation date, then Unit and ExtraInfo in UTF-16. With Unit "Abc" (6
            ''' bytes) and a 6-byte ExtraInfo, the result is 25 bytes.
            ''' </summary>
            Public Function Save() As Byte() Implements IRestorable.Save
                Dim InfoData As Byte()
                Dim S As Byte()
                Dim UnitData As Byte() = System.Text.Encoding.Unicode.GetBytes(Me.Unit)
                InfoData = System.Text.Encoding.Unicode.GetBytes(ExtraInfo)
                ReDim S(13 + UnitData.Length + InfoData.Length - 1)
                S(0) = CByte(Action)
                BitConverter.GetBytes(UnitData.Length).CopyTo(S, 1)
                ' The time is stored as UTC so that it is independent of the writer's time zone.
                BitConverter.GetBytes(Time.ToUniversalTime.ToOADate).CopyTo(S, 5)
                UnitData.CopyTo(S, 13)
                InfoData.CopyTo(S, 13 + UnitData.Length)
                Return S
            End Function

            Public Sub Restore(ByVal Data As Byte()) Implements IRestorable.Restore
                Action = CType(Data(0), ProtocolAction)
                Dim UnitLength As Integer = BitConverter.ToInt32(Data, 1)
                ' FromOADate returns an Unspecified kind, which ToLocalTime treats as UTC. This
                ' converts the stored value back to the reader's local time.
                Time = DateTime.FromOADate(BitConverter.ToDouble(Data, 5)).ToLocalTime
                Me.Unit = System.Text.Encoding.Unicode.GetString(Data, 13, UnitLength)
                ' ExtraInfo is whatever follows Unit: the total length minus UnitLength minus the
                ' 13 fixed bytes.
                ExtraInfo = System.Text.Encoding.Unicode.GetString(Data, 13 + UnitLength, Data.Length - UnitLength - 5 - 8)
            End Sub

            ''' <summary>
            ''' Byte-based so that Save can store the action in a single byte at offset 0.
            ''' </summary>
            Public Enum ProtocolAction As Byte
                PageOpened = 0
                PageClosed = 1
                TaskAnsweredCorrect = 2
                TaskAnsweredIncorrect = 3
            End Enum
        End Class
    End Class
End Namespace

Namespace CommLearning.Student

    ''' -------------------------------------------------------------------------------------------------
    ''' <summary>An internal class that provides access to the player.</summary>
    ''' -------------------------------------------------------------------------------------------------
    Public Class Player
        Implements ICLConnection

        ''' <summary>
        ''' Passed into PlayerForm and returned unchanged by GetCLPlugin.
        ''' </summary>
        Private Connection As CommLearningPlugin

        ''' <summary>
        ''' The units availible
        ''' </summary>
        Friend UnitsAvailable As GUIExtensions.ListItem

        ''' <summary>
        ''' The Protocl
        ''' </summary>
        Friend Log As Stats.Protocol

        ''' <summary>
        ''' The main form
        ''' </summary>
        Friend MainFrm As PlayerForm

        'Eigentlich keine absolut saubere Lösung, da hier das FAQ-Formular angegriffen wird
        ''' <summary>
        ''' The main FAQ
        ''' </summary>
        Private MainFrmFAQCenter As FAQCenter.StudentFAQCenter

        ''' <summary>
        ''' Is called when the lesson has been changed
        ''' <remarks>The user needs to open the page control by calling the OpenedEvent in order to know, what page was opened next</remarks>
        ''' </summary>
        Public Event LessonChanging() Implements ICLConnection.LessonChanging

        ''' <summary>
        ''' Creates a new Instance of the <see cref="Player">Player</see>-Class.
        ''' </summary>
        ''' <param name="cConnection">The <see cref="CommLearningPlugin">CommLearningPlugin</see> that performs the communication with the other plugins.</param>
        Public Sub New(ByVal cConnection As CommLearningPlugin)
            Me.Connection = cConnection
        End Sub

        ''' <summary>
        ''' Short cut the next page
        ''' </summary>
        Public Sub MoveNext() Implements ICLConnection.MoveNext

            ' Forwards to the form. MainFrm is Nothing before Start and after Stop, so this call
            ' needs a started player.
            Me.MainFrm.NavigateOn()
        End Sub

        ''' <summary>
        ''' Short cut the previous page
        ''' </summary>
        Public Sub MoveBack() Implements ICLConnection.MoveBack
            Me.MainFrm.NavigateBack()
        End Sub

        ''' <summary>
        ''' Start the lesson 'u'
        ''' </summary>
        ''' <param name="Units">The unit which is a lessn and will be started</param>
        Public Sub Start(ByVal Units As GUIExtensions.ListItem, ByVal IgnoreCheck As Boolean)
            ' Starts with a new empty protocol and no FAQ form, and runs the form modally through
            ' Application.Run.
            Me.Start(Units, New Stats.Protocol, Nothing, True, IgnoreCheck)
        End Sub

        Public Sub TaskAnsweredCorrectly() Implements ICLConnection.TaskAnsweredCorrectly
            Me.MainFrm.TaskAnsweredCorrectly()
        End Sub

        Public Sub TaskAnsweredIncorrectly() Implements ICLConnection.TaskAnsweredIncorrectly
            Me.MainFrm.TaskAnsweredIncorrectly()
        End Sub

        ''' <summary>
        ''' Starts the lesson, 'Item' contains the lesson to start
        ''' </summary>
        ''' <param name="Units">The unit whichi is lesson and will be started</param>
        Friend Sub Start(ByVal Units As GUIExtensions.ListItem, ByVal StudentProtocol As Stats.Protocol,
                         ByVal FAQForm As FAQCenter.StudentFAQCenter,
                         ByVal StartBlocking As Boolean, ByVal IgnoreCheck As Boolean)
            Log = StudentProtocol
            UnitsAvailable = Units
            ' When the units have no entries, no form is built, but Log and UnitsAvailable are
            ' still replaced.
            If Not UnitsAvailable.SubEntries Is Nothing Then

                MainFrm = New PlayerForm(Connection, UnitsAvailable, Log, Me, IgnoreCheck)
                If Not FAQForm Is Nothing Then
                    MainFrmFAQCenter = FAQForm
                    ' The FAQ center's form becomes the content of the problem tab page.
                    Me.MainFrm.tc_tpProblem.Control = MainFrmFAQCenter.MainForm
                Else
                    ' Without a FAQ form, the third tab page and the third tree column are removed
                    ' from the form.
                    Me.MainFrm.tc.TabPages.RemoveAt(2)
                    Me.MainFrm.tvUnits.Columns.RemoveAt(2)
                End If
                If StartBlocking Then
                    ' Application.Run runs a message loop on this thread, so Start returns only
                    ' after the form closes. Show returns at once.
                    System.Windows.Forms.Application.Run(Me.MainFrm)
                Else
                    Me.MainFrm.Show()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns the current unit string which will later be
        ''' sent to the group
        ''' </summary>
        ''' <returns></returns>
        Friend Function GetCurrentUnitString() As String
            ' Returns the name of the unit shown in the form. It yields Nothing when no form
            ' exists or no unit is current.
            If Not Me.MainFrm Is Nothing AndAlso Not Me.MainFrm.CurrentUnit Is Nothing Then
                Return Me.MainFrm.CurrentUnit.Name
            End If
        End Function

        ''' <summary>
        ''' Stops the lesson
        ''' </summary>
        Public Sub [Stop]()
            ' DoShutdown runs only on a live form. MainFrm is cleared in every case, so forwarding
            ' calls need a new Start afterwards.
            If Not Me.MainFrm Is Nothing AndAlso Not Me.MainFrm.IsDisposed Then
                Me.MainFrm.DoShutdown()

            End If
            Me.MainFrm = Nothing
        End Sub

        Public WriteOnly Property SoftwareVisible() As Boolean Implements ICLConnection.SoftwareVisible
            Set(ByVal Value As Boolean)

            End Set
        End Property

        ''' <summary>
        ''' Starts a new lesson
        ''' </summary>
        ''' <param name="U">The unit which is the lesson that should be started</param>
        Public Sub StartLesson(ByVal U As Unit) Implements ICLConnection.StartLesson
            Me.MainFrm.StartLesson(U)
        End Sub

        ''' <summary>
        ''' Lets other code in the assembly raise LessonChanging, since an event can only be raised
        ''' inside its declaring class.
        ''' </summary>
        Friend Sub OnLessonChanging()
            RaiseEvent LessonChanging()
        End Sub

        Public Function GetCurrentUnits() As GUIExtensions.ListItem Implements ICLConnection.GetCurrentUnits
            Return Me.UnitsAvailable
        End Function

        ''' <summary>
        ''' Returns the current plugin collection object
        ''' </summary>
        ''' <returns><see cref="CommLearningPlugin">CommLearningPlugin</see>-Instance</returns>
        Public Function GetCLPlugin() As CommLearningPlugin Implements ICLConnection.GetCLPlugin
            Return Me.Connection
        End Function

        ''' <summary>
        ''' Gets or sets the main control of the player interface
        ''' </summary>
        ''' <value>The control that will be displayed in the application as the main user interface</value>
        ''' <returns>The control that will be displayed in the application as the main user interface</returns>
        Public Property MainControl() As System.Windows.Forms.Control Implements ICLConnection.MainControl
            Get
                ' Reads and writes the control hosted on the form's learning tab page. It needs a
                ' started player.
                Return Me.MainFrm.tc_tpLernen.Control
            End Get
            Set(ByVal Value As System.Windows.Forms.Control)
                Me.MainFrm.tc_tpLernen.Control = Value
            End Set
        End Property

        ''' <summary>
        ''' The tree belongs to the teacher's window; the player only hands out its own units.
        ''' </summary>
        Public Function GetRoot() As GUIExtensions.ListItem Implements ICLConnection.GetRoot
            Return Me.UnitsAvailable
        End Function
        <Obsolete("Only for editor")> Public Sub HideProceedAndStatsView() Implements ICLConnection.HideProceedAndStatsView
        End Sub
        <Obsolete("Only for editor")> Public Sub LoadBinaryRoot(ByVal B() As Byte) Implements ICLConnection.LoadBinaryRoot
        End Sub
        <Obsolete("Only for editor")> Public Sub FillInRoot(ByVal U As GUIExtensions.ListItem) Implements ICLConnection.FillInRoot
        End Sub
    End Class
End Namespace
