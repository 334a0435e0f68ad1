' Base class for proxy authentication methods that exchange messages over a socket already
' connected to the proxy. A subclass starts its exchange in StartAuthentication and reports the
' outcome through the callback it receives. Buffer is one fixed receive area that is reused.
' AddBytes appends each chunk read into it to the growing Bytes array.
Imports SolbeLio.CommTeaching.Plugins
Imports System
Imports System.Net.Sockets

Namespace Global.SolbeLio.CommTeaching.Proxy
    ''' <summary>
    ''' Basisklasse für Authentifizierungsmethoden die in der Lage sind beim
    ''' Verbindungsaufbau zu eine Proxyserver entsprechende Nachrichten auszutauschen.
    ''' </summary>
    Friend MustInherit Class AuthBase

        Private m_Connection As Socket
        ''' <summary>
        ''' 1024 bytes, allocated once; Buffer hands out this same array, so each read overwrites
        ''' the previous contents.
        ''' </summary>
        Private ReadOnly m_Buffer(1023) As Byte
        Private m_Bytes As Byte()

        Protected Callback As AuthenticationCompleteDelegate


        MustOverride Sub StartAuthentication(ByVal Connection As Socket, ByVal Callback As AuthenticationCompleteDelegate)


        ''' <summary>Die beim Proxy geöffnete Verbindung</summary>
        Protected Property Connection() As Socket
            Get
                Return m_Connection
            End Get
            Set(ByVal value As Socket)
                ' Nothing is rejected, so a stored connection, once set, is never reset to
                ' Nothing.
                If value Is Nothing Then
                    Throw New ArgumentNullException
                Else
                    m_Connection = value
                End If
            End Set
        End Property

        Protected ReadOnly Property Buffer() As Byte()
            Get
                Return m_Buffer
            End Get
        End Property

        ''' <summary>Die empfangenen Bytes</summary>
        Protected Property Bytes() As Byte()
            Get
                Return m_Bytes
            End Get
            Set(ByVal value As Byte())
                m_Bytes = value
            End Set
        End Property


        ''' <summary>
        ''' Calls with a non-positive count, no array or a count larger than the array are ignored
        ''' without error. Example: with 3 stored bytes and Cnt 5, a new 8-byte array receives the
        ''' old 3 bytes, then NewBytes(0..4) at positions 3 to 7.
        ''' </summary>
        Protected Sub AddBytes(ByVal NewBytes As Byte(), ByVal Cnt As Integer)
            If Cnt <= 0 Then Exit Sub
            If NewBytes Is Nothing Then Exit Sub
            If Not Cnt <= NewBytes.Length Then Exit Sub

            If Me.Bytes Is Nothing Then
                Me.Bytes = New Byte(Cnt - 1) {}
            Else
                Dim OldBuff As Byte() = Me.Bytes
                Me.Bytes = New Byte(OldBuff.Length + Cnt - 1) {}
                Array.Copy(OldBuff, Me.Bytes, OldBuff.Length)
            End If
            Array.Copy(NewBytes, 0, Me.Bytes, Me.Bytes.Length - Cnt, Cnt)

        End Sub


    End Class


End Namespace
