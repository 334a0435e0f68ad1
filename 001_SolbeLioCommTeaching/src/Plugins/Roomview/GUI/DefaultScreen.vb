' Shows one computer's connection and logon state on a Windows Forms screen, using a three-colour
' status image, a label giving the user and host, and a security button. OnShow reads the current
' state from the plugin when the screen is displayed. The event overrides then keep the label, the
' status and the security button in step as the computer connects, disconnects, logs users on or
' off, or changes name, host or certificate. The StatusPic property holds the shared state, and
' toolbar clicks read it to choose a message. PC and HS are set only by OnShow or OnNameChanged,
' so one of them must run before the label texts and the info balloon can use them.
Imports SolbeLio.CommTeaching.GUIExtensions

Namespace Plugins.Roomview.GUI
Friend NotInheritable Class DefaultScreen

#Region " Windows Form Designer generated code "

    Public Sub New(ByVal RV As RoomviewPlugin)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Me.RV = RV
        ' Gives the label a background a shade lighter than the standard control colour.
        lblLoggedOn.BackColor = ControlPaint.Light(SystemColors.Control)
    End Sub

    Private RV As RoomviewPlugin

#End Region

#Region " Private members "

    Private IsConnected As Boolean
    Private PC As Computer
    ''' <summary>
    ''' Event handlers check this flag to decide whether a logon or logoff should change the display
    ''' at all.
    ''' </summary>
    Private ComputerIsOn As Boolean = False

    ''' <summary>
    ''' Backing field for StatusPic. It starts at Red (0), the enum's default value.
    ''' </summary>
    Private _StatusPic As StatusConstants
    Private Enum StatusConstants
        Red = 0
        Yellow = 1
        Green = 2
    End Enum

    ''' <summary>
    ''' Holds a line break followed by "Host: &lt;name&gt;". It is appended to every label text, so
    ''' the status sits on the first line and the host on the second.
    ''' </summary>
    Private HS As String = ""
    Private MouseOverInfo As Boolean
    Private MouseDownOnInfo As Boolean
    Private IsSecured As Boolean

#End Region

#Region " Public members "

    ''' <summary>
    ''' Rebuilds the whole display from the plugin's current data, whereas the other On... handlers
    ''' each apply a single change.
    ''' </summary>
    Public Overloads Overrides Sub OnShow(ByVal PCName As String, ByVal Connected As Boolean)
        IsConnected = Connected

        ' Existence is granted when the screen is shown
        PC = RV.Children.GetByComputerName(PCName)
        ' GetByComputerName's result is used without a Nothing check, which relies on the comment
        ' above.
        HS = ControlChars.CrLf & "Host: " & PC.Connection.Host
        ComputerIsOn = PC.ComputerIsOn

        ' Hide securityBut if the certificate has changed
        securityBut.Visible = False

        Try
            If ComputerIsOn Then
                IsSecured = RV.BasePlug.GetComputer(PCName).CertifiedConnection

                If Not PC.UserLoggedOn Then
                    StatusPic = StatusConstants.Yellow

                    lblLoggedOn.Text = "Kein Benutzer angemeldet." & HS
                Else
                    Dim Name As String = RV.BasePlug.GetComputer(PCName).UserLoggedOn
                    Dim Backslash As Integer

                    Backslash = Name.IndexOf("\")
                    If Backslash > -1 Then Name = Name.Substring(Backslash + 1)

                    lblLoggedOn.Text = "Angemeldet: " & Name & HS
                    StatusPic = StatusConstants.Green
                End If
            Else
                lblLoggedOn.Text = "Nicht verbunden." & HS
                StatusPic = StatusConstants.Red
            End If
        Catch ex As Exception

        End Try

        ' This runs after the Try block even when an exception was swallowed, so the security
        ' button always ends up matching the final IsSecured and Connected values.
        securityBut.Visible = (IsSecured AndAlso Connected)
    End Sub

    ''' <summary>
    ''' The new screen shares the same RV but none of this instance's state; that state is filled in
    ''' by its own OnShow.
    ''' </summary>
    Public Overloads Overrides Function GetInstanceOfMySelf() As ComputerScreen
        Return New DefaultScreen(RV)
    End Function

    Public Overrides ReadOnly Property ScreenName() As String
        Get
            Return "Standardansicht"
        End Get
    End Property

    Public Overloads Overrides Sub OnConnect()
        StatusPic = StatusConstants.Yellow

        ComputerIsOn = True
        lblLoggedOn.Text = "Kein Benutzer angemeldet." & HS
        IsConnected = True
        ' The connection is known to be up here, so visibility depends only on the certificate
        ' flag.
        securityBut.Visible = IsSecured
    End Sub

    Public Overloads Overrides Sub OnDisconnect()
        StatusPic = StatusConstants.Red

        lblLoggedOn.Text = "Nicht verbunden." & HS
        ComputerIsOn = False
        IsConnected = False
        ' IsConnected was just set to False, so this always hides the button.
        securityBut.Visible = (IsSecured AndAlso IsConnected)
    End Sub

    ''' <summary>
    ''' Each enum value doubles as an image index (Red 0, Yellow 1, Green 2) into the status
    ''' button's image list.
    ''' </summary>
    Private Property StatusPic() As StatusConstants
        Get
            Return _StatusPic
        End Get
        Set(ByVal Value As StatusConstants)
            ' An assignment of the current value is skipped. The first assignment of Red therefore
            ' leaves the image index the designer set.
            If Value <> _StatusPic Then
                _StatusPic = Value
                statusBut.ImageIndex = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' If the computer is off, the label keeps showing "not connected" instead of switching to "no
    ''' user".
    ''' </summary>
    Public Overloads Overrides Sub OnUserLoggedOff()
        If ComputerIsOn Then
            StatusPic = StatusConstants.Yellow

            lblLoggedOn.Text = "Kein Benutzer angemeldet." & HS
        End If
    End Sub

    Public Overloads Overrides Sub OnUserLoggedOn(ByVal User As String)
        If ComputerIsOn Then
            Dim Name As String = User
            Dim Backslash As Integer

            StatusPic = StatusConstants.Green

            Backslash = Name.IndexOf("\")
            If Backslash > -1 Then
                Name = Name.Substring(Backslash + 1)
            End If

            lblLoggedOn.Text = "Angemeldet: " & Name & HS
        End If
    End Sub

    ''' <summary>
    ''' A host change is treated as a loss of connection, so the status is reset to Red.
    ''' </summary>
    Public Overloads Overrides Sub OnHostnameChanged(ByVal Hostname As String)
        HS = ControlChars.CrLf & "Host: " & Hostname
        lblLoggedOn.Text = "Nicht verbunden." & HS
        StatusPic = StatusConstants.Red
    End Sub

    ''' <summary>
    ''' Looks the computer up again under its new name, because PC and HS must follow the renamed
    ''' entry.
    ''' </summary>
    Public Overloads Overrides Sub OnNameChanged(ByVal PCName As String)
        PC = RV.Children.GetByComputerName(PCName)
        HS = ControlChars.CrLf & "Host: " & PC.Connection.Host
        lblLoggedOn.Text = "Nicht verbunden." & HS
        StatusPic = StatusConstants.Red
    End Sub

    ''' <summary>
    ''' Draws a 16×16 circle at (4,4) in the status colour, with an outline in a darker shade of
    ''' that colour.
    ''' </summary>
    Private Sub picStatus_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim LedColor As Color
        Dim LedR As Rectangle = New Rectangle(4, 4, 16, 16)

        Select Case StatusPic
            Case StatusConstants.Green
                LedColor = Color.Green
            Case StatusConstants.Red
                LedColor = Color.Red
            Case StatusConstants.Yellow
                LedColor = Color.Yellow

        End Select

        ' Anti-aliasing smooths the edge of the small circle.
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        Using LedBrush As New SolidBrush(LedColor)
            e.Graphics.FillEllipse(LedBrush, LedR)
        End Using
        Using LedPen As New Pen(ControlPaint.Dark(LedColor))
            e.Graphics.DrawEllipse(LedPen, LedR)
        End Using
    End Sub

    ''' <summary>
    ''' The security button is shown only when the new certificate state is secured and the screen
    ''' is currently connected.
    ''' </summary>
    Public Overloads Overrides Sub OnCertificateChanged(ByVal IsSecured As Boolean)
        Me.IsSecured = IsSecured
        securityBut.Visible = (Me.IsSecured AndAlso IsConnected)
    End Sub

#End Region

    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        ' The three buttons are told apart by reference, not by index.
        If e.Button Is securityBut Then
            MsgBox("Diese Verbindung ist geschützt.", _
                MsgBoxStyle.Information, "Verbindung gesichert")
        ElseIf e.Button Is infoBut Then
            Dim Alert As Balloon
            ' This local PC hides the PC field, so the field is reached through Me.PC below. A
            ' Nothing result means no connection, and every text stays "(nicht verbunden)".
            Dim PC As Engine.Networking.CommNetworking.CommSocket = RV.BasePlug.GetComputer(Me.PC.Name)

            Dim Info, Useful, OSName As String
            Useful = "(nicht verbunden)"
            Info = Useful
            OSName = Useful

            If Not PC Is Nothing Then
                Info = "Verbindung erfolgreich hergestellt." & _
                  ControlChars.CrLf & _
                  "Host: " & Me.PC.Connection.Host & _
                  ControlChars.CrLf & _
                  "IP- Adresse: " & Me.PC.Connection.IPAddress.ToString() & _
                  ControlChars.CrLf & _
                  "Port: " & Me.PC.Connection.Port.ToString

                If PC.UserLoggedOn <> "" Then
                    Useful = PC.UserLoggedOn
                Else
                    Useful = "(Kein Benutzer angemeldet)"
                End If

                ' The raw OSVersion string is the fallback when no known platform and version pair
                ' matches.
                If Not PC.OSVersion Is Nothing Then
                    OSName = PC.OSVersion.ToString

                    With PC.OSVersion
                        ' Pairs are matched by platform, then by major and minor number. For
                        ' example, Win32NT 5.1 produces "Windows XP " followed by the full version
                        ' string.
                        If .Platform = PlatformID.Win32NT AndAlso .Version.Major = 4 Then
                            OSName = "Windows NT " & .Version.ToString
                        ElseIf .Platform = PlatformID.Win32NT AndAlso .Version.Major = 5 AndAlso .Version.Minor = 0 Then
                            OSName = "Windows 2000 " & .Version.ToString
                        ElseIf .Platform = PlatformID.Win32NT AndAlso .Version.Major = 5 AndAlso .Version.Minor = 1 Then
                            OSName = "Windows XP " & .Version.ToString
                        ElseIf .Platform = PlatformID.Win32NT AndAlso .Version.Major = 5 AndAlso .Version.Minor = 2 Then
                            OSName = "Windows 2003 " & .Version.ToString
                        ElseIf .Platform = PlatformID.Win32Windows AndAlso .Version.Major = 4 AndAlso .Version.Minor = 10 Then
                            OSName = "Windows 98 " & .Version.ToString
                        ElseIf .Platform = PlatformID.Win32Windows AndAlso .Version.Major = 4 AndAlso .Version.Minor = 90 Then
                            OSName = "Windows ME " & .Version.ToString
                        Else
                            OSName = .ToString
                        End If
                    End With
                End If

            End If

            Dim infoCtrl As New ComputerInfo()
            infoCtrl.txtAlias.Text = Me.PC.Name
            infoCtrl.txtUserName.Text = Useful
            infoCtrl.txtOS.Text = OSName
            infoCtrl.txtInfo.Text = Info

            Alert = New Balloon(infoCtrl, "Informationen über Computer """ & Me.PC.Name & """")
            Alert.CloseOnDeactivate = True
            ' The toolbar-relative point (36,8) is converted to screen coordinates, so the balloon
            ' is positioned against the toolbar wherever the window is.
            Alert.SetPosition(ToolBar1.PointToScreen(New Point(36, 8)), 48)
            Alert.ShowDialog()

            ' ShowDialog blocks until the balloon closes, and the Dispose call after it runs only
            ' then.
            Alert.Dispose()

        ElseIf e.Button Is statusBut Then
            ' Status
            Select Case StatusPic
                ' The message shown for each status matches the label text that the event handlers
                ' set.
                Case StatusConstants.Green
                    MsgBox("Die Verbindung wurde hergestellt, ein Windows- Benutzer ist angemeldet.", _
                        MsgBoxStyle.Information, _
                        "Verbindung erfolgreich hergestellt")
                Case StatusConstants.Yellow
                    MsgBox("Die Verbindung wurde hergestellt, aber kein Windows- Benutzer ist angemeldet. " & _
                    "Nicht alle Aufgaben können ausgeführt werden.", MsgBoxStyle.Information, _
                            "Verbindung erfolgreich hergestellt, kein Benutzer angemeldet")
                Case StatusConstants.Red
                    MsgBox("Die Verbindung konnte nicht hergestellt werden oder " & _
                        CommBase.Localization.CurrentSoftwareName & " ist auf dem Computer nicht gestartet.", _
                        MsgBoxStyle.Critical, "Keine Verbindung")

            End Select
        End If
    End Sub

End Class
End Namespace
