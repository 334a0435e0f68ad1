' Holds the settings of one fraction lesson and stores them in a fixed 24-byte record. Save and
' Restore must agree on the offsets: bytes 0 to 3 hold the lesson-type flags as Int32, bytes 4 to
' 19 hold the four fraction parts, byte 20 is RandomizeFractions, 21 is Difficulty, 22 is
' JumpToNextLessonAfterFirstTask and 23 is IncludeInToStats. CreateInstance supplies a blank
' object that Restore can then fill through the IRestorable interface.
Imports SolbeLio.CommTeaching.Extensions

Namespace CommLearning.Editor.Elements.GUI

    Public Class LessonInfo
        Implements IRestorable


        Public Property PossibleLessonTypes() As FracTask.FracTaskConstants

        Public Property FirstFractionNumerator() As Integer

        Public Property FirstFractionDenominator() As Integer

        Public Property SecondFractionNumerator() As Integer

        Public Property SecondFractionDenominator() As Integer

        ''' <summary>
        ''' Public backing field; writing it or the RandomizeFractions property has the same effect.
        ''' The same holds for the two other underscore fields.
        ''' </summary>
        Public _RandomizeFractions As Boolean

        Public Property RandomizeFractions() As Boolean
            Get
                Return _RandomizeFractions
            End Get
            Set(ByVal Value As Boolean)
                _RandomizeFractions = Value
            End Set
        End Property

        Public Property Difficulty() As Byte

        Public _JumpToNextLessonAfterFirstTask As Boolean

        Public Property JumpToNextLessonAfterFirstTask() As Boolean
            Get
                Return _JumpToNextLessonAfterFirstTask
            End Get
            Set(ByVal Value As Boolean)
                _JumpToNextLessonAfterFirstTask = Value
            End Set
        End Property

        Public _IncludeInToStats As Boolean

        Public Property IncludeInToStats() As Boolean
            Get
                Return _IncludeInToStats
            End Get
            Set(ByVal Value As Boolean)
                _IncludeInToStats = Value
            End Set
        End Property

        Public Function Save() As Byte() Implements IRestorable.Save

            ' RetVal(23) declares indexes 0 to 23, the 24 bytes of the record.
            Dim RetVal(23) As Byte

            Array.Copy(BitConverter.GetBytes(CType(PossibleLessonTypes, Int32)), 0, RetVal, 0, 4)

            Array.Copy(BitConverter.GetBytes(FirstFractionNumerator), 0, RetVal, 4, 4)
            Array.Copy(BitConverter.GetBytes(FirstFractionDenominator), 0, RetVal, 8, 4)

            Array.Copy(BitConverter.GetBytes(SecondFractionNumerator), 0, RetVal, 12, 4)
            Array.Copy(BitConverter.GetBytes(SecondFractionDenominator), 0, RetVal, 16, 4)

            ' BitConverter turns a Boolean into a single byte, so copying one byte keeps the whole
            ' value.
            Array.Copy(BitConverter.GetBytes(RandomizeFractions), 0, RetVal, 20, 1)

            RetVal(21) = Difficulty

            Array.Copy(BitConverter.GetBytes(JumpToNextLessonAfterFirstTask), 0, RetVal, 22, 1)
            Array.Copy(BitConverter.GetBytes(IncludeInToStats), 0, RetVal, 23, 1)

            Return RetVal
        End Function

        ''' <summary>
        ''' The array must hold at least 24 bytes, otherwise BitConverter or the index at 21 throws.
        ''' Any nonzero byte at 20, 22 or 23 reads back as True.
        ''' </summary>
        Public Sub Restore(ByVal T() As Byte) Implements IRestorable.Restore

            PossibleLessonTypes = CType(BitConverter.ToInt32(T, 0), FracTask.FracTaskConstants)

            FirstFractionNumerator = BitConverter.ToInt32(T, 4)
            FirstFractionDenominator = BitConverter.ToInt32(T, 8)

            SecondFractionNumerator = BitConverter.ToInt32(T, 12)
            SecondFractionDenominator = BitConverter.ToInt32(T, 16)

            RandomizeFractions = BitConverter.ToBoolean(T, 20)

            Difficulty = T(21)

            JumpToNextLessonAfterFirstTask = BitConverter.ToBoolean(T, 22)
            IncludeInToStats = BitConverter.ToBoolean(T, 23)
        End Sub

        Public Function CreateInstance() As IRestorable Implements IRestorable.CreateInstance

            Return New LessonInfo()

        End Function

    End Class


End Namespace
