Namespace PermissionManagement
    Friend NotInheritable Class StringFunction
        ''' <summary>
        ''' The text inside the Occurrence-th (from 0) pair of brackets found from StartIndex on, with
        ''' brackets nested inside it kept: ("a{b{c}}{d}", "{", "}", 0, 0) gives "b{c}". "" when there
        ''' is no such pair.
        ''' </summary>
        Public Shared Function GetStringInsideBrackets(ByVal Text As String, ByVal OpenBracket As String, ByVal CloseBracket As String, ByVal StartIndex As Integer, ByVal Occurrence As Integer) As String
            Dim Depth As Integer, Start As Integer
            Dim i As Integer = StartIndex
            While i < Text.Length
                If String.CompareOrdinal(Text, i, OpenBracket, 0, OpenBracket.Length) = 0 Then
                    If Depth = 0 Then Start = i + OpenBracket.Length
                    Depth += 1
                    i += OpenBracket.Length
                ElseIf Depth > 0 AndAlso String.CompareOrdinal(Text, i, CloseBracket, 0, CloseBracket.Length) = 0 Then
                    Depth -= 1
                    If Depth = 0 Then
                        If Occurrence = 0 Then Return Text.Substring(Start, i - Start)
                        Occurrence -= 1
                    End If
                    i += CloseBracket.Length
                Else
                    i += 1
                End If
            End While
            Return ""
        End Function
    End Class
End Namespace
