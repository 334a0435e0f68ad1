' Wraps a TCPWinsock to send and receive CommTeach packets. Each packet is a 28-byte length
' header, the UTF-16 routing strings, a 29-byte contents block and the payload. Outgoing items go
' from SendSomething through the event handler's WorkerInvoke to SendSomethingInternal, which
' packs the frame and hands it to the socket; Connect is dispatched the same way. Incoming bytes
' reach the DataArrival handler, which applies the certificate policy before
' InterpretIncomingString checks every length, rebuilds a Command, Message or CommData and passes
' it to OnItemArrival. Connection, close and error events from the socket are forwarded to the
' same ICommSocketEvent handler when one is set.
Imports System
Imports System.Net
Imports System.Text
Imports SolbeLio.CommTeaching.Engine.CommGlobal
Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking


Namespace Engine.Networking.CommNetworking

    '
    ' This class holds the winsock and is used to communicate with it. It also
    ' indentifies, whether a class is a listener/connector or a remote doersocket.
    '
    Public Class CommSocket

        'Enumerations
        Public Enum ServerModeConstants
            ''' <summary>
            ''' Only RunsInServer makes Start call Listen. RunsInAdminSoft, the zero value, makes
            ''' Start report success without listening.
            ''' </summary>
            RunsInServer = 1
            RunsInAdminSoft = 0
        End Enum

        'Private members
        Private WithEvents CommandSocket As TCPWinsock

        'socket events are forwarded to this class
        Private EventHandler As ICommSocketEvent

        'Public properties
        Public ReadOnly Property LocalIP() As IPAddress
            Get
                ' The socket's LocalHost is cached on first read and returned from then on. The
                ' DNS fallback, used only when no socket exists, is looked up on every read and
                ' takes the first address of this host.
                If _LocIP Is Nothing Then
                    If Not CommandSocket Is Nothing Then
                        _LocIP = CommandSocket.LocalHost
                        Return _LocIP
                    Else
                        'return current active connection
                        Return System.Net.Dns.GetHostByName(System.Net.Dns.GetHostName).AddressList(0)
                    End If
                Else
                    Return _LocIP
                End If
            End Get
        End Property

        Public Property OwnKey() As String
            Set(ByVal Value As String)
                _OwnKey = Value
            End Set
            Get
                Return _OwnKey
            End Get
        End Property

        Public ReadOnly Property StandardRemoteEndPoint() As IPEndPoint
            Get
                Return _StandardRemoteEndPoint
            End Get
        End Property

        ''' <summary>
        ''' When False and a Certificate is configured, DataArrival drops data that lacks the
        ''' CertificateSent flag and closes that sender.
        ''' </summary>
        Public Property AcceptUncertified() As Boolean
            Set(ByVal Value As Boolean)
                _AcceptUncertified = Value
            End Set
            Get
                Return _AcceptUncertified
            End Get
        End Property

        ''' <summary>
        ''' Also rewritten by DataArrival from each packet's CertificateSent flag. It is one value
        ''' for the whole socket, so it reflects the latest packet from any sender.
        ''' </summary>
        Public Property CertifiedConnection() As Boolean
            Set(ByVal Value As Boolean)
                _CertifiedConnection = Value
            End Set
            Get
                Return _CertifiedConnection
            End Get
        End Property

        Public Property Certificate() As String
            Set(ByVal Value As String)
                ' Nothing is ignored, and the socket is told only when the text changes. Because
                ' the field starts as an empty string, assigning an empty string never reaches the
                ' socket.
                If Not Value Is Nothing Then
                    If Value <> _Certificate Then
                        CommandSocket.Certificate(True) = Value
                        _Certificate = Value
                    End If
                End If
            End Set
            Get
                Return _Certificate
            End Get
        End Property

        Public Property OSVersion() As OperatingSystem
            Set(ByVal Value As OperatingSystem)
                _OSVersion = Value
            End Set
            Get
                Return _OSVersion
            End Get
        End Property

        Public Property UserLoggedOn() As String
            Set(ByVal Value As String)
                _UserLoggedOn = Value
            End Set
            Get
                Return _UserLoggedOn
            End Get
        End Property

        'Constants
        Private Const LocalVersion As String = "1.2.1.2004"
        'Rev. 3 ('1.2.1.2004') - Adds new data type CommData for sending binary large objects (BLOBs)
        'Rev. 2 ('1.1.0.2003') - Adds a Guid as 128-Bit unique identifier

        'Private members
        Private SocketMode As ServerModeConstants
        ''' <summary>
        ''' Cache for LocalIP; stays Nothing until the first read while a socket is present.
        ''' </summary>
        Private _LocIP As IPAddress
        Private _OwnKey As String
        Private _StandardRemoteEndPoint As IPEndPoint
        Private _AcceptUncertified As Boolean
        Private _CertifiedConnection As Boolean
        Private _Certificate As String = ""
        Private _OSVersion As OperatingSystem
        Private _UserLoggedOn As String

        ' Construct either a client or a server
        ' In case of Server mode, ignore CommandEndPoint
        Public Sub New(ByVal RemoteEndPoint As IPEndPoint, ByVal EventHandler As ICommSocketEvent, ByVal SocketMode As ServerModeConstants)
            ' RemoteEndPoint must not be Nothing. Its port is passed to the socket in both modes,
            ' and it becomes the default target for SendSomething, Connect and HasConnection.
            Me.SocketMode = SocketMode
            Me.EventHandler = EventHandler
            _StandardRemoteEndPoint = RemoteEndPoint

            'initialize winsock
            CommandSocket = New TCPWinsock(RemoteEndPoint.Port, True)

        End Sub

        ' This is called when a commteach data code arrives so it can be dispatched
        Private Function InterpretIncomingString(ByVal Data As Byte(), ByVal DataEncoding As WinsockDataType, ByVal Sender As IPEndPoint) As CommTeachingSendableType

            ' Retrieve some important information
            If Data Is Nothing OrElse Data.Length < 28 Then
                Throw New Exception
            End If
            ' The first 28 bytes are seven Int32 values. The first two are reserved block lengths,
            ' which the sender writes as zero and this code skips as opaque bytes. The other five
            ' are the byte counts of sender plugin, extra info, data code, destination plugin and
            ' version text, written by SendSomethingInternal at offsets 8 to 24.
            Dim iCPReserved1 As Integer = BitConverter.ToInt32(Data, 0)
            Dim iCPReserved2 As Integer = BitConverter.ToInt32(Data, 4)
            Dim iCPSenderPlugLen As Integer = BitConverter.ToInt32(Data, 8)
            Dim iCPExtraInfoLen As Integer = BitConverter.ToInt32(Data, 12)
            Dim iCPDataCodeLen As Integer = BitConverter.ToInt32(Data, 16)
            Dim iCPDestPlugLen As Integer = BitConverter.ToInt32(Data, 20)
            Dim iCPVersionLen As Integer = BitConverter.ToInt32(Data, 24)
            Dim iCPHeaderLen As Integer = 28

            ' Negative lengths are rejected before any sum, so no offset computed below can move
            ' backwards.
            If iCPReserved1 < 0 OrElse iCPReserved2 < 0 OrElse iCPSenderPlugLen < 0 OrElse iCPExtraInfoLen < 0 OrElse _
            iCPDataCodeLen < 0 OrElse iCPDestPlugLen < 0 OrElse iCPVersionLen < 0 Then
                Throw New Exception
            End If

            ' Summing in Long keeps large Int32 lengths from wrapping; lCPLen is the offset of the
            ' 29-byte contents block. Example: with both reserved lengths 0 and string lengths
            ' totalling 40, lCPLen is 68. The data length is then read at 93, and the array must
            ' be exactly 97 bytes plus that data length.
            Dim lCPLen As Long = CLng(iCPHeaderLen) + iCPReserved1 + iCPReserved2 + iCPSenderPlugLen + iCPExtraInfoLen + iCPDataCodeLen + iCPDestPlugLen + iCPVersionLen
            ' The whole contents block must fit before its trailing data length, at offset +25,
            ' can be read.
            If lCPLen + 29 > Data.Length Then
                Throw New Exception
            End If

            ' CInt cannot overflow here because the check above keeps lCPLen below Data.Length.
            Dim iCPLen As Integer = CInt(lCPLen)
            ' The payload length is the last four bytes of the contents block.
            Dim iDataLen As Integer = BitConverter.ToInt32(Data, iCPLen + 25)

            ' Check if Data contains the same length in its header as specified in actual length
            If iDataLen < 0 OrElse CLng(iCPLen) + 29 + iDataLen <> Data.Length Then
                ' Throw an exception to recieve it
                Throw New Exception
            End If

            'Extract the various data out of the array
            Dim bvSenderPlug(iCPSenderPlugLen - 1) As Byte
            ' A zero length declares an array with upper bound -1, which is empty, so absent
            ' fields decode to empty strings.
            Dim bvExtraInfo(iCPExtraInfoLen - 1) As Byte
            Dim bvDataCode(iCPDataCodeLen - 1) As Byte
            Dim bvDestPlug(iCPDestPlugLen - 1) As Byte
            Dim bvVersion(iCPVersionLen - 1) As Byte

            'Copy the bytes to the arrays
            Array.Copy(Data, iCPHeaderLen + iCPReserved1 + iCPReserved2, bvSenderPlug, 0, iCPSenderPlugLen)
            ' Each source offset adds the preceding field lengths to the header end. The order
            ' must match the order in which SendSomethingInternal concatenates the strings.
            Array.Copy(Data, iCPHeaderLen + iCPReserved1 + iCPReserved2 + iCPSenderPlugLen, bvExtraInfo, 0, iCPExtraInfoLen)
            Array.Copy(Data, iCPHeaderLen + iCPReserved1 + iCPReserved2 + iCPSenderPlugLen + iCPExtraInfoLen, bvDataCode, 0, iCPDataCodeLen)
            Array.Copy(Data, iCPHeaderLen + iCPReserved1 + iCPReserved2 + iCPSenderPlugLen + iCPExtraInfoLen + iCPDataCodeLen, bvDestPlug, 0, iCPDestPlugLen)
            Array.Copy(Data, iCPHeaderLen + iCPReserved1 + iCPReserved2 + iCPSenderPlugLen + iCPExtraInfoLen + iCPDataCodeLen + iCPDestPlugLen, bvVersion, 0, iCPVersionLen)

            'Convert it to an ordinary string
            Dim SenderPlugin As String = Encoding.Unicode.GetString(bvSenderPlug)
            Dim ExtraInfo As String = Encoding.Unicode.GetString(bvExtraInfo)
            Dim DataCode As String = Encoding.Unicode.GetString(bvDataCode)
            Dim DestPlug As String = Encoding.Unicode.GetString(bvDestPlug)
            Dim Version As String = Encoding.Unicode.GetString(bvVersion)

            ' Retreive subset
            Dim datSendDate As Date = Date.FromOADate(BitConverter.ToDouble(Data, iCPLen + 0)).ToLocalTime
            ' The sender writes an OLE Automation date of its UTC clock. FromOADate returns an
            ' unspecified kind, which ToLocalTime treats as UTC and shifts to this machine's zone.
            Dim bReply As Boolean = BitConverter.ToBoolean(Data, iCPLen + 8)
            ' Bytes +9 to +24 hold the GUID in Guid.ToByteArray order, which the Guid(Byte())
            ' constructor reads back.
            Dim bvGUID(15) As Byte
            Array.Copy(Data, iCPLen + 9, bvGUID, 0, 16)
            Dim guidID As New System.Guid(bvGUID)


            ' Extract Data
            Dim bvData(iDataLen - 1) As Byte
            ' The payload starts right after the contents block, at +29, and the earlier length
            ' check makes it end exactly at the array end.
            Array.Copy(Data, iCPLen + 29, bvData, 0, iDataLen)

            '
            ' Decode Commandcode
            '
            Select Case DataCode
                ' Data codes are compared with each type's shared GetDataCode. Changing a code on
                ' one side only sends those packets to Case Else.
                Case Command.GetDataCode
                    'create decrypted string
                    Dim dec As String
                    ' DataEncoding is a flag set, and MBString wins over ASCIIString when both are
                    ' present. With neither, dec stays Nothing; VB's <> treats that as equal to an
                    ' empty string, so the blank Command is kept.
                    If DataEncoding And WinsockDataType.MBString Then
                        dec = Encoding.Unicode.GetString(bvData)
                    ElseIf DataEncoding And WinsockDataType.ASCIIString Then
                        dec = Encoding.ASCII.GetString(bvData)
                    End If

                    Dim cdsrv As New Command
                    If dec <> "" Then
                        ' FromString is reached through an instance here, and its result replaces
                        ' the blank object.
                        cdsrv = cdsrv.FromString(dec)
                    End If
                    ' Header values overwrite whatever FromString produced. ReceivedDate uses the
                    ' local clock, and Sender comes from the socket event rather than from the
                    ' packet.
                    cdsrv.RemoteVersion = Version
                    cdsrv.Reply = bReply
                    cdsrv.ExtraInfo = ExtraInfo
                    cdsrv.DestinationPlugin = DestPlug
                    cdsrv.ReceivedDate = Now
                    cdsrv.Sender = Sender
                    cdsrv.SentDate = datSendDate
                    cdsrv.SenderPlugin = SenderPlugin
                    cdsrv.GUID = guidID

                    ' The handler is notified before the return. DataArrival discards the returned
                    ' value, so OnItemArrival is the only delivery path, and an exception thrown
                    ' by the handler is caught there like a parse error.
                    If Not EventHandler Is Nothing Then
                        EventHandler.OnItemArrival(Me, Sender, cdsrv)
                    End If

                    Return cdsrv

                ' Same decoding as the Command branch. Message.GetBytes produces UTF-16 text,
                ' which matches the MBString path.
                Case Message.GetDataCode
                    'create decrypted string
                    Dim dec As String
                    If DataEncoding And WinsockDataType.MBString Then
                        dec = Encoding.Unicode.GetString(bvData)
                    ElseIf DataEncoding And WinsockDataType.ASCIIString Then
                        dec = Encoding.ASCII.GetString(bvData)
                    End If

                    Dim cmsg As New Message
                    If dec <> "" Then
                        cmsg = Message.FromString(dec)
                    End If
                    cmsg.RemoteVersion = Version
                    cmsg.Reply = bReply
                    cmsg.ExtraInfo = ExtraInfo
                    cmsg.DestinationPlugin = DestPlug
                    cmsg.ReceivedDate = Now
                    cmsg.Sender = Sender
                    cmsg.SentDate = datSendDate
                    cmsg.SenderPlugin = SenderPlugin
                    cmsg.GUID = guidID

                    If Not EventHandler Is Nothing Then
                        EventHandler.OnItemArrival(Me, Sender, cmsg)
                    End If

                    Return cmsg

                ' Binary payloads ignore DataEncoding; the copied array becomes Buffer directly,
                ' with no text decoding.
                Case CommData.GetDataCode
                    Dim cdat As New CommData
                    cdat.RemoteVersion = Version
                    cdat.Reply = bReply
                    cdat.ExtraInfo = ExtraInfo
                    cdat.DestinationPlugin = DestPlug
                    cdat.ReceivedDate = Now
                    cdat.Sender = Sender
                    cdat.SenderPlugin = SenderPlugin
                    cdat.Buffer = bvData
                    cdat.GUID = guidID
                    cdat.SentDate = datSendDate
                    If Not EventHandler Is Nothing Then
                        EventHandler.OnItemArrival(Me, Sender, cdat)
                    End If

                    Return cdat


                ' Unknown data codes yield Nothing without raising OnItemArrival or any error.
                Case Else
                    Return Nothing

            End Select
        End Function


        'The sending routine for CommTeach commands
        Public Sub SendSomething(ByVal ObjectToSend As CommTeachingSendableType, ByVal SourcePlugin As String)
            ' Targets the endpoint given at construction.
            SendSomething(ObjectToSend, Me.StandardRemoteEndPoint, SourcePlugin)
        End Sub

        Public Sub SendSomething(ByVal ObjectToSend As CommTeachingSendableType, ByVal EndPoint As IPEndPoint, ByVal SourcePlugin As String)
            ' A configured certificate forces Encrypted on the caller's own object. That also
            ' sends the item through the packed-array branch with the encrypt flag.
            If Me.Certificate <> "" Then
                ObjectToSend.Encrypted = True
            End If

            'prepare call args
            Dim hSendSomethingInternal As New SendSomethingInternalDelegate(AddressOf SendSomethingInternal)
            ' The argument order must match SendSomethingInternalDelegate. The certificate is
            ' captured now, so a later change to Certificate does not affect this queued send.
            Dim args(3) As Object
            args(0) = ObjectToSend
            args(1) = EndPoint
            args(2) = SourcePlugin
            args(3) = Certificate

            ' EventHandler is called here without a null check, so sending requires a handler. The
            ' packing itself happens only when WorkerInvoke runs the delegate.
            EventHandler.WorkerInvoke(New Plugins.CommBase.DelegateArgsHolder(hSendSomethingInternal, args))
        End Sub

        ' 
        ' Helper function
        '
        Private Sub SendSomethingInternal(ByVal ObjectToSend As CommTeachingSendableType, ByVal EndPoint As IPEndPoint, ByVal SourcePlugin As String, ByVal Certificate As String)

            Dim data() As Byte = ObjectToSend.GetBytes
            Dim ward() As Byte
            ' Holds the Protocol Bytes
            Dim iCPLen As Integer, PlugDestHolder(27) As Byte

            'Various holders
            Dim bytes() As Byte

            ' Prevent users using ExtraInfo string empty
            If ObjectToSend.ExtraInfo Is Nothing Then
                ' The empty string is stored on the object itself, so the caller sees ExtraInfo
                ' changed after sending.
                ObjectToSend.ExtraInfo = ""
            End If

            'how long will the info protocol be?
            Try
                ' Character counts of the five strings. SourcePlugin, DataCode and
                ' DestinationPlugin must be non-null, and any exception here propagates unchanged
                ' to the caller.
                iCPLen = SourcePlugin.Length + ObjectToSend.ExtraInfo.Length + ObjectToSend.DataCode.Length + ObjectToSend.DestinationPlugin.Length + LocalVersion.Length
            Catch ex As Exception
                Throw
            End Try
            ' UTF-16 uses two bytes per char, so doubling gives the exact byte length of the
            ' concatenated strings that ward must hold.
            iCPLen *= 2

            ' Initialize total bytes holder
            ReDim ward(iCPLen - 1)

            'Convert various strings to bytes
            Dim bvSender() As Byte = Encoding.Unicode.GetBytes(SourcePlugin)

            ' Offsets 0 and 4 of the header stay zero, so the receiver sees empty reserved blocks.
            BitConverter.GetBytes(bvSender.Length).CopyTo(PlugDestHolder, 8)

            bvSender.CopyTo(ward, 0)
            Dim MarkerPos As Integer
            ' MarkerPos starts at zero by default and tracks the write position inside ward.
            MarkerPos = MarkerPos + bvSender.Length

            Dim bvExInfo() As Byte = Encoding.Unicode.GetBytes(ObjectToSend.ExtraInfo)

            BitConverter.GetBytes(bvExInfo.Length).CopyTo(PlugDestHolder, 12)
            bvExInfo.CopyTo(ward, MarkerPos)
            MarkerPos = MarkerPos + bvExInfo.Length

            Dim bvDataCode() As Byte = Encoding.Unicode.GetBytes(ObjectToSend.DataCode)
            BitConverter.GetBytes(bvDataCode.Length).CopyTo(PlugDestHolder, 16)
            bvDataCode.CopyTo(ward, MarkerPos)
            MarkerPos = MarkerPos + bvDataCode.Length

            Dim bvDestPlug() As Byte = Encoding.Unicode.GetBytes(ObjectToSend.DestinationPlugin)
            BitConverter.GetBytes(bvDestPlug.Length).CopyTo(PlugDestHolder, 20)
            bvDestPlug.CopyTo(ward, MarkerPos)
            MarkerPos = MarkerPos + bvDestPlug.Length

            Dim bvVersion() As Byte = Encoding.Unicode.GetBytes(LocalVersion)
            BitConverter.GetBytes(bvVersion.Length).CopyTo(PlugDestHolder, 24)

            bvVersion.CopyTo(ward, MarkerPos)

            ' Prepare subset content
            Dim bvContents(28) As Byte
            ' The contents block is 29 bytes: the UTC OADate at 0, a one-byte reply flag at 8, the
            ' GUID at 9 to 24 and the payload length at 25.
            Dim datSendDate As Date = Now.ToUniversalTime
            BitConverter.GetBytes(datSendDate.ToOADate).CopyTo(bvContents, 0)
            BitConverter.GetBytes(ObjectToSend.Reply).CopyTo(bvContents, 8)
            Dim bGUID() As Byte = ObjectToSend.GUID.ToByteArray
            bGUID.CopyTo(bvContents, 9)

            ' Actual data
            BitConverter.GetBytes(data.Length).CopyTo(bvContents, 25)

            'prepare array (not enough space for the string itself)
            If ObjectToSend.Compress OrElse ObjectToSend.Encrypted Then
                ' With compression or encryption, the payload is packed behind header, strings and
                ' contents in one array. Otherwise only those three go here, and the payload is
                ' passed as a second array. For example, 40 string bytes give 28 + 40 + 29 = 97
                ' bytes, plus the payload when packed.
                ReDim bytes(PlugDestHolder.Length + ward.Length + bvContents.Length + data.Length - 1)
            Else
                ReDim bytes(PlugDestHolder.Length + ward.Length + bvContents.Length - 1)
            End If

            PlugDestHolder.CopyTo(bytes, 0)
            ward.CopyTo(bytes, PlugDestHolder.Length)
            bvContents.CopyTo(bytes, PlugDestHolder.Length + ward.Length)
            If ObjectToSend.Compress OrElse ObjectToSend.Encrypted Then
                data.CopyTo(bytes, PlugDestHolder.Length + ward.Length + bvContents.Length)
            End If

            ' The socket's certificate is set from the value captured in SendSomething before
            ' every send.
            CommandSocket.Certificate(False) = Certificate

            ' Command, Message and any other type are sent as MBString, which
            ' InterpretIncomingString decodes as UTF-16. Only CommData uses Binary, whose payload
            ' is not decoded.
            If TypeOf ObjectToSend Is Command OrElse _
            TypeOf ObjectToSend Is Message Then
                'Execute socket call using both arrays
                If ObjectToSend.Compress OrElse ObjectToSend.Encrypted Then
                    CommandSocket.SendData(bytes, EndPoint, WinsockDataType.MBString, ObjectToSend.Compress, ObjectToSend.Encrypted)
                Else
                    CommandSocket.SendData(New Byte()() {bytes, data}, EndPoint, WinsockDataType.MBString)
                End If
            ElseIf TypeOf ObjectToSend Is CommData Then
                If ObjectToSend.Compress OrElse ObjectToSend.Encrypted Then
                    CommandSocket.SendData(bytes, EndPoint, WinsockDataType.Binary, ObjectToSend.Compress, ObjectToSend.Encrypted)
                Else
                    CommandSocket.SendData(New Byte()() {bytes, data}, EndPoint, WinsockDataType.Binary)
                End If
            Else
                If ObjectToSend.Compress OrElse ObjectToSend.Encrypted Then
                    CommandSocket.SendData(bytes, EndPoint, WinsockDataType.MBString, ObjectToSend.Compress, ObjectToSend.Encrypted)
                Else
                    CommandSocket.SendData(New Byte()() {bytes, data}, EndPoint, WinsockDataType.MBString)
                End If
            End If


        End Sub

        Public Sub StopForStandby()
            CommandSocket.CloseAll(False, False)
        End Sub

        'Initiate an outgoing connection
        Public Sub Connect()
            ' Skips queuing when the default endpoint already has a connection. Like sending, this
            ' needs a non-null EventHandler.
            If Not CommandSocket.HasConnection(StandardRemoteEndPoint) Then
                Dim hConnectInternal As New ConnectInternalDelegate(AddressOf ConnectInternal)

                ' ConnectInternal takes no parameters, hence the empty argument array.
                EventHandler.WorkerInvoke(New Plugins.CommBase.DelegateArgsHolder(hConnectInternal, New Object() {}))
            End If
        End Sub

        ''' <summary>
        ''' These signatures must match ConnectInternal and SendSomethingInternal, and the arrays
        ''' given to DelegateArgsHolder must follow their parameter order.
        ''' </summary>
        Private Delegate Sub ConnectInternalDelegate()
        Private Delegate Sub SendSomethingInternalDelegate(ByVal ObjectToSend As CommTeachingSendableType, ByVal EndPoint As IPEndPoint, ByVal SourcePlugin As String, ByVal Certificate As String)

        Private Sub ConnectInternal()
            CommandSocket.Connect(StandardRemoteEndPoint)
        End Sub

        'Close a connection manually
        Public Sub Close(ByVal EP As IPEndPoint)
            CommandSocket.Close(EP)
        End Sub

        'Stop the listening operation
        Public Sub [Stop]()
            CommandSocket.CloseAll(True)
        End Sub

        'Start the listening operation
        Public Function Start() As Boolean
            If SocketMode = ServerModeConstants.RunsInServer Then
                Return CommandSocket.Listen
            Else
                Return True
            End If
        End Function

        Public Function HasConnection() As Boolean
            Return HasConnection(StandardRemoteEndPoint)
        End Function

        Public Function HasConnection(ByVal EndPoint As IPEndPoint) As Boolean
            Return CommandSocket.HasConnection(EndPoint)
        End Function

        ' EVENTS
        Private Sub CommandSocket_DataArrival(ByVal Sender As System.Net.IPEndPoint, ByVal Data() As Byte, ByVal DataEncoding As WinsockDataType) Handles CommandSocket.DataArrival

            'first, check whether we have certificate stuff
            If Not AcceptUncertified Then    'this client does not even want a request
                'Check whether you use some cert stuff.
                '   If so, return if their cert isn't certified (by upper layer only!)
                If Certificate <> "" Then
                    'check whether the client sends the cert
                    '   if not, disconnect
                    If Not DataEncoding And WinsockDataType.CertificateSent Then
                        ' The check applies only when AcceptUncertified is False and a certificate
                        ' is configured. Not binds before And, so the test is true when any
                        ' CertificateSent bit is missing from DataEncoding. Such data is dropped
                        ' and the sender disconnected.
                        CommandSocket.Close(Sender)
                        Return
                    End If
                End If
            End If

            'change certified connection state
            Dim bcert As Boolean = DataEncoding And WinsockDataType.CertificateSent

            ' Nonzero flag bits convert to True. OnCertificationChanged fires only when the state
            ' flips, not for every packet.
            If bcert <> CertifiedConnection Then
                _CertifiedConnection = bcert
                If Not EventHandler Is Nothing Then
                    EventHandler.OnCertificationChanged(Me)
                End If
            End If

            Try
                ' Any exception, whether from the length checks or from an OnItemArrival handler,
                ' is reported as cpeInvalidCertificate, and the sender is disconnected.
                InterpretIncomingString(Data, DataEncoding, Sender)
            Catch
                'an error occured, maybe because an invalid cert was sent
                If Not EventHandler Is Nothing Then
                    EventHandler.OnErrorOccurred(Me, Sender, WinsockErrorCodeConstants.cpeInvalidCertificate)
                End If
                CommandSocket.Close(Sender)
            End Try
        End Sub

        Private Sub CommandSocket_Closed(ByVal Sender As System.Net.IPEndPoint) Handles CommandSocket.Closed
            ' The close, connect and error events below are forwarded only when a handler is set.
            If Not EventHandler Is Nothing Then
                EventHandler.OnDisConnected(Me, Sender)
            End If
        End Sub

        Private Sub CommandSocket_Connected(ByVal Sender As System.Net.IPEndPoint) Handles CommandSocket.Connected
            If Not EventHandler Is Nothing Then
                EventHandler.OnConnected(Me, Sender)
            End If
        End Sub

        Private Sub CommandSocket_ErrorOccurred(ByVal Sender As System.Net.IPEndPoint, ByVal ErrorCode As WinsockErrorCodeConstants) Handles CommandSocket.ErrorOccurred
            If Not EventHandler Is Nothing Then
                EventHandler.OnErrorOccurred(Me, Sender, ErrorCode)
            End If
        End Sub

    End Class
End Namespace
