Namespace Engine.Networking
	''' <summary>
	''' Enumeration used to specify a certain datatype.
	''' </summary>
	Public Enum WinsockDataType As Byte
		''' <summary>
		''' 0 to 2 name the payload kind; 4, 8 and 16 are bit flags combined with it, so WUnicode Or
		''' IsCompressed is 10.
		''' </summary>
		WBinary = 0 'Unsigned Eight-bit integer
		WASCII = 1 'String
		WUnicode = 2
		IsEncrypted = 4
		IsCompressed = 8
		IsCertified = 16
		'The names the engine's callers use for the same values; Plugin is a plugin's own format (demo packets).
		Binary = WBinary
		ASCIIString = WASCII
		MBString = WUnicode
		CertificateSent = IsCertified
		Plugin = 32
	End Enum
	''' <summary>
	''' Enumeration used to specify a certain Error Code.
	''' </summary>
	Public Enum WinsockErrorCodeConstants
		CouldntConnect = 0
		CouldntSendHeader = 1
		CouldntSendData = 2
		CouldntCloseConnection = 3
		CouldntListenOnPort = 4
		CouldntBeginAsync = 5
		SocketDoesntExist = 7
		CertificateNotPresent = 8
		BadDataOrFalseCertificate = 9
        AnotherTeacherConnected = 10
		UnknownError = 16000
		InternalError = 32000
		'The names the engine's callers use for the same values (LoggingPlugin.EngineError lists them).
		ClientConnectionFailed = CouldntConnect
		erConnecting = CouldntConnect
		erSendingHeader = CouldntSendHeader
		erSendingData = CouldntSendData
		erClosing = CouldntCloseConnection
		erFailedListening = CouldntListenOnPort
		erWaitingConnect = CouldntBeginAsync
		NotConnected = SocketDoesntExist
		cmNoSecureKey = CertificateNotPresent
		erSecurity = BadDataOrFalseCertificate
		cpeInvalidCertificate = BadDataOrFalseCertificate
		crSocketAlreadyConnected = AnotherTeacherConnected
	End Enum
End Namespace
