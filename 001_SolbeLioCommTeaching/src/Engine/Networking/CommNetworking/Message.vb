' Represents a text item made of a message code and a free-form body, carried through the
' CommTeach sendable contract. ToString joins the two parts with '~' after escaping any '~' inside
' them. MakeString exposes that text and GetBytes its UTF-16 bytes, while FromString splits it
' back. When CommSocket receives a packet whose data code equals GetDataCode, it decodes the
' payload, calls FromString and fills the routing, timing and identity properties from the packet
' header. Those properties are plain backing-field storage.
Imports System.Math
Imports System.Convert
Imports System.Text
Imports SolbeLio.CommTeaching.Engine.CommGlobal
Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking

Namespace Engine.Networking.CommNetworking

    ''' <summary>
    ''' Represents a CommTeach message. It stores all information using strings.
    ''' </summary>
    Public Class Message
        Implements CommTeachingSendableType

        ''' <summary>
        ''' Escaping keeps a '~' inside either part from being read as the separator.
        ''' </summary>
        Private Const Delimiter As String = "~"
        Private Const SpecDelimiter As String = "\!d"

        ''' <summary>
        ''' Is used to permanently identify the message. For example, it could be
        ''' "PlayMedia", "PauseMedia" and so on.
        ''' </summary>
        Public MessageCode As String

        ''' <summary>
        ''' Holds further information, in any format. When it is converted to its string
        ''' representative (character protection) XML is the best to have it stored in.
        ''' </summary>
        Public Message As String

        ''' <summary>
        ''' Gives the version of CommTeach which was used when the command was created.
        ''' </summary>
        Private m_RemoteVersion As String

        Public Overloads Shared Function GetStandardPort() As Integer
            Return 0
        End Function

        Public Property RemoteVersion() As String Implements CommTeachingSendableType.RemoteVersion
            Get
                Return m_RemoteVersion
            End Get
            Set(ByVal Value As String)
                m_RemoteVersion = Value
            End Set
        End Property

        Public ReadOnly Property StandardPort() As Integer Implements CommTeachingSendableType.StandardPort
            Get
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' CommSocket matches incoming packets against this shared value, while
        ''' SendSomethingInternal writes the instance DataCode. The two must stay identical.
        ''' </summary>
        Public Overloads Shared Function GetDataCode() As String
            Return "Message"
        End Function

        Public ReadOnly Property DataCode() As String Implements CommTeachingSendableType.DataCode
            Get
                Return "Message"
            End Get
        End Property

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Without an explicit destination, BasePlugin's default name is used; FromData's
        ''' two-argument overload does the same.
        ''' </summary>
        Public Sub New(ByVal MessageCode As String, ByVal Message As String)
            Me.New(MessageCode, Message, SolbeLio.CommTeaching.Plugins.CommBase.BasePlugin.DefaultName)
        End Sub

        Public Sub New(ByVal MessageCode As String, ByVal Message As String, ByVal DestinationPlugin As String)
            Me.New()
            Me.MessageCode = MessageCode
            Me.Message = Message
            Me.DestinationPlugin = DestinationPlugin
        End Sub

        Public Shared Function FromData(ByVal MessageCode As String, ByVal Message As String) As Message
            Return FromData(MessageCode, Message, SolbeLio.CommTeaching.Plugins.CommBase.BasePlugin.DefaultName)
        End Function

        ''' <summary>
        ''' Leaves ExtraInfo as Nothing, which the sender replaces with an empty string.
        ''' </summary>
        Public Shared Function FromData(ByVal MessageCode As String, ByVal Message As String, ByVal DestinationPlugin As String) As Message
            Dim f As New Message
            f.MessageCode = MessageCode
            f.Message = Message
            f.DestinationPlugin = DestinationPlugin
            Return f
        End Function

        ''' <summary>
        ''' Converts data codes containing '~' character into representative data codes
        ''' without '~' characters, replacing '~' with '\!d'.
        ''' </summary>
        ''' <remarks>This string is converted back when using FromString.</remarks>
        Public Function MakeString() As String Implements CommTeachingSendableType.MakeString
            Return Me.ToString
        End Function

        ''' <summary>
        ''' Example: MessageCode "Play" and Message "a~b" give "Play~a\!db~". Because this shadows
        ''' rather than overrides, Object-typed references get Object.ToString, while MakeString and
        ''' GetBytes call this version on Me.
        ''' </summary>
        Public Shadows Function ToString() As String
            Return Replace(Me.MessageCode, Delimiter, SpecDelimiter) & _
            Delimiter & _
            Replace(Me.Message, Delimiter, SpecDelimiter) & Delimiter
        End Function

        ''' <summary>
        ''' Only the first two split elements are used; the trailing '~' leaves an empty third one.
        ''' Input without any '~' has no second element, so s(1) throws; CommSocket calls this only
        ''' for non-empty decoded text. Parts round-trip only when they do not already contain the
        ''' \!d sequence, because every occurrence of it becomes '~'.
        ''' </summary>
        Public Shared Function FromString(ByVal TheString As String) As Message
            Dim Ret As New Message
            Dim s As String() = Split(TheString, Delimiter)

            ' Unescaping after the split is what lets escaped tildes survive, so "a\!db" becomes
            ' "a~b".
            Ret.MessageCode = Replace(s(0), SpecDelimiter, Delimiter)
            Ret.Message = Replace(s(1), SpecDelimiter, Delimiter)

            Return Ret

        End Function

        ''' <summary>
        ''' CommSocket sends Message with the MBString flag, whose receiving branch decodes UTF-16.
        ''' This encoding and that branch must change together.
        ''' </summary>
        Public Function GetBytes() As Byte() Implements CommTeachingSendableType.GetBytes
            Return Encoding.Unicode.GetBytes(Me.ToString)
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

        ''' <summary>
        ''' True, like Encrypted, makes CommSocket pack the text bytes behind the header in one
        ''' array and pass the flag to the socket.
        ''' </summary>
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

        ''' <summary>
        ''' Travels UTF-16 encoded in the packet header, not inside the ToString text.
        ''' </summary>
        Public Property ExtraInfo() As String Implements CommTeachingSendableType.ExtraInfo
            Get
                Return m_ExtraInfo
            End Get
            Set(ByVal Value As String)
                m_ExtraInfo = Value
            End Set
        End Property
        Private m_ExtraInfo As String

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
        ''' Filled on arrival with the sender's send time converted to local time. Sending stamps
        ''' the clock instead of reading this.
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
        ''' Sent as one byte at offset 8 of the packet's contents block.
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
        ''' On arrival this is set from the socket's remote endpoint rather than from the packet.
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
        ''' Decoded from the header on arrival. When sending, SendSomething's SourcePlugin argument
        ''' is written in its place.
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
