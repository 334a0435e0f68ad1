' Models a checkable list entry that can hold nested entries and an attached IRestorable payload,
' and converts the whole tree to and from one byte array. Save writes a 20-byte header, then the
' UTF-16 text, then the payload's own Save bytes, then a sub-entry area built by calling Save on
' every child. Restore reads the same layout back, checks every length field against the bytes
' left before copying, and rebuilds each child as a new ListItem. A payload can only be rebuilt
' when Restore gets a prototype whose CreateInstance supplies the empty object to fill. The image
' indices are not part of the byte form.
Imports SolbeLio.CommTeaching.Extensions
Namespace GUIExtensions
    Public Class ListItem
        Implements IRestorable

#Region " Constructors "
        ''' <summary>
        ''' Both image indices start at -1, and neither Save nor Restore touches them, so a restored
        ''' item keeps whatever its constructor set. SubEntries stays Nothing here, which Save
        ''' treats the same as an empty list.
        ''' </summary>
        Public Sub New()
            SelectedImage = -1
            UnSelectedImage = -1
        End Sub

        ''' <summary>
        ''' Chains to the parameterless constructor to get the -1 image defaults, then gives the
        ''' item an empty child list.
        ''' </summary>
        Public Sub New(ByVal Text As String, ByVal ConnectedValue As IRestorable, ByVal Index As Integer)
            Me.New()
            Me.Text = Text
            Me.ConnectedValue = ConnectedValue
            Me.Index = Index
            SubEntries = New ListItemList
        End Sub
#End Region

#Region " Public Properties "
        Public Property Text() As String
            Get
                Return _Text
            End Get
            Set(ByVal Value As String)
                _Text = Value
            End Set
        End Property
        Private _Text As String

        Public Property ConnectedValue() As IRestorable
            Get
                Return _ConnectedValue
            End Get
            Set(ByVal Value As IRestorable)
                _ConnectedValue = Value
            End Set
        End Property
        Private _ConnectedValue As IRestorable

        Public Property Index() As Integer
            Get
                Return _Index
            End Get
            Set(ByVal Value As Integer)
                _Index = Value
            End Set
        End Property
        Private _Index As Integer

        Public Property Checked() As Boolean
            Get
                Return _Checked
            End Get
            Set(ByVal Value As Boolean)
                _Checked = Value
            End Set
        End Property
        Private _Checked As Boolean

        Public Property SelectedImage() As Integer
            Get
                Return _SelectedImage
            End Get
            Set(ByVal Value As Integer)
                _SelectedImage = Value
            End Set
        End Property
        Private _SelectedImage As Integer


        Public Property UnSelectedImage() As Integer
            Get
                Return _UnSelectedImage
            End Get
            Set(ByVal Value As Integer)
                _UnSelectedImage = Value
            End Set
        End Property
        Private _UnSelectedImage As Integer

        Public Property SubEntries() As ListItemList
            Get
                Return _SubEntries
            End Get
            Set(ByVal Value As ListItemList)
                _SubEntries = Value
            End Set
        End Property
        Private _SubEntries As ListItemList
#End Region

#Region " Public Methods "
        ''' <summary>
        ''' Data is formated as follows:
        ''' 0, 1, 2, 3: Size of Sub Entries Area
        ''' 4, 5, 6, 7: Item Index
        ''' 8, 9, 10, 11: String Length in bytes (Text)
        ''' 12: isChecked
        ''' 16, 17, 18, 19: Size of Connected Value in bytes
        ''' ???: Text - width according to 8,9,10,11
        ''' ???: Connected Value - width according to 16, 17, 18, 19
        ''' ???: Subentries - width according to 0, 1, 2, 3
        ''' </summary>
        Public Sub Restore(ByVal Data() As Byte) Implements Extensions.IRestorable.Restore
            ' Passes no prototype, so ConnectedValue of this item and of every restored child ends
            ' up Nothing, even when payload bytes are present.
            Restore(Data, Nothing)
        End Sub

        ''' <summary>
        ''' SubObjectType serves only as a factory: its CreateInstance makes the empty payload
        ''' object, and it is passed unchanged to each child's Restore.
        ''' </summary>
        Public Sub Restore(ByVal Data() As Byte, ByVal SubObjectType As Extensions.IRestorable)
            Dim ListItemValue() As Byte
            ' If the input is shorter than the 20-byte header, one of these BitConverter reads
            ' throws before any length check runs.
            Dim SubEntrySize As Integer = BitConverter.ToInt32(Data, 0)
            Dim ListItemIndex As Integer = BitConverter.ToInt32(Data, 4)
            Dim ListItemNameLength As Integer = BitConverter.ToInt32(Data, 8)
            ' Any nonzero byte at offset 12 reads as True, and bytes 13 to 15 are never read.
            Checked = BitConverter.ToBoolean(Data, 12)
            Dim ConnectedValueSize As Integer = BitConverter.ToInt32(Data, 16)
            ' Each check measures against what remains after the regions before it, so text,
            ' payload and sub-entry area together cannot run past the end. A negative or oversized
            ' field raises ArgumentException.
            CheckLength(ListItemNameLength, Data.Length - 20)
            CheckLength(ConnectedValueSize, Data.Length - 20 - ListItemNameLength)
            CheckLength(SubEntrySize, Data.Length - 20 - ListItemNameLength - ConnectedValueSize)
            Dim ListItemNameBuffer(ListItemNameLength - 1) As Byte
            Array.Copy(Data, 20, ListItemNameBuffer, 0, ListItemNameLength)
            Index = ListItemIndex
            ' Encoding.Unicode is UTF-16 little-endian and matches Save, so a 2-character name
            ' occupies 4 bytes.
            Text = System.Text.Encoding.Unicode.GetString(ListItemNameBuffer)
            ' Any existing children are discarded, so restoring replaces the subtree instead of
            ' merging into it.
            _SubEntries = New ListItemList
            ListItemValue = New Byte(ConnectedValueSize - 1) {}
            Array.Copy(Data, 20 + ListItemNameBuffer.Length, ListItemValue, 0, ConnectedValueSize)
            If SubObjectType IsNot Nothing Then
                ConnectedValue = SubObjectType.CreateInstance
                ' With a zero-length payload, the fresh instance is kept exactly as CreateInstance
                ' returned it.
                If ConnectedValueSize > 0 Then
                    ConnectedValue.Restore(ListItemValue)
                End If
            Else
                'Not supported this case
                ConnectedValue = Nothing
            End If
            If (SubEntrySize > 0) Then
                ' The sub-entry area holds a 4-byte length of the size table, then the table with
                ' one Int32 size per child, then the children's bytes back to back.
                Dim SubEntryDataCache(SubEntrySize - 1) As Byte
                Dim ByteCounter As Integer
                Array.Copy(Data, 20 + ListItemNameBuffer.Length + ConnectedValueSize, SubEntryDataCache, 0, SubEntryDataCache.Length)

                Dim CacheCheck As Integer = BitConverter.ToInt32(SubEntryDataCache, 0)
                CheckLength(CacheCheck, SubEntryDataCache.Length - 4)
                Dim SubEntrySizeCache(CacheCheck - 1) As Byte
                Array.Copy(SubEntryDataCache, 4, SubEntrySizeCache, 0, CacheCheck)
                Dim SubEntryCacheTemp As ListItem
                Dim SubEntryItemSize As Integer
                Dim EntryCounter As Integer
                ' The child count is the table length divided by 4, so an 8-byte table yields two
                ' children and any remainder bytes are ignored.
                For EntryCounter = 0 To SubEntrySizeCache.Length \ 4 - 1
                    SubEntryItemSize = BitConverter.ToInt32(SubEntrySizeCache, EntryCounter * 4)
                    ' Checks this child's size against the bytes still unread after the table and
                    ' the earlier children.
                    CheckLength(SubEntryItemSize, SubEntryDataCache.Length - ByteCounter - 4 - CacheCheck)
                    Dim SubEntryData(SubEntryItemSize - 1) As Byte
                    ' ByteCounter counts the child bytes already consumed, so this child's data
                    ' starts at 4 + table length + ByteCounter.
                    Array.Copy(SubEntryDataCache, ByteCounter + 4 + CacheCheck, SubEntryData, 0, SubEntryData.Length)
                    ByteCounter += SubEntryData.Length
                    SubEntryCacheTemp = New ListItem
                    SubEntryCacheTemp.Restore(SubEntryData, SubObjectType)
                    ' Original keys are not stored, so children come back keyed by position 0, 1,
                    ' 2 in stored order.
                    SubEntries.Add(EntryCounter, SubEntryCacheTemp)
                Next
            End If
        End Sub

        Public Function Save() As Byte() Implements Extensions.IRestorable.Save
            ' The header is 20 bytes. Bytes 0 to 3 stay zero when there are no children, and bytes
            ' 13 to 15 are always zero.
            Dim SaveBuffer(19) As Byte
            Dim ListItemValue() As Byte
            Dim ReturnValue() As Byte
            If (ConnectedValue IsNot Nothing) Then
                ListItemValue = ConnectedValue.Save
            Else
                ' A missing payload is written as size 0, which Restore then skips.
                ListItemValue = {}
            End If
            BitConverter.GetBytes(Index).CopyTo(SaveBuffer, 4)
            Dim ListItemNameBuffer() As Byte
            ListItemNameBuffer = System.Text.Encoding.Unicode.GetBytes(Text)
            BitConverter.GetBytes(ListItemNameBuffer.Length).CopyTo(SaveBuffer, 8)
            BitConverter.GetBytes(Checked).CopyTo(SaveBuffer, 12)
            BitConverter.GetBytes(ListItemValue.Length).CopyTo(SaveBuffer, 16)
            ' A Nothing child list and an empty one both produce a sub-entry size of 0 and no
            ' sub-entry area.
            If (Not SubEntries Is Nothing) AndAlso SubEntries.Count > 0 Then
                Dim SubEntryData As SortedList
                SubEntryData = New SortedList
                Dim SubEntryDatum As ListItem
                Dim SubEntryDataCounter As Integer
                Dim SubEntryDataValue() As Byte
                ' Holds one Int32 slot per child for that child's saved length.
                Dim SubEntryDataSaveCache(SubEntries.Count * 4 - 1) As Byte
                Dim EntryCounter As Integer
                For Each SubEntryDatum In SubEntries.Values
                    SubEntryDataValue = SubEntryDatum.Save
                    ' The blobs are keyed by the running counter, so the SortedList returns them
                    ' in the order this loop saved them.
                    SubEntryData.Add(EntryCounter, SubEntryDataValue)
                    BitConverter.GetBytes(SubEntryDataValue.Length).CopyTo(SubEntryDataSaveCache, EntryCounter * 4)
                    SubEntryDataCounter += SubEntryDataValue.Length
                    EntryCounter += 1
                Next
                ' The upper bound is table + 3 + data, which gives a length of 4 + table + data.
                ' For one child of 24 bytes that is 4 + 4 + 24 = 32.
                Dim SubEntrySaveBuffer(SubEntryDataSaveCache.Length + 3 + SubEntryDataCounter) As Byte
                BitConverter.GetBytes(SubEntryDataSaveCache.Length).CopyTo(SubEntrySaveBuffer, 0)
                SubEntryDataSaveCache.CopyTo(SubEntrySaveBuffer, 4)
                ' The counter is reset here and reused as the write offset into the child data
                ' region.
                SubEntryDataCounter = 0
                For Each SubEntryDataValue In SubEntryData.Values
                    SubEntryDataValue.CopyTo(SubEntrySaveBuffer, SubEntryDataSaveCache.Length + 4 + SubEntryDataCounter)
                    SubEntryDataCounter += SubEntryDataValue.Length
                Next
                Dim SaveCache(SaveBuffer.Length + ListItemNameBuffer.Length + ListItemValue.Length + SubEntrySaveBuffer.Length - 1) As Byte
                ' The sub-entry area size is only known after every child is saved, so it goes
                ' into the header last.
                BitConverter.GetBytes(SubEntrySaveBuffer.Length).CopyTo(SaveBuffer, 0)
                SaveBuffer.CopyTo(SaveCache, 0)
                ListItemNameBuffer.CopyTo(SaveCache, SaveBuffer.Length)
                ListItemValue.CopyTo(SaveCache, SaveBuffer.Length + ListItemNameBuffer.Length)
                SubEntrySaveBuffer.CopyTo(SaveCache, SaveBuffer.Length + ListItemNameBuffer.Length + ListItemValue.Length)
                Return SaveCache
            Else
                ' An item with no children, named "Ab" and without a payload, saves as 20 + 4 + 0
                ' = 24 bytes.
                Dim SaveCache(SaveBuffer.Length + ListItemNameBuffer.Length + ListItemValue.Length - 1) As Byte
                SaveBuffer.CopyTo(SaveCache, 0)
                ListItemNameBuffer.CopyTo(SaveCache, SaveBuffer.Length)
                ListItemValue.CopyTo(SaveCache, SaveBuffer.Length + ListItemNameBuffer.Length)
                Return SaveCache
            End If
        End Function
#End Region

        ''' <summary>
        ''' A length field read from the data must lie between 0 and the bytes still available,
        ''' inclusive.
        ''' </summary>
        Private Shared Sub CheckLength(ByVal Length As Integer, ByVal Available As Integer)
            If Length < 0 OrElse Length > Available Then
                Throw New ArgumentException("Length field exceeds the available data.", "Data")
            End If
        End Sub

        ''' <summary>
        ''' Returns a blank item, so a ListItem itself can serve as the prototype passed to Restore.
        ''' </summary>
        Public Function CreateInstance() As Extensions.IRestorable Implements Extensions.IRestorable.CreateInstance
            Return New ListItem

        End Function
    End Class
End Namespace
