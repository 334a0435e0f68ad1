' Holds the statistics of a questionnaire form and packs them into byte arrays and back through
' IRestorable. FormStats owns a list of QuestStatItem, and each question owns a list of
' QuestSolution. Each level stores its children as a 4-byte length followed by the child's own
' Save bytes, so Restore on one level hands each slice to the child's Restore. Save and Restore
' must keep the same field order and offsets on each level.
Imports System.IO
Imports SolbeLio.CommTeaching.Extensions

Namespace CommLearning.Editor.Elements

    Public Class QuestSolution
        Implements IRestorable

        Public Property [IsCorrect]() As Boolean
            Get
                Return _IsCorrect
            End Get
            Set(ByVal Value As Boolean)
                _IsCorrect = Value
            End Set
        End Property
        Private _IsCorrect As Boolean

        Public Property Number() As Integer
            Get
                Return _Number
            End Get
            Set(ByVal Value As Integer)
                _Number = Value
            End Set
        End Property
        Private _Number As Integer
        Public Property AnswerCount() As Integer
            Get
                Return _AnswerCount
            End Get
            Set(ByVal Value As Integer)
                _AnswerCount = Value
            End Set
        End Property
        Private _AnswerCount As Integer

        Public Property Text() As String
            Get
                Return _Text
            End Get
            Set(ByVal Value As String)
                ' Null, empty or a single space become "_", so any assigned text is saved with a
                ' nonzero length.
                If Value Is Nothing OrElse Value = "" OrElse Value = " " Then Value = "_"
                _Text = Value
            End Set
        End Property
        Private _Text As String

        Public Function CreateInstance() As IRestorable Implements IRestorable.CreateInstance
            Return New QuestSolution
        End Function
        Public Sub Restore(ByVal Data() As Byte) Implements IRestorable.Restore
            ' The layout is fixed: byte 0 holds IsCorrect, bytes 1–4 AnswerCount, bytes 5–8 Number
            ' and bytes 9–12 the text byte count, with the UTF-16 text from byte 13.
            IsCorrect = BitConverter.ToBoolean(Data, 0)
            AnswerCount = BitConverter.ToInt32(Data, 1)
            Number = BitConverter.ToInt32(Data, 5)
            Text = System.Text.Encoding.Unicode.GetString(Data, 13, BitConverter.ToInt32(Data, 9))
        End Sub
        Public Function Save() As Byte() Implements IRestorable.Save
            ' The size is 13 header bytes, plus two bytes per character, plus one. For Text "ab"
            ' that is 18 bytes with a count field of 4; the last byte stays zero and Restore does
            ' not read it.
            Dim Data(13 + Text.Length * 2 + 1 - 1) As Byte
            BitConverter.GetBytes(IsCorrect).CopyTo(Data, 0)
            BitConverter.GetBytes(AnswerCount).CopyTo(Data, 1)
            BitConverter.GetBytes(Number).CopyTo(Data, 5)
            BitConverter.GetBytes(Text.Length * 2).CopyTo(Data, 9)
            System.Text.Encoding.Unicode.GetBytes(Text).CopyTo(Data, 13)
            Return Data
        End Function

    End Class

    Public Class QuestStatItem
        Implements IRestorable

        Public Enum QuestTypeConstants As Byte
            Radio = 0
            Check = 1
            Text = 2
        End Enum

        Public Property Question() As String
            Get
                Return _Question
            End Get
            Set(ByVal Value As String)
                If Value Is Nothing OrElse Value = "" OrElse Value = " " Then Value = "_"
                _Question = Value
            End Set
        End Property
        Private _Question As String

        Public Property QuestType() As QuestTypeConstants
            Get
                Return _QuestType
            End Get
            Set(ByVal Value As QuestTypeConstants)
                _QuestType = Value
            End Set
        End Property
        Private _QuestType As QuestTypeConstants

        ''' <summary>
        ''' The list is created on first read, so callers and Restore can add to it without a null
        ''' check.
        ''' </summary>
        Public Property Solutions() As ArrayList
            Get
                If _Solutions Is Nothing Then _Solutions = New ArrayList
                Return _Solutions
            End Get
            Set(ByVal Value As ArrayList)
                _Solutions = Value
            End Set
        End Property
        Private _Solutions As ArrayList

        Public Function CreateInstance() As IRestorable Implements IRestorable.CreateInstance
            Return New QuestStatItem
        End Function
        ''' <summary>
        ''' Byte 0 holds the question type and bytes 1–4 the question's byte count, followed by the
        ''' UTF-16 question and then solution records up to the end of the array.
        ''' </summary>
        Public Sub Restore(ByVal Data() As Byte) Implements IRestorable.Restore
            'Daten entpacken
            QuestType = Data(0)
            'Länge des Fragen-Textes
            Dim Length As Integer = BitConverter.ToInt32(Data, 1)
            Question = System.Text.Encoding.Unicode.GetString(Data, 5, Length)
            'Index
            Dim i As Integer = 5 + Length
            ' Each record is a 4-byte length followed by that many bytes. A 6-byte question puts
            ' the first record at 11, and an 18-byte solution then moves i to 11 + 4 + 18 = 33.
            ' Solutions are appended to the existing list rather than replacing it.
            While i < Data.Length
                Dim Sol As New QuestSolution
                Dim TempData(BitConverter.ToInt32(Data, i) - 1) As Byte
                Array.Copy(Data, i + 4, TempData, 0, TempData.Length)
                Sol.Restore(TempData)
                Solutions.Add(Sol)
                i += TempData.Length + 4
            End While
        End Sub
        Public Function Save() As Byte() Implements IRestorable.Save
            Dim MS As New MemoryStream
            MS.Position = 0
            MS.SetLength(0)
            ' The length is written as Question.Length * 2 to match the UTF-16 byte count that
            ' Restore reads back.
            MS.Write(New Byte() {QuestType}, 0, 1)
            MS.Write(BitConverter.GetBytes(Question.Length * 2), 0, 4)
            MS.Write(System.Text.Encoding.Unicode.GetBytes(Question), 0, Question.Length * 2)
            For Each o As QuestSolution In Solutions
                Dim b() As Byte = o.Save
                MS.Write(BitConverter.GetBytes(b.Length), 0, 4)
                MS.Write(b, 0, b.Length)
            Next
            Return MS.ToArray
        End Function

    End Class

    Public Class FormStats
        Implements IRestorable

        Public Property Elements() As ArrayList
            Get
                If _Elements Is Nothing Then _Elements = New ArrayList
                Return _Elements
            End Get
            Set(ByVal Value As ArrayList)
                _Elements = Value
            End Set
        End Property
        Private _Elements As ArrayList

        Public Function CreateInstance() As IRestorable Implements IRestorable.CreateInstance
            Return New FormStats
        End Function
        ''' <summary>
        ''' The data has no header, only [4-byte length][item bytes] repeated. An empty array yields
        ''' no items, and restored items are added to whatever Elements already holds.
        ''' </summary>
        Public Sub Restore(ByVal Data() As Byte) Implements IRestorable.Restore
            Dim i As Integer
            While i < Data.Length
                Dim Length As Integer = BitConverter.ToInt32(Data, i)
                Dim tData(Length - 1) As Byte
                Array.Copy(Data, i + 4, tData, 0, tData.Length)
                Dim Elem As New QuestStatItem
                Elem.Restore(tData)
                Elements.Add(Elem)
                i = i + Length + 4
            End While
        End Sub
        Public Function Save() As Byte() Implements IRestorable.Save
            Dim MS As New MemoryStream
            MS.SetLength(0)
            MS.Position = 0
            ' For Each casts every entry of the untyped list to QuestStatItem and throws
            ' InvalidCastException on any other type.
            For Each o As QuestStatItem In Elements
                Dim b() As Byte = o.Save
                MS.Write(BitConverter.GetBytes(b.Length), 0, 4)
                MS.Write(b, 0, b.Length)
            Next
            Return MS.ToArray
        End Function

    End Class

End Namespace
