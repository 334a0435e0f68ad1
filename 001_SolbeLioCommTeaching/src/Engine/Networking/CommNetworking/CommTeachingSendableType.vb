Namespace Engine.Networking.CommNetworking

    ''' <summary>
    ''' An item that CommSocket can send: Command, Message and CommData.
    ''' </summary>
    Public Interface CommTeachingSendableType
        ReadOnly Property DataCode() As String
        ReadOnly Property StandardPort() As Integer
        Property RemoteVersion() As String
        Property DestinationPlugin() As String
        Property Compress() As Boolean
        Property Encrypted() As Boolean
        Property Reply() As Boolean
        Property ExtraInfo() As String
        Property GUID() As System.Guid
        Property SentDate() As Date
        Property ReceivedDate() As Date
        Property Recipient() As System.Net.IPEndPoint
        Property Sender() As System.Net.IPEndPoint
        Property SenderPlugin() As String
        Function GetBytes() As Byte()
        Function MakeString() As String
    End Interface

End Namespace
