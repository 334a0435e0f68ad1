Namespace Engine.Networking.CommNetworking

    ''' <summary>
    ''' Represents a command that can be sent to a remote server using a remote network connection
    ''' </summary>
    ''' <remarks>Commands can be send using remote connections. There are two different ways to send commands, if you want to create a synchronusly command (where you auto wait for a reply to the command), use the NetworkConnector class. If you want to create an asynchonusly command, use the INetworkCommunication interface. </remarks>
    Public Class Command
        Implements CommTeachingSendableType

        ''' <summary>
        ''' Only CommandCode, ExecuteOn and Arguments are carried in the text form built by
        ''' ToString. DestinationPlugin, Reply, ExtraInfo, Encrypted and the other members are not
        ''' written there and are not read back by FromString.
        ''' </summary>
        Public Arguments As Args
        Public CommandCode As String
        Public ExecuteOn As Date
        Public Property RemoteVersion() As String Implements CommTeachingSendableType.RemoteVersion
        Public CommandDescription As String

        ''' <summary>
        ''' Must return the same text as DataCode, so that the shared and instance forms identify
        ''' the type alike.
        ''' </summary>
        Public Shared Function GetDataCode() As String
            Return "Command"
        End Function

        Public ReadOnly Property DataCode() As String Implements CommTeachingSendableType.DataCode
            Get
                Return "Command"
            End Get
        End Property

        ''' <summary>
        ''' Keep this equal to StandardPort, in the same way GetDataCode matches DataCode.
        ''' </summary>
        Public Shared Function GetStandardPort() As Integer
            Return 0
        End Function

        Public ReadOnly Property StandardPort() As Integer Implements CommTeachingSendableType.StandardPort
            Get
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' Every constructor first runs the parameterless New, so Compress is False and ExecuteOn
        ''' and Arguments already hold defaults before these assignments.
        ''' </summary>
        Public Sub New(ByVal CommandCode As String, ByVal CommandDescription As String, ByVal DestinationPlugin As String, ByVal ExecuteOn As Date, ByVal Arguments As Args, ByVal Reply As Boolean, ByVal ExtraInformation As String)
            MyClass.New()
            MyClass.CommandCode = CommandCode
            MyClass.CommandDescription = CommandDescription
            MyClass.DestinationPlugin = DestinationPlugin
            ' A Date left at Nothing is Date.MinValue; only that exact value is replaced by the
            ' current time.
            If ExecuteOn = Nothing Then
                MyClass.ExecuteOn = Now
            Else
                MyClass.ExecuteOn = ExecuteOn
            End If
            MyClass.Arguments = Arguments
            ' A Nothing list is replaced by an empty one, so Arguments is never Nothing after this
            ' constructor.
            If Arguments Is Nothing Then
                MyClass.Arguments = New Args()
            End If
            MyClass.Reply = Reply
            MyClass.ExtraInfo = ExtraInformation
        End Sub

        ''' <summary>
        ''' Create a new command for remote processing
        ''' </summary>
        ''' <param name="CommandCode">The command code (only needed when using text based plugins)</param>
        ''' <param name="ExtraInformation">An empty parameter for future usage</param>
        ''' <param name="DestinationPlugin">The destination plugin to process on the remote side, the default is 'core'</param>
        ''' <param name="Reply">If true, the sender will wait for a remote reply to the command, else no reply will be sent</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal CommandCode As String, ByVal ExtraInformation As String, ByVal DestinationPlugin As String, ByVal Reply As Boolean)
            ' Here ExtraInformation is the second parameter, not the description;
            ' CommandDescription is always "".
            MyClass.New()
            MyClass.CommandCode = CommandCode
            MyClass.CommandDescription = ""
            MyClass.DestinationPlugin = DestinationPlugin
            MyClass.ExecuteOn = Now
            MyClass.Arguments = New Args
            MyClass.Reply = Reply
            MyClass.ExtraInfo = ExtraInformation
        End Sub

        ''' <summary>
        ''' Create a new command for remote processing
        ''' </summary>
        ''' <param name="CommandCode">The command code (only needed when using text based plugins)</param>
        ''' <param name="DestinationPlugin">The destination plugin to process on the remote side, the default is 'core'</param>
        ''' <param name="Args">A list of Arguments for the command</param>
        ''' <remarks>Reply equals True and ExtraInformation equals to "". The SendCommand function that uses the ConnMgr (CommandConnector) will automatically wait for a reply.</remarks>
        Public Sub New(ByVal CommandCode As String, ByVal DestinationPlugin As String, ByVal ParamArray Args As Argument())
            MyClass.New()
            MyClass.CommandCode = CommandCode
            MyClass.CommandDescription = ""
            MyClass.DestinationPlugin = DestinationPlugin
            MyClass.ExecuteOn = Now
            Try
                Me.Arguments = New Args()
                ' An empty ParamArray gives UBound -1, so the loop does not run. AddArg merges
                ' repeated codes, and the later value wins. A Nothing element throws, and the
                ' Catch swallows it: arguments before it are kept, those after it are dropped, and
                ' the constructor still completes.
                For i As Integer = LBound(Args) To UBound(Args)
                    Me.Arguments.AddArg(Args(i).Value, Args(i).ArgCode)
                Next
            Catch ex As Exception
            End Try
            ' Reply is True in every overload that has no Reply parameter.
            MyClass.Reply = True
            MyClass.ExtraInfo = ""
        End Sub

        ''' <summary>
        ''' Create a new command for remote processing
        ''' </summary>
        ''' <param name="CommandCode">The command code (only needed when using text based plugins)</param>
        ''' <param name="CommandDescription">The command description (which is for non programmers)</param>
        ''' <param name="DestinationPlugin">The destination plugin to process on the remote side, the default is 'core'</param>
        ''' <remarks>No arguments are in the newly created command object. The SendCommand function that uses the ConnMgr (CommandConnector) will automatically wait for a reply.</remarks>
        Public Sub New(ByVal CommandCode As String, ByVal CommandDescription As String, ByVal DestinationPlugin As String)
            MyClass.New()
            MyClass.CommandCode = CommandCode
            MyClass.CommandDescription = CommandDescription
            MyClass.DestinationPlugin = DestinationPlugin
            MyClass.ExecuteOn = Now
            MyClass.Arguments = New Args()
            MyClass.Reply = True
            MyClass.ExtraInfo = ""
        End Sub

        ''' <summary>
        ''' args is stored as given, even when it is Nothing; ToString accepts a Nothing list.
        ''' </summary>
        Public Sub New(ByVal CommandCode As String, ByVal Recipient As Net.IPEndPoint, ByVal DestinationPlugin As String, ByVal args As Args)
            MyClass.New()
            MyClass.CommandCode = CommandCode
            MyClass.CommandDescription = ""
            MyClass.DestinationPlugin = DestinationPlugin
            MyClass.ExecuteOn = Now
            MyClass.Arguments = args
            MyClass.Reply = True
            MyClass.Recipient = Recipient
            MyClass.ExtraInfo = ""
        End Sub

        ''' <summary>
        ''' Create a new command for remote processing
        ''' </summary>
        ''' <param name="CommandCode">The command code (only needed when using text based plugins)</param>
        ''' <param name="DestinationPlugin">The destination plugin to process on the remote side, the default is 'core'</param>
        ''' <remarks>No arguments are in the newly created command object. The SendCommand function that uses the ConnMgr (CommandConnector) will automatically wait for a reply.</remarks>
        Public Sub New(ByVal CommandCode As String, ByVal DestinationPlugin As String)
            MyClass.New()
            MyClass.CommandCode = CommandCode
            MyClass.CommandDescription = ""
            MyClass.DestinationPlugin = DestinationPlugin
            MyClass.ExecuteOn = Now
            MyClass.Arguments = New Args()
            MyClass.Reply = True
            MyClass.ExtraInfo = ""
        End Sub

        ''' <summary>
        ''' Unlike the seven-parameter overload, this one always uses the current time for ExecuteOn
        ''' and does not replace a Nothing Arguments.
        ''' </summary>
        Public Sub New(ByVal CommandCode As String, ByVal CommandDescription As String, ByVal DestinationPlugin As String, ByVal Arguments As Args, ByVal Reply As Boolean, ByVal ExtraInformation As String)
            MyClass.New()
            MyClass.CommandCode = CommandCode
            MyClass.CommandDescription = CommandDescription
            MyClass.DestinationPlugin = DestinationPlugin
            MyClass.ExecuteOn = Now
            MyClass.Arguments = Arguments
            MyClass.Reply = Reply
            MyClass.ExtraInfo = ExtraInformation
        End Sub

        ''' <summary>
        ''' Create a new command for remote processing
        ''' </summary>
        ''' <param name="CommandCode">The command code (only needed when using text based plugins)</param>
        ''' <param name="CommandDescription">The command description (which is for non programmers)</param>
        ''' <param name="DestinationPlugin">The destination plugin to process on the remote side, the default is 'core'</param>
        ''' <param name="Arguments">The arguments for this command</param>
        ''' <param name="Reply">Wait for any reply by the remote side</param>
        ''' <param name="ExtraInformation">Extra information for the remote command processing</param>
        ''' <returns>The command</returns>
        ''' <remarks>If ExecuteOn is empty, it is set to the current time</remarks>
        Public Shared Function FromData(ByVal CommandCode As String, ByVal CommandDescription As String, ByVal DestinationPlugin As String, ByVal ExecuteOn As Date, ByVal Arguments As Args, ByVal Reply As Boolean, ByVal ExtraInformation As String) As Command
            ' Applies the same defaults as the matching constructor: a Nothing date becomes the
            ' current time and a Nothing list becomes empty.
            Dim retVal As New Command
            retVal.CommandCode = CommandCode
            retVal.CommandDescription = CommandDescription
            retVal.DestinationPlugin = DestinationPlugin
            If ExecuteOn = Nothing Then
                retVal.ExecuteOn = Now
            Else
                retVal.ExecuteOn = ExecuteOn
            End If
            retVal.Arguments = Arguments
            If Arguments Is Nothing Then
                retVal.Arguments = New Args()
            End If
            retVal.Reply = Reply
            retVal.ExtraInfo = ExtraInformation
            Return retVal
        End Function

        ''' <summary>
        ''' Create a new command for remote processing
        ''' </summary>
        ''' <param name="CommandCode">The command code (only needed when using text based plugins)</param>
        ''' <param name="ExtraInformation">An empty parameter for future usage</param>
        ''' <param name="DestinationPlugin">The destination plugin to process on the remote side, the default is 'core'</param>
        ''' <param name="Reply">If true, the sender will wait for a remote reply to the command, else no reply will be sent</param>
        ''' <returns>The Command</returns>
        ''' <remarks></remarks>
        Public Shared Function FromData(ByVal CommandCode As String, ByVal ExtraInformation As String, ByVal DestinationPlugin As String, ByVal Reply As Boolean) As Command
            Dim retVal As New Command
            retVal.CommandCode = CommandCode
            retVal.CommandDescription = ""
            retVal.DestinationPlugin = DestinationPlugin
            retVal.ExecuteOn = Now
            retVal.Arguments = New Args
            retVal.Reply = Reply
            retVal.ExtraInfo = ExtraInformation
            Return retVal
        End Function

        ''' <summary>
        ''' Same as the four-parameter FromData, except that Encrypted is True.
        ''' </summary>
        Public Shared Function FromSecureData(ByVal CommandCode As String, ByVal ExtraInformation As String, ByVal DestinationPlugin As String, ByVal Reply As Boolean) As Command
            Dim retVal As New Command
            retVal.Encrypted = True
            retVal.CommandCode = CommandCode
            retVal.CommandDescription = ""
            retVal.DestinationPlugin = DestinationPlugin
            retVal.ExecuteOn = Now
            retVal.Arguments = New Args
            retVal.Reply = Reply
            retVal.ExtraInfo = ExtraInformation
            Return retVal
        End Function

        ''' <summary>
        ''' Create a new command for remote processing
        ''' </summary>
        ''' <param name="CommandCode">The command code (only needed when using text based plugins)</param>
        ''' <param name="DestinationPlugin">The destination plugin to process on the remote side, the default is 'core'</param>
        ''' <param name="Args">A list of Arguments for the command</param>
        ''' <returns>The Command</returns>
        ''' <remarks>The ExecuteOn is set to the current time. Reply equals True and ExtraInformation equals to "". The SendCommand function that uses the ConnMgr (CommandConnector) will automatically wait for a reply.</remarks>
        Public Shared Function FromData(ByVal CommandCode As String, ByVal DestinationPlugin As String, ByVal ParamArray Args As Argument()) As Command
            Dim retVal As New Command
            retVal.CommandCode = CommandCode
            retVal.CommandDescription = ""
            retVal.DestinationPlugin = DestinationPlugin
            retVal.ExecuteOn = Now
            Try
                retVal.Arguments = New Args()
                ' Same rule as the ParamArray constructor: the loop stops silently at the first
                ' Nothing element and keeps the elements before it.
                For i As Integer = LBound(Args) To UBound(Args)
                    retVal.Arguments.AddArg(Args(i).Value, Args(i).ArgCode)
                Next
            Catch ex As Exception
            End Try
            retVal.Reply = True
            retVal.ExtraInfo = ""
            Return retVal
        End Function

        ''' <summary>
        ''' Create a new command for remote processing
        ''' </summary>
        ''' <param name="CommandCode">The command code (only needed when using text based plugins)</param>
        ''' <param name="CommandDescription">The command description (which is for non programmers)</param>
        ''' <param name="DestinationPlugin">The destination plugin to process on the remote side, the default is 'core'</param>
        ''' <returns>The Command</returns>
        ''' <remarks>The ExecuteOn is set to the current time. No arguments are in the newly created command object. The SendCommand function that uses the ConnMgr (CommandConnector) will automatically wait for a reply.</remarks>
        Public Shared Function FromData(ByVal CommandCode As String, ByVal CommandDescription As String, ByVal DestinationPlugin As String) As Command
            Dim retVal As New Command
            retVal.CommandCode = CommandCode
            retVal.CommandDescription = CommandDescription
            retVal.DestinationPlugin = DestinationPlugin
            retVal.ExecuteOn = Now
            retVal.Arguments = New Args()
            retVal.Reply = True
            retVal.ExtraInfo = ""
            Return retVal
        End Function

        '''<summary>
        ''' Create a new command for remote processing
        ''' </summary>
        ''' <param name="CommandCode">The command code (only needed when using text based plugins)</param>
        ''' <param name="Recipient">The remote end point that receives the command</param>
        ''' <param name="DestinationPlugin">The destination plugin to process on the remote side, the default is 'core'</param>
        ''' <param name="args">The arguments for this command</param>
        ''' <remarks>The ExecuteOn is set to the current time. The SendCommand function that uses the ConnMgr (CommandConnector) will automatically wait for a reply.</remarks>
        Public Shared Function FromData(ByVal CommandCode As String, ByVal Recipient As Net.IPEndPoint, ByVal DestinationPlugin As String, ByVal args As Args) As Command
            Dim retVal As New Command
            retVal.CommandCode = CommandCode
            retVal.CommandDescription = ""
            retVal.DestinationPlugin = DestinationPlugin
            retVal.ExecuteOn = Now
            retVal.Arguments = args
            retVal.Reply = True
            retVal.Recipient = Recipient
            retVal.ExtraInfo = ""
            Return retVal
        End Function

        ''' <summary>
        ''' Create a new command for remote processing
        ''' </summary>
        ''' <param name="CommandCode">The command code (only needed when using text based plugins)</param>
        ''' <param name="DestinationPlugin">The destination plugin to process on the remote side, the default is 'core'</param>
        ''' <remarks>The ExecuteOn is set to the current time. No arguments are in the newly created command object. The SendCommand function that uses the ConnMgr (CommandConnector) will automatically wait for a reply.</remarks>
        Public Shared Function FromData(ByVal CommandCode As String, ByVal DestinationPlugin As String) As Command
            Dim retVal As New Command
            retVal.CommandCode = CommandCode
            retVal.CommandDescription = ""
            retVal.ExecuteOn = Now
            retVal.Arguments = New Args()
            retVal.Reply = True
            retVal.DestinationPlugin = DestinationPlugin
            retVal.ExtraInfo = ""
            Return retVal
        End Function

        ''' <summary>
        ''' Create a new command for remote processing
        ''' </summary>
        ''' <param name="CommandCode">The command code (only needed when using text based plugins)</param>
        ''' <param name="CommandDescription">The command description (which is for non programmers)</param>
        ''' <param name="DestinationPlugin">The destination plugin to process on the remote side, the default is 'core'</param>
        ''' <param name="Arguments">The arguments for this command</param>
        ''' <param name="Reply">Wait for any reply by the remote side</param>
        ''' <param name="ExtraInformation">Extra information for the remote command processing</param>
        ''' <returns>The command</returns>
        ''' <remarks>The ExecuteOn is set to the current time</remarks>
        Public Shared Function FromData(ByVal CommandCode As String, ByVal CommandDescription As String, ByVal DestinationPlugin As String, ByVal Arguments As Args, ByVal Reply As Boolean, ByVal ExtraInformation As String) As Command
            Dim retVal As New Command
            retVal.CommandCode = CommandCode
            retVal.CommandDescription = CommandDescription
            retVal.DestinationPlugin = DestinationPlugin
            retVal.ExecuteOn = Now
            retVal.Arguments = Arguments
            retVal.Reply = Reply
            retVal.ExtraInfo = ExtraInformation
            Return retVal
        End Function

        ''' <summary>
        ''' Same as the six-parameter FromData, except that Encrypted is True. Arguments is stored
        ''' as given, even when it is Nothing.
        ''' </summary>
        Public Shared Function FromSecureData(ByVal CommandCode As String, ByVal CommandDescription As String, ByVal DestinationPlugin As String, ByVal Arguments As Args, ByVal Reply As Boolean, ByVal ExtraInformation As String) As Command
            Dim retVal As New Command
            retVal.CommandCode = CommandCode
            retVal.CommandDescription = CommandDescription
            retVal.DestinationPlugin = DestinationPlugin
            retVal.Encrypted = True
            retVal.ExecuteOn = Now
            retVal.Arguments = Arguments
            retVal.Reply = Reply
            retVal.ExtraInfo = ExtraInformation
            Return retVal
        End Function

        ''' <summary>
        ''' Parses a command from it's textual string representation
        ''' </summary>
        ''' <param name="StringtoParse">The string to parse</param>
        ''' <remarks>Separators: {~} between the command code, the execution time and the arguments, {-} after each argument.</remarks>
        Public Function FromString(ByVal StringtoParse As String) As Command
            ' Fills this instance and returns it instead of creating a new one, so fields not in
            ' the text keep their previous values. ToString ends with "~", so valid text splits
            ' into four parts and only the first three are read. Fewer than three parts throws
            ' FormatException.
            Dim tmp As String() = Split(StringtoParse, "~")
            If tmp Is Nothing OrElse tmp.Length < 3 Then
                Throw New System.FormatException("The command string does not have the expected format.")
            End If
            ' Reverses the escape applied by ToString, so a "~" inside the code does not break the
            ' split.
            CommandCode = Replace(tmp(0), "\!d", "~")
            ' ToString writes a comma as the decimal mark. Turning it back into a dot lets the
            ' invariant parse read it, e.g. "45000,5" becomes 45000.5. Text that already uses a
            ' dot also parses.
            tmp(1) = tmp(1).Replace(","c, "."c)
            ' The value read is the UTC time that ToString wrote; it is converted back to
            ' local time. A non-numeric field makes Double.Parse throw FormatException.
            ExecuteOn = Date.SpecifyKind(Date.FromOADate(Double.Parse(tmp(1), System.Globalization.NumberFormatInfo.InvariantInfo)), DateTimeKind.Utc).ToLocalTime()
            Dim tmp2() As String = Split(tmp(2), "-")
            Me.Arguments = New Args
            ' ToString ends every argument with "-", so the last piece is empty; it is skipped, as
            ' is any other empty piece.
            If tmp2 Is Nothing = False AndAlso tmp2.Length > 0 Then
                For i As Integer = LBound(tmp2) To UBound(tmp2)
                    If tmp2(i) <> "" Then
                        ' The order mirrors ToString: "\!b" is turned back into "-" first, and
                        ' only then does Argument.FromString split on ";" and undo its own
                        ' escapes.
                        Dim arg As Argument = Argument.FromString(Replace(tmp2(i), "\!b", "-"))
                        ' A repeated argument code overwrites the earlier value.
                        Me.Arguments.AddArg(arg.Value, arg.ArgCode)
                    End If
                Next
            End If
            Return Me
        End Function

        ''' <summary>
        ''' Serializes the Command to a string
        ''' </summary>
        ''' <returns>The serialized Command as a string</returns>
        ''' <remarks>Separators: {~} between the command code, the execution time and the arguments, {-} after each argument.</remarks>
        Public Function ToString() As String
            ' This is declared without Overrides, so only calls made through a Command-typed
            ' reference reach it. Example: code "a~b", UTC time 45000.5 and arguments x=1 and y=2
            ' give "a\!db~45000,5~x;1-y;2-~". With no arguments the text ends in "~~".
            Dim t1 As String = Replace(CommandCode, "~", "\!d")
            Dim sep1 As String = "~"
            Dim t2 As String = ""
            Dim t3 As String
            t3 = t1 & sep1 & ExecuteOn.ToUniversalTime.ToOADate.ToString(System.Globalization.NumberFormatInfo.InvariantInfo).Replace("."c, ","c) & "~"
            If Me.Arguments IsNot Nothing Then
                Dim arg As Argument
                For Each arg In Me.Arguments.Values
                    ' Argument.ToString has already escaped ";". Here "-" is escaped as well,
                    ' because "-" ends each argument.
                    t2 &= (Replace(arg.ToString, "-", "\!b") & "-")
                Next
            End If
            Dim t4 As String = t3 & t2 & "~"
            Return t4
        End Function

        ''' <summary>
        ''' Serializes the Command to an array of bytes 
        ''' </summary>
        ''' <returns>The serialized Command as array of bytes</returns>
        ''' <remarks></remarks>
        Public Function GetBytes() As Byte() Implements CommTeachingSendableType.GetBytes
            ' Encoding.Unicode is UTF-16 little-endian: two bytes per character, and GetBytes adds
            ' no byte order mark. The receiver must decode with the same encoding.
            Dim ret() As Byte = System.Text.Encoding.Unicode.GetBytes(Me.ToString)
            Return ret
        End Function

        ''' <summary>
        ''' Serializes the Command to a string
        ''' </summary>
        ''' <returns>The serialized Command as a string</returns>
        ''' <remarks>Deprecated, use "ToString" instead.</remarks>
        Public Function MakeString() As String Implements CommTeachingSendableType.MakeString
            Dim ret As String = ToString()
            Return ret
        End Function


        ''' <summary>
        ''' Every constructor calls this first; each one then sets ExecuteOn again, and FromString
        ''' overwrites it too.
        ''' </summary>
        Public Sub New()
            MyClass.ExecuteOn = Now
            MyClass.Compress = False
            MyClass.Arguments = New Args()
        End Sub

        Public Property DestinationPlugin() As String Implements CommTeachingSendableType.DestinationPlugin
        Public Property Compress() As Boolean Implements CommTeachingSendableType.Compress
        Public Property Encrypted() As Boolean Implements CommTeachingSendableType.Encrypted
        Public Property ExtraInfo() As String Implements CommTeachingSendableType.ExtraInfo
        Public Property GUID() As System.Guid Implements CommTeachingSendableType.GUID
        Public Property SentDate() As Date Implements CommTeachingSendableType.SentDate
        Public Property ReceivedDate() As Date Implements CommTeachingSendableType.ReceivedDate
        Public Property Recipient() As System.Net.IPEndPoint Implements CommTeachingSendableType.Recipient
        Public Property Reply() As Boolean Implements CommTeachingSendableType.Reply
        Public Property Sender() As System.Net.IPEndPoint Implements CommTeachingSendableType.Sender
        Public Property SenderPlugin() As String Implements CommTeachingSendableType.SenderPlugin

    End Class
End Namespace
