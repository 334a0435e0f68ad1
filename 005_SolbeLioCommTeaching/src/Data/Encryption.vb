Imports System.Security.Cryptography
Imports System.Text

Namespace Data

Public Class Encryption
    ' This calls can be used to encrypt and decrypt data

    ' Properties that are used when Static calls are used
    Private Shared ReadOnly Property StandardPassword() As String
        Get
            Return "<STANDARD_PASSWORD>"
        End Get
    End Property

    Private Shared ReadOnly Property StandardIV() As String
        Get
            Return "<STANDARD_IV>"
        End Get
    End Property


    ' STATIC calls of the most commonly used functions
    Public Shared Function EncypherStringToBytes(ByVal UnicodeInPut As String) As Byte()
        Return EncypherBytes(System.Text.Encoding.Unicode.GetBytes(UnicodeInPut), StandardPassword, StandardIV)
    End Function

    Public Shared Function EncypherStringToBytes(ByVal UnicodeInPut As String, ByVal Passw As String, ByVal IV As String) As Byte()
        Return EncypherBytes(System.Text.Encoding.Unicode.GetBytes(UnicodeInPut), Passw, IV)
    End Function

    Public Shared Function EncypherString(ByVal UnicodeInPut As String) As String
        Return System.Text.Encoding.Unicode.GetString(EncypherBytes(System.Text.Encoding.Unicode.GetBytes(UnicodeInPut), StandardPassword, StandardIV))
    End Function

    Public Shared Function EncypherString(ByVal UnicodeInPut As String, ByVal Passw As String, ByVal IV As String) As String
        Return System.Text.Encoding.Unicode.GetString(EncypherBytes(System.Text.Encoding.Unicode.GetBytes(UnicodeInPut), Passw, IV))
    End Function

    Public Shared Function EncypherBytes(ByVal Input() As Byte) As Byte()
        Return EncypherBytes(Input, StandardPassword, StandardIV)
    End Function

    Public Shared Function EncypherBytes(ByVal Input() As Byte, ByVal Passw As String, ByVal IV As String) As Byte()
        Dim hashIV As Byte()
        Dim hashPassw As Byte()
        Using HashEngine As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
            hashIV = HashEngine.ComputeHash(System.Text.Encoding.ASCII.GetBytes(IV))
            hashPassw = HashEngine.ComputeHash(System.Text.Encoding.ASCII.GetBytes(Passw))
        End Using

        Using EncryptionEngine As System.Security.Cryptography.Rijndael = System.Security.Cryptography.Rijndael.Create()

            Using TransformationObject As System.Security.Cryptography.ICryptoTransform = EncryptionEngine.CreateEncryptor(hashPassw, hashIV)

                EncypherBytes = TransformationObject.TransformFinalBlock(Input, 0, Input.Length)
            End Using
        End Using
    End Function

    Public Shared Function DecypherString(ByVal UnicodeOutPut As String) As String
        Return System.Text.Encoding.Unicode.GetString(DecypherBytes(System.Text.Encoding.Unicode.GetBytes(UnicodeOutPut), StandardPassword, StandardIV))
    End Function

    Public Shared Function DecypherString(ByVal UnicodeOutPut As String, ByVal Passw As String, ByVal IV As String) As String
        Return System.Text.Encoding.Unicode.GetString(DecypherBytes(System.Text.Encoding.Unicode.GetBytes(UnicodeOutPut), Passw, IV))
    End Function

    Public Shared Function DecypherBytesToString(ByVal Bytes() As Byte) As String
        Return System.Text.Encoding.Unicode.GetString(DecypherBytes(Bytes, StandardPassword, StandardIV))
    End Function

    Public Shared Function DecypherBytesToString(ByVal Bytes() As Byte, ByVal Passw As String, ByVal IV As String) As String
        Return System.Text.Encoding.Unicode.GetString(DecypherBytes(Bytes, Passw, IV))
    End Function

    Public Shared Function DecypherBytes(ByVal OutPut() As Byte) As Byte()
        Return DecypherBytes(OutPut, StandardPassword, StandardIV)
    End Function

    Public Shared Function DecypherBytes(ByVal OutPut() As Byte, ByVal Passw As String, ByVal IV As String) As Byte()
        Dim hashIV As Byte()
        Dim hashPassw As Byte()
        Using HashEngine As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
            hashIV = HashEngine.ComputeHash(System.Text.Encoding.ASCII.GetBytes(IV))
            hashPassw = HashEngine.ComputeHash(System.Text.Encoding.ASCII.GetBytes(Passw))
        End Using

        Using EncryptionEngine As System.Security.Cryptography.Rijndael = System.Security.Cryptography.Rijndael.Create()

            Using TransformationObject As System.Security.Cryptography.ICryptoTransform = EncryptionEngine.CreateDecryptor(hashPassw, hashIV)

                DecypherBytes = TransformationObject.TransformFinalBlock(OutPut, 0, OutPut.Length)
            End Using
        End Using
    End Function

End Class

End Namespace
