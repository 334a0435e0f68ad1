' Stores a quiz question with its answers, and turns both into one byte array and back.
' Question.Save asks each Answer for its own bytes and packs them behind a header of lengths.
' Question.Restore reads that header, rebuilds the question text and hands each answer's slice to
' Answer.Restore. All text is UTF-16 through Encoding.Unicode. Restore keys the answers 1 to n in
' a SortedList, and Save writes them in that list's key order, so a round trip keeps their order.
Namespace CommLearning.Editor.Elements
    Friend Class Question
        Implements Extensions.IRestorable

        Private _Quest As String
        Public Property Quest() As String
            Get
                ' Filled with an empty string on first read, so Save's GetBytes never gets Nothing
                ' and an unset question saves as zero bytes.
                If _Quest Is Nothing Then _Quest = ""
                Return _Quest
            End Get
            Set(ByVal Value As String)
                _Quest = Value
            End Set
        End Property

        ''' <summary>
        ''' Reads the layout Save writes: count n at Offset, the question's byte length at Offset+4,
        ''' n answer byte lengths from Offset+8, then the question bytes and each answer's bytes
        ''' back to back. Offset lets the record sit inside a larger array.
        ''' </summary>
        Public Sub Restore(ByVal Data() As Byte, ByVal Offset As Integer)
            'Arrangement:    Integer - Length of Answer (items)
            '                Length - String
            '                [Repeat-until Length Items]
            '                IntOArray - Length of Answer (bytes)
            '                ByteArray - Data of Answer
            Dim Length As Integer = BitConverter.ToInt32(Data, Offset)
            Dim LengthSum As Integer
            Dim DataArray(Length - 1)() As Byte
            ' The text starts after the 8-byte head and the n four-byte lengths. LengthSum then
            ' tracks how far into that data block the next answer starts.
            Quest = System.Text.Encoding.Unicode.GetString(Data, Offset + 8 + (Length * 4), BitConverter.ToInt32(Data, Offset + 4))
            LengthSum += BitConverter.ToInt32(Data, Offset + 4)
            ' Cleared first, because SortedList.Add throws on a key that is already present.
            Me.Answers.Clear()
            For I As Integer = 1 To Length
                Dim tmp As New Answer
                ' Answer I's byte length is stored at Offset+4+4I, just after the question's
                ' length and the lengths of the answers before it.
                tmp.Restore(Data, Offset + 8 + (Length * 4) + LengthSum, BitConverter.ToInt32(Data, Offset + (I * 4) + 4))
                LengthSum += BitConverter.ToInt32(Data, Offset + (I * 4) + 4)
                Me.Answers.Add(I, tmp)
            Next I
        End Sub

        Public Sub Restore(ByVal Data() As Byte) Implements Extensions.IRestorable.Restore
            Restore(Data, 0)
        End Sub

        Public Function CreateInstance() As Extensions.IRestorable Implements Extensions.IRestorable.CreateInstance
            Return New Question()
        End Function

        ''' <summary>
        ''' Example: question "Hi" (4 bytes) with one answer "A" marked correct (3 bytes) gives
        ''' 8+4+4+3 = 19 bytes. These are count 1, length 4 and length 3, then the question bytes,
        ''' then the answer bytes.
        ''' </summary>
        Public Function Save() As Byte() Implements Extensions.IRestorable.Save
            'Arrangement:    Integer - Length of Answer (items)
            '                Length - String
            '                [Repeat-until Length Items]
            '                IntOArray - Length of Answer (bytes)
            '                ByteArray - Data of Answer
            Dim DataArray(Answers.Count)() As Byte
            DataArray(0) = System.Text.Encoding.Unicode.GetBytes(Quest)
            Dim Offset As Integer = DataArray(0).Length
            For I As Integer = 1 To Answers.Count
                DataArray(I) = DirectCast(Answers.GetByIndex(I - 1), Answer).Save
                Offset += DataArray(I).Length
            Next I
            ' VB array bounds are upper indices, so 7 plus the rest yields 8+4n+data elements.
            Dim NewData((7 + (4 * Answers.Count) + Offset)) As Byte
            Offset = 0
            BitConverter.GetBytes(Answers.Count).CopyTo(NewData, 0)
            ' Index 0 is the question, so its length lands at byte 4 and the answer lengths follow
            ' it.
            For I As Integer = 0 To Answers.Count
                BitConverter.GetBytes(DataArray(I).Length).CopyTo(NewData, 4 + (I * 4))
                DataArray(I).CopyTo(NewData, 8 + (4 * Answers.Count) + Offset)
                Offset += DataArray(I).Length
            Next I
            Return NewData
        End Function

        Private _Answers As SortedList
        Public Property Answers() As SortedList
            Get
                If _Answers Is Nothing Then _Answers = New SortedList
                Return _Answers
            End Get
            Set(ByVal Value As SortedList)
                _Answers = Value
            End Set
        End Property
    End Class

    Friend Class Answer
        Implements Extensions.IRestorable

        Private _Answer As String
        Public Property Answer() As String
            Get
                If _Answer Is Nothing Then _Answer = ""
                Return _Answer
            End Get
            Set(ByVal Value As String)
                _Answer = Value
            End Set
        End Property

        Private _IsCorrect As Boolean
        Public Property IsCorrect() As Boolean
            Get
                Return _IsCorrect
            End Get
            Set(ByVal Value As Boolean)
                _IsCorrect = Value
            End Set
        End Property

        ''' <summary>
        ''' Reads one answer from a slice of a larger array, as Question.Restore passes it in.
        ''' Length covers the flag byte plus the text.
        ''' </summary>
        Public Overloads Sub Restore(ByVal Data() As Byte, ByVal Offset As Integer, ByVal Length As Integer)
            'Arrangement:    Boolean (1 Byte) - Answer is Correct
            '                String - Rest of data
            Answer = System.Text.Encoding.Unicode.GetString(Data, Offset + 1, Length - 1)
            ' Any non-zero flag byte reads as True.
            IsCorrect = BitConverter.ToBoolean(Data, Offset)
        End Sub

        Public Overloads Sub Restore(ByVal Data() As Byte) Implements Extensions.IRestorable.Restore
            'Arrangement:    Boolean (1 Byte) - Answer is Correct
            '                String - Rest of data
            Answer = System.Text.Encoding.Unicode.GetString(Data, 1, Data.Length - 1)
            IsCorrect = BitConverter.ToBoolean(Data, 0)
        End Sub

        Public Function CreateInstance() As Extensions.IRestorable Implements Extensions.IRestorable.CreateInstance
            Return New Answer()
        End Function

        Public Function Save() As Byte() Implements Extensions.IRestorable.Save
            'Arrangement:    Boolean (1 Byte) - Answer is Correct
            '                String - Rest of data
            Dim Data(System.Text.Encoding.Unicode.GetByteCount(Answer)) As Byte
            System.Text.Encoding.Unicode.GetBytes(Answer).CopyTo(Data, 1)
            BitConverter.GetBytes(IsCorrect).CopyTo(Data, 0)
            Return Data
        End Function
    End Class

End Namespace
