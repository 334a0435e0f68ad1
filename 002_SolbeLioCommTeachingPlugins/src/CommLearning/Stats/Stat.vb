' Records how long and how often a page was open, and stores byte blobs keyed per element and
' name. PageOpened and PageClosed work as a pair: closing adds the elapsed whole seconds to the
' totals and counts the visit. ExtraData is created on first access. Save writes the counters and
' every ExtraData entry as a length-prefixed binary stream, and Restore reads that stream back
' into an object made by CreateInstance.
Imports System.Web
Imports System.IO
Imports SolbeLio.CommTeaching.Extensions
Imports SolbeLio.CommTeaching.IO

Namespace CommLearning.Stats

    Public Class Stat
        Implements IRestorable

        Private IsOpened As Boolean

        Private PageOpenTime As Date
        Private PageClosedTime As Date

        Public TimeOpened As Integer
        Public TimeOpenedWithoutRepetitions As Integer

        Public Sub PageOpened()

            ' Opening an already open page closes it first, so the earlier interval is still
            ' counted.
            If (IsOpened) Then
                PageClosed()
            End If

            PageOpenTime = Now
            IsOpened = True

        End Sub

        Public Sub PageClosed()

            ' A close without a matching open is ignored, so repeated closes add nothing.
            If Not IsOpened Then
                Exit Sub
            End If

            IsOpened = False

            PageClosedTime = Now

            Dim TimeDiff As Integer

            ' Fractions of a second are dropped.
            TimeDiff = CInt(Fix((PageClosedTime - PageOpenTime).TotalSeconds))

            TimeOpened += TimeDiff

            ' Only the first visit counts toward the total without repetitions. If one visit lasts
            ' 30 s and a second lasts 20 s, TimeOpened is 50, TimeOpenedWithoutRepetitions is 30
            ' and TimesOpened is 2.
            If (TimesOpened = 0) Then
                TimeOpenedWithoutRepetitions += TimeDiff
            End If

            TimesOpened += 1

        End Sub

        Private _TimesOpened As Integer
        Public Property TimesOpened() As Integer
            Get
                Return _TimesOpened
            End Get
            Set(ByVal Value As Integer)
                _TimesOpened = Value
            End Set
        End Property

        Private _ExtraData As Hashtable

        Public ReadOnly Property ExtraData() As Hashtable
            Get
                If (_ExtraData Is Nothing) Then
                    _ExtraData = New Hashtable()
                End If

                Return _ExtraData
            End Get
        End Property

        ''' <summary>
        ''' The key joins the element's Tag, the editor separator and Name; an existing key has its
        ''' data replaced.
        ''' </summary>
        Public Sub AddStatData(ByVal Tag As Editor.Elements.ElementBase, ByVal Name As String, ByVal Data() As Byte)

            If Not (ExtraData.Contains(Tag.Tag & Editor.EditorPlugin.Seperator & Name)) Then
                ExtraData.Add(Tag.Tag & Editor.EditorPlugin.Seperator & Name, Data)
            Else
                ExtraData(Tag.Tag & Editor.EditorPlugin.Seperator & Name) = Data
            End If

        End Sub

        ''' <summary>
        ''' Returns Nothing when no data exists under the key.
        ''' </summary>
        Public Function GetStatData(ByVal Tag As Editor.Elements.ElementBase, ByVal Name As String) As Byte()

            If (ExtraData.Contains(Tag.Tag & Editor.EditorPlugin.Seperator & Name)) Then
                Return CType(ExtraData(Tag.Tag & Editor.EditorPlugin.Seperator & Name), Byte())
            Else
                Return Nothing
            End If

        End Function

        Public Sub RemoveStatData(ByVal Tag As Editor.Elements.ElementBase, ByVal Name As String)

            If (ExtraData.Contains(Tag.Tag & Editor.EditorPlugin.Seperator & Name)) Then
                ExtraData.Remove(Tag.Tag & Editor.EditorPlugin.Seperator & Name)
            End If

        End Sub

        Public Function CreateInstance() As IRestorable Implements IRestorable.CreateInstance

            Return New Stat()

        End Function

        ''' <summary>
        ''' The layout is three Int32 counters, a -1 marker, and then one record per entry: the
        ''' key's byte length, the key as UTF-16, the value's length and the value bytes. Hashtable
        ''' order is not fixed, so records may come out in any order.
        ''' </summary>
        Public Function Save() As Byte() Implements IRestorable.Save

            Dim DataStream As New System.IO.MemoryStream()

            Dim StubL As Integer
            Dim RetVal() As Byte

            DataStream.Position = 0
            DataStream.SetLength(0)

            DataStream.Write(BitConverter.GetBytes(TimeOpened), 0, 4)
            DataStream.Write(BitConverter.GetBytes(TimeOpenedWithoutRepetitions), 0, 4)
            DataStream.Write(BitConverter.GetBytes(TimesOpened), 0, 4)

            DataStream.Write(BitConverter.GetBytes(-1), 0, 4)

            For Each Entry As DictionaryEntry In ExtraData

                ' Encoding.Unicode uses two bytes per UTF-16 char, so twice the string length is
                ' the exact byte count.
                StubL = CType(Entry.Key, String).Length * 2

                DataStream.Write(BitConverter.GetBytes(StubL), 0, 4)

                DataStream.Write(System.Text.Encoding.Unicode.GetBytes(CType(Entry.Key, String).ToString()), 0, StubL)

                StubL = CType(Entry.Value, Byte()).Length

                DataStream.Write(BitConverter.GetBytes(StubL), 0, 4)
                DataStream.Write(CType(Entry.Value, Byte()), 0, StubL)

            Next

            DataStream.Flush()
            DataStream.Close()

            ' ToArray still works on a MemoryStream after Close.
            RetVal = DataStream.ToArray()

            Return RetVal
        End Function

        ''' <summary>
        ''' At least 16 bytes are required. Without the -1 marker only the counters are read.
        ''' </summary>
        Public Sub Restore(ByVal RetVal() As Byte) Implements IRestorable.Restore

            Dim Length As Integer
            Dim StubL As Integer

            Dim StubD() As Byte
            Dim StubS As String

            TimeOpened = BitConverter.ToInt32(RetVal, 0)
            TimeOpenedWithoutRepetitions = BitConverter.ToInt32(RetVal, 4)
            TimesOpened = BitConverter.ToInt32(RetVal, 8)

            ' Entries are read one record at a time. Each length is checked against the remaining
            ' bytes, and parsing stops silently at the first truncated or inconsistent record,
            ' keeping the entries read before it.
            If (BitConverter.ToInt32(RetVal, 12) = -1) Then
                Length = 16
                StubL = 0

                While Length < RetVal.Length - 1

                    If (Length > RetVal.Length - 4) Then
                        Exit While
                    End If

                    StubL = BitConverter.ToInt32(RetVal, Length)

                    If (StubL < 0) OrElse (StubL > RetVal.Length - Length - 4) Then
                        Exit While
                    End If

                    StubS = System.Text.Encoding.Unicode.GetString(RetVal, Length + 4, StubL)

                    Length += StubL + 4

                    If (Length > RetVal.Length - 4) Then
                        Exit While
                    End If

                    StubL = BitConverter.ToInt32(RetVal, Length)

                    If (StubL < 0) OrElse (StubL > RetVal.Length - Length - 4) Then
                        Exit While
                    End If

                    ' A value length of 0 gives an empty array here.
                    ReDim StubD(StubL - 1)

                    Array.Copy(RetVal, Length + 4, StubD, 0, StubL)

                    Length += StubL + 4

                    ' ExtraData is not cleared first, so a key that is already present makes Add
                    ' throw ArgumentException.
                    ExtraData.Add(StubS, StubD)

                End While
            End If

        End Sub

    End Class

End Namespace
