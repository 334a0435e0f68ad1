' Plain record with public fields and no logic: a jagged Char matrix, its two counts, and word and
' clue string collections.
Namespace CommLearning.Editor.Elements.GUI

    Friend Class CrosswordData
        Public IsntReady As Boolean
        Public xCount As Integer
        Public yCount As Integer
        Public Words As Specialized.StringCollection
        Public Clues As Specialized.StringCollection
        Public ExitNext As Boolean
        Public HTML As String
        Public Matrix()() As Char
    End Class

End Namespace
