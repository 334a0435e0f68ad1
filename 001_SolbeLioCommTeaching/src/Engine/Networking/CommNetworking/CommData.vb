' Carries an opaque byte payload through the CommTeach sendable contract, so binary blocks travel
' alongside text commands and messages. Callers build it with a constructor or a shared factory,
' which fill only the destination, the buffer and optionally the extra info and the compress or
' encrypt flags. The socket layer reads the rest when it frames a packet. On send, GetBytes hands
' the buffer unchanged to CommSocket's packet builder, and the data code marks the packet as
' binary. The receiver therefore copies the payload straight back into Buffer without text
' decoding. The remaining properties are plain backing-field storage for routing, timing and
' identity metadata.
Imports SolbeLio.CommTeaching.Engine.CommGlobal
Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking

Namespace Engine.Networking.CommNetworking

    Public Class CommData
        Implements CommTeachingSendableType

        ''' <summary>
        ''' Holds the actual binary data.
        ''' </summary>
        Public Property Buffer() As Byte()
            Get
                Return m_Buffer
            End Get
            Set(ByVal Value As Byte())
                m_Buffer = Value
            End Set
        End Property
        ''' <summary>
        ''' Nothing until assigned, and both ToString and the sending code read it. A CommData that
        ''' is sent or printed before Buffer is set fails as soon as the array's length or contents
        ''' are read.
        ''' </summary>
        Private m_Buffer As Byte()

        ''' <summary>
        ''' Gives the version of CommTeach which was used when the command was created.
        ''' </summary>
        Private m_RemoteVersion As String

        ''' <summary>
        ''' Filled by CommSocket on arrival from the version text in the packet header. The sending
        ''' side writes its own version constant rather than this value.
        ''' </summary>
        Public Property RemoteVersion() As String Implements CommTeachingSendableType.RemoteVersion
            Get
                Return m_RemoteVersion
            End Get
            Set(ByVal Value As String)
                m_RemoteVersion = Value
            End Set
        End Property

        Public Overloads Shared Function GetStandardPort() As Integer
            Return 1
        End Function

        Public ReadOnly Property StandardPort() As Integer Implements CommTeachingSendableType.StandardPort
            Get
                Return 1
            End Get
        End Property

        ''' <summary>
        ''' CommSocket matches incoming data codes against this shared value, while the sender
        ''' writes the instance DataCode. Both must return the same text, or received binary packets
        ''' fall to Case Else and are dropped.
        ''' </summary>
        Public Overloads Shared Function GetDataCode() As String
            Return "BinData"
        End Function

        Public ReadOnly Property DataCode() As String Implements CommTeachingSendableType.DataCode
            Get
                Return "BinData"
            End Get
        End Property

        ''' <summary>
        ''' Sets only destination, buffer and extra info. The flags stay False, and dates, endpoints
        ''' and the GUID stay at their defaults until the caller or the socket layer assigns them.
        ''' </summary>
        Public Shared Function FromData(ByVal DestinationPlugin As String, ByVal Buffer As Byte(), ByVal ExtraInfo As String) As CommData
            Dim ret As New CommData
            ret.DestinationPlugin = DestinationPlugin
            ret.Buffer = Buffer
            ret.ExtraInfo = ExtraInfo
            Return ret
        End Function

        ''' <summary>
        ''' Leaves ExtraInfo as Nothing. SendSomethingInternal replaces that with an empty string
        ''' before measuring the header.
        ''' </summary>
        Public Shared Function FromData(ByVal DestinationPlugin As String, ByVal Buffer As Byte()) As CommData
            Dim ret As New CommData
            ret.DestinationPlugin = DestinationPlugin
            ret.Buffer = Buffer
            Return ret
        End Function

        ''' <summary>
        ''' Used by CommSocket when rebuilding a received packet, which then assigns every metadata
        ''' property and the buffer itself.
        ''' </summary>
        Public Sub New()

        End Sub

        Public Sub New(ByVal DestinationPlugin As String, ByVal Buffer As Byte(), ByVal ExtraInfo As String)
            Me.DestinationPlugin = DestinationPlugin
            Me.Buffer = Buffer
            Me.ExtraInfo = ExtraInfo
        End Sub

        ''' <summary>
        ''' Setting Compress (or Encrypted in the next overload) to True makes SendSomethingInternal
        ''' copy the buffer behind the header in one array and pass the flags to SendData. With both
        ''' False, the header and the buffer go out as two separate arrays.
        ''' </summary>
        Public Sub New(ByVal DestinationPlugin As String, ByVal Buffer As Byte(), ByVal ExtraInfo As String, ByVal Compress As Boolean)
            Me.DestinationPlugin = DestinationPlugin
            Me.Buffer = Buffer
            Me.Compress = Compress
            Me.ExtraInfo = ExtraInfo
        End Sub

        Public Sub New(ByVal DestinationPlugin As String, ByVal Buffer As Byte(), ByVal ExtraInfo As String, _
        ByVal Compress As Boolean, ByVal Encrypt As Boolean)
            Me.DestinationPlugin = DestinationPlugin
            Me.Buffer = Buffer
            Me.Compress = Compress
            Me.Encrypted = Encrypt
            Me.ExtraInfo = ExtraInfo
        End Sub

        Public Sub New(ByVal DestinationPlugin As String, ByVal Buffer As Byte())
            Me.DestinationPlugin = DestinationPlugin
            Me.Buffer = Buffer
        End Sub

        ''' <summary>
        ''' Same result as FromData, with the buffer argument first.
        ''' </summary>
        Public Shared Function FromByteArray(ByVal Buffer As Byte(), ByVal DestinationPlugin As String, ByVal ExtraInfo As String) As CommData
            Dim ret As CommData = CommData.FromData(DestinationPlugin, Buffer, ExtraInfo)
            Return ret
        End Function

        ''' <summary>
        ''' Setting Encrypted after building routes the send through the packed-array branch with
        ''' the encrypt flag passed to the socket.
        ''' </summary>
        Public Shared Function FromSecureByteArray(ByVal Buffer As Byte(), ByVal DestinationPlugin As String, ByVal ExtraInfo As String) As CommData
            Dim ret As CommData = CommData.FromData(DestinationPlugin, Buffer, ExtraInfo)
            ret.Encrypted = True
            Return ret
        End Function

        ''' <summary>
        ''' Returns the stored array itself, not a copy. SendSomethingInternal writes its length
        ''' into the contents block and, when compressing or encrypting, copies its bytes behind the
        ''' header.
        ''' </summary>
        Public Function GetBytes() As Byte() Implements CommTeachingSendableType.GetBytes
            Return Me.Buffer
        End Function

        ''' <summary>
        ''' Shadows rather than overrides Object.ToString, so a call through an Object-typed
        ''' reference gets the default text. MakeString calls it on Me and so reaches this UTF-16
        ''' decoding of the buffer.
        ''' </summary>
        Public Shadows Function ToString() As String
            Return System.Text.Encoding.Unicode.GetString(Buffer)
        End Function

        Public Function MakeString() As String Implements CommTeachingSendableType.MakeString
            Return Me.ToString
        End Function

        Public Property DestinationPlugin() As String Implements CommTeachingSendableType.DestinationPlugin
            Get
                Return m_DestPlug
            End Get
            Set(ByVal Value As String)
                m_DestPlug = Value
            End Set
        End Property
        Private m_DestPlug As String

        Public Property Compress() As Boolean Implements CommTeachingSendableType.Compress
            Get
                Return m_Compress
            End Get
            Set(ByVal Value As Boolean)
                m_Compress = Value
            End Set
        End Property
        Private m_Compress As Boolean

        Public Property Encrypted() As Boolean Implements CommTeachingSendableType.Encrypted
            Get
                Return m_Encrypt
            End Get
            Set(ByVal Value As Boolean)
                m_Encrypt = Value
            End Set
        End Property
        Private m_Encrypt As Boolean

        Public Property ExtraInfo() As String Implements CommTeachingSendableType.ExtraInfo
            Get
                Return m_ExtraInfo
            End Get
            Set(ByVal Value As String)
                m_ExtraInfo = Value
            End Set
        End Property
        Private m_ExtraInfo As String

        ''' <summary>
        ''' Carried as 16 raw bytes in the packet's contents block and restored on arrival. The
        ''' socket layer never generates one, so this holds whatever the caller assigned.
        ''' </summary>
        Public Property GUID() As System.Guid Implements CommTeachingSendableType.GUID
            Get
                Return m_GUID
            End Get
            Set(ByVal Value As System.Guid)
                m_GUID = Value
            End Set
        End Property
        Private m_GUID As System.Guid

        ''' <summary>
        ''' On arrival this is the sender's UTC send time converted to local time. The sending side
        ''' stamps its own clock instead of reading this property.
        ''' </summary>
        Public Property SentDate() As Date Implements CommTeachingSendableType.SentDate
            Get
                Return m_SentDate
            End Get
            Set(ByVal Value As Date)
                m_SentDate = Value
            End Set
        End Property
        Private m_SentDate As Date

        ''' <summary>
        ''' Set to the local clock at the moment CommSocket rebuilds the received packet.
        ''' </summary>
        Public Property ReceivedDate() As Date Implements CommTeachingSendableType.ReceivedDate
            Get
                Return m_ReceivedDate
            End Get
            Set(ByVal Value As Date)
                m_ReceivedDate = Value
            End Set
        End Property
        Private m_ReceivedDate As Date

        Public Property Recipient() As System.Net.IPEndPoint Implements CommTeachingSendableType.Recipient
            Get
                Return m_Recipient
            End Get
            Set(ByVal Value As System.Net.IPEndPoint)
                m_Recipient = Value
            End Set
        End Property
        Private m_Recipient As System.Net.IPEndPoint

        ''' <summary>
        ''' Travels as a single byte at offset 8 of the contents block.
        ''' </summary>
        Public Property Reply() As Boolean Implements CommTeachingSendableType.Reply
            Get
                Return m_Reply
            End Get
            Set(ByVal Value As Boolean)
                m_Reply = Value
            End Set
        End Property
        Private m_Reply As Boolean

        ''' <summary>
        ''' On arrival this is the remote endpoint reported by the socket event, not a value taken
        ''' from the packet.
        ''' </summary>
        Public Property Sender() As System.Net.IPEndPoint Implements CommTeachingSendableType.Sender
            Get
                Return m_Sender
            End Get
            Set(ByVal Value As System.Net.IPEndPoint)
                m_Sender = Value
            End Set
        End Property
        Private m_Sender As System.Net.IPEndPoint

        ''' <summary>
        ''' Decoded from the packet header on arrival. When sending, the SourcePlugin argument of
        ''' SendSomething is written instead of this property.
        ''' </summary>
        Public Property SenderPlugin() As String Implements CommTeachingSendableType.SenderPlugin
            Get
                Return m_SenderPlugin
            End Get
            Set(ByVal Value As String)
                m_SenderPlugin = Value
            End Set
        End Property
        Private m_SenderPlugin As String

    End Class

End Namespace
