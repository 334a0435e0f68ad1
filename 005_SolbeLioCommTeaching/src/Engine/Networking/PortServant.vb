Namespace Engine.Networking
    ''' <summary>
    ''' The ports and the discovery group the engine uses. Each is read once from its environment
    ''' variable (COMMTEACHING_PORT, COMMTEACHING_AUTHPORT, COMMTEACHING_GROUP, COMMTEACHING_DEMOGROUP,
    ''' COMMTEACHING_DEMOPORT) when that is set, and can be set in code.
    ''' </summary>
    Public NotInheritable Class PortServant

        Private Sub New()
        End Sub

        ''' <summary>The TCP port the student service listens on for the teacher.</summary>
        Public Shared Property StandardPort() As Integer = Setting("COMMTEACHING_PORT", 23001)

        ''' <summary>The UDP port the student service hears discovery requests on.</summary>
        Public Shared Property AuthPort() As Integer = Setting("COMMTEACHING_AUTHPORT", 23002)

        ''' <summary>Where discovery requests go: a multicast group, or a plain address such as 127.0.0.1.</summary>
        Public Shared Property DiscoveryGroup() As String = If(Environment.GetEnvironmentVariable("COMMTEACHING_GROUP"), "230.0.1.1")

        ''' <summary>Where demos go (RemoteControl's DemoSocket): a multicast group, or a plain address such as 127.0.0.1.</summary>
        Public Shared Property DemoGroup() As String = If(Environment.GetEnvironmentVariable("COMMTEACHING_DEMOGROUP"), "230.0.1.2")

        ''' <summary>
        ''' The demos' base port. A demo session goes from BasePort + 6 to BasePort + 7, where BasePort
        ''' is this port plus ten times the session's number (0 to 7).
        ''' </summary>
        Public Shared Property DemoPort() As Integer = Setting("COMMTEACHING_DEMOPORT", 23010)

        Private Shared Function Setting(ByVal Name As String, ByVal DefaultValue As Integer) As Integer
            Dim Value As String = Environment.GetEnvironmentVariable(Name)
            If Value = "" Then Return DefaultValue
            Return CInt(Value)
        End Function

    End Class
End Namespace
