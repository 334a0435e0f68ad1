Imports System.Net
Imports SolbeLio.CommTeaching.Data

Namespace Engine.Networking
    ''' <summary>
    ''' The body of one engine frame: a WinsockDataType flag byte, then the data. Compressed data is
    ''' its original length (Int32) and the zlib stream; encrypted data is the Rijndael cipher (005
    ''' Encryption, keyed by the certificate, "" without one) of its own length (Int32) and the data.
    ''' A frame sent with a certificate is always encrypted and carries IsCertified; a receiver keeps
    ''' that flag only when the frame decrypts under its own certificate.
    ''' </summary>
    Friend NotInheritable Class WinsockFrame

        Friend Const Transforms As WinsockDataType = WinsockDataType.IsCompressed Or WinsockDataType.IsEncrypted Or WinsockDataType.IsCertified

        Private Sub New()
        End Sub

        Friend Shared Function Pack(ByVal Data As Byte(), ByVal DataType As WinsockDataType, ByVal Compress As Boolean, ByVal Encrypt As Boolean, ByVal Certificate As String) As Byte()
            Dim Flags As WinsockDataType = DataType And Not Transforms
            If Compress Then
                Dim Zipped As Byte() = Data
                Compression.CompressByteArray(Zipped, 3)
                Data = Join(BitConverter.GetBytes(Data.Length), Zipped)
                Flags = Flags Or WinsockDataType.IsCompressed
            End If
            If Certificate <> "" Then Flags = Flags Or WinsockDataType.IsCertified
            If Encrypt OrElse Certificate <> "" Then
                Data = Encryption.EncypherBytes(Join(BitConverter.GetBytes(Data.Length), Data), Certificate & "", Certificate & "")
                Flags = Flags Or WinsockDataType.IsEncrypted
            End If
            Return Join(New Byte() {Flags}, Data)
        End Function

        ''' <summary>Returns the data, or Nothing with ErrorCode set when the frame cannot be read.</summary>
        Friend Shared Function Unpack(ByVal Frame As Byte(), ByVal Certificate As String, ByRef Flags As WinsockDataType, ByRef ErrorCode As WinsockErrorCodeConstants) As Byte()
            ErrorCode = WinsockErrorCodeConstants.InternalError
            Try
                Flags = CType(Frame(0), WinsockDataType)
                Dim Data As Byte() = Skip(Frame, 1)
                If (Flags And WinsockDataType.IsEncrypted) = 0 Then
                    Flags = Flags And Not WinsockDataType.IsCertified
                Else
                    Dim Key As String = ""
                    If (Flags And WinsockDataType.IsCertified) <> 0 Then
                        Key = Certificate & ""
                        If Key = "" Then ErrorCode = WinsockErrorCodeConstants.cmNoSecureKey : Return Nothing
                    End If
                    ErrorCode = WinsockErrorCodeConstants.erSecurity
                    Data = Encryption.DecypherBytes(Data, Key, Key)
                    If BitConverter.ToInt32(Data, 0) <> Data.Length - 4 Then Return Nothing
                    Data = Skip(Data, 4)
                    ErrorCode = WinsockErrorCodeConstants.InternalError
                End If
                If (Flags And WinsockDataType.IsCompressed) <> 0 Then
                    Dim Size As Integer = BitConverter.ToInt32(Data, 0)
                    Data = Skip(Data, 4)
                    If Compression.DecompressByteArray(Data, Size) <> 0 Then Return Nothing
                End If
                Return Data
            Catch
                Return Nothing
            End Try
        End Function

        Friend Shared Function IsMulticast(ByVal Address As IPAddress) As Boolean
            Dim First As Byte = Address.GetAddressBytes()(0)
            Return First >= 224 AndAlso First <= 239
        End Function

        Friend Shared Function Join(ByVal A As Byte(), ByVal B As Byte()) As Byte()
            Dim Result(A.Length + B.Length - 1) As Byte
            A.CopyTo(Result, 0)
            B.CopyTo(Result, A.Length)
            Return Result
        End Function

        Private Shared Function Skip(ByVal Data As Byte(), ByVal Count As Integer) As Byte()
            Dim Result(Data.Length - Count - 1) As Byte
            Array.Copy(Data, Count, Result, 0, Result.Length)
            Return Result
        End Function

    End Class
End Namespace
