Namespace Extensions
    ''' <summary>
    ''' MD5 digests as 32 lower-case hexadecimal characters.
    ''' </summary>
    Public Class MD5Hasher
        Public Shared Function Hash(ByVal Data() As Byte) As String
            Using Md5 As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
                Return ToHex(Md5.ComputeHash(Data))
            End Using
        End Function

        ''' <summary>
        ''' Hashes the content of the file at FileName.
        ''' </summary>
        Public Shared Function Hash(ByVal FileName As String) As String
            Using Md5 As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create(), Stream As New System.IO.FileStream(FileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                Return ToHex(Md5.ComputeHash(Stream))
            End Using
        End Function

        Private Shared Function ToHex(ByVal Digest() As Byte) As String
            Dim Result As New System.Text.StringBuilder(32)
            For Each B As Byte In Digest
                Result.Append(B.ToString("x2"))
            Next
            Return Result.ToString
        End Function
    End Class
End Namespace
