Namespace Plugins.Roomview
    ''' <summary>
    ''' Base window for one computer's screen. Every On... hook is empty here, so a subclass must
    ''' override the hooks it needs.
    ''' </summary>
    Public Class ComputerScreen

        Public Sub New()
            ' InitializeComponent creates pnlScreen, so pnlScreen is Nothing until it has run.
            MyBase.New()

            InitializeComponent()
        End Sub

        ''' <summary>
        ''' Setzt die Instanz des Views, in welchen sich dieser Screen selbst einzeichnet
        ''' </summary>
        Public Overridable Function GetInstanceOfMySelf() As ComputerScreen
            ' The base returns Nothing. Only a subclass that overrides this supplies an instance.
            Return Nothing
        End Function

        ''' <summary>
        ''' Dieser Computer soll angezeigt werden
        ''' Wird dann aufgerufen, wenn der Computer neu im View hinzugefügt wurde
        ''' </summary>
        ''' <param name="Connected">Ist eine Verbindung aufgebaut oder nicht?</param>
        Public Overridable Sub OnShow(ByVal PCName As String, ByVal Connected As Boolean)
        End Sub

        ''' <summary>
        ''' Dieser View wird nicht angezeigt
        ''' </summary>
        Public Overridable Sub OnHide()
        End Sub

        ''' <summary>
        ''' Dieser Screen wird jetzt selektiert
        ''' </summary>
        Public Overridable Sub OnSelect()
        End Sub

        ''' <summary>
        ''' Dieser Screen wird nicht mehr selektiert
        ''' </summary>
        Public Overridable Sub OnUnSelect()
        End Sub

        ''' <summary>
        ''' Diesem View wurde eine Verbindung zugewiesen
        ''' </summary>
        Public Overridable Sub OnConnect()
        End Sub

        ''' <summary>
        ''' Diesem View wurde die Verbindung entzogen
        ''' </summary>
        Public Overridable Sub OnDisconnect()
        End Sub

        ''' <summary>
        ''' Auf diesem Computer hat sich ein User angemeldet
        ''' </summary>
        ''' <param name="User">Name des Users</param>
        Public Overridable Sub OnUserLoggedOn(ByVal User As String)
        End Sub

        ''' <summary>
        ''' Der User am Computer hat sich abgemeldet
        ''' </summary>
        Public Overridable Sub OnUserLoggedOff()
        End Sub

        ''' <summary>
        ''' Eine Namesänderung hat stattgefunden
        ''' </summary>
        Public Overridable Sub OnHostnameChanged(ByVal Hostname As String)
        End Sub

        ''' <summary>
        ''' Der Name des Computers wurde geändert
        ''' </summary>
        Public Overridable Sub OnNameChanged(ByVal PCName As String)
        End Sub

        ''' <summary>
        ''' Ist der Computer mit einem Zertifikat versehen?
        ''' </summary>
        Public Overridable Sub OnCertificateChanged(ByVal IsSecured As Boolean)
        End Sub


        ''' <summary>
        ''' Definiert den Namen des Screens, so wie er angezeigt werden kann
        ''' </summary>
        Public Overridable ReadOnly Property ScreenName() As String
            Get
                ' An empty name unless a subclass overrides this property.
                Return ""
            End Get
        End Property

    End Class
End Namespace
