' Holds one immutable placement record: two integer coordinates, a word, its clue and a Horizontal
' flag. The constructor sets all five values, and the read-only properties then return them
' unchanged.
Namespace CommLearning.Editor.Elements.GUI

    Public Class CluePosition

#Region " private members "

        Private _X As Integer
        Private _Y As Integer
        Private _Word As String
        Private _Clue As String
        Private _Horizontal As Boolean

#End Region

#Region " public properties "

        Public ReadOnly Property X() As Integer
            Get
                Return Me._X
            End Get
        End Property

        Public ReadOnly Property Y() As Integer
            Get
                Return Me._Y
            End Get
        End Property

        Public ReadOnly Property Word() As String
            Get
                Return Me._Word
            End Get
        End Property

        Public ReadOnly Property Clue() As String
            Get
                Return Me._Clue
            End Get
        End Property

        Public ReadOnly Property Horizontal() As Boolean
            Get
                Return Me._Horizontal
            End Get
        End Property

#End Region

#Region " constructor "

        ''' <summary>
        ''' Clue comes before Word here, the reverse of the field and property order, so positional
        ''' callers must keep that order. No argument is checked, so Nothing strings are stored as
        ''' given.
        ''' </summary>
        Public Sub New(ByVal X As Integer, ByVal Y As Integer, ByVal Clue As String, ByVal Word As String, ByVal Horizontal As Boolean)
            Me._X = X
            Me._Y = Y
            Me._Clue = Clue
            Me._Horizontal = Horizontal
            Me._Word = Word
        End Sub

#End Region

    End Class

End Namespace
