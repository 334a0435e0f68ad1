Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Configuration.Install
Imports System.ServiceProcess
Imports SolbeLio.CommTeaching.Plugins.CommBase

' ReSharper disable CheckNamespace
' ReSharper restore CheckNamespace

<RunInstaller(True)> Public NotInheritable Class ProjectInstaller
    Inherits System.Configuration.Install.Installer

#Region " Component Designer generated code "

    ''' <summary>
    ''' Creates a new ProjectInstaller instance.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' This call is required by the Component Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call

    End Sub

    'ProjectInstaller overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base installer is disposed on both paths, not only when disposing.
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Runs the service as LocalSystem, so setup never prompts for an account; the empty user name
    ''' and password are not used.
    ''' </summary>
    Friend WithEvents ServiceProcessInstaller1 As System.ServiceProcess.ServiceProcessInstaller
    ''' <summary>
    ''' The display name is built once, when the installer is constructed, from the localized
    ''' software name current at that moment.
    ''' </summary>
    Friend WithEvents ServiceInstaller1 As System.ServiceProcess.ServiceInstaller

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Component Designer
    ' It can be modified using the Component Designer.  
    ' Do not modify it using the code editor.
    <DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ServiceProcessInstaller1 = New System.ServiceProcess.ServiceProcessInstaller()
        Me.ServiceInstaller1 = New System.ServiceProcess.ServiceInstaller()
        '
        'ServiceProcessInstaller1
        '
        Me.ServiceProcessInstaller1.Account = System.ServiceProcess.ServiceAccount.LocalSystem
        Me.ServiceProcessInstaller1.Password = Nothing
        Me.ServiceProcessInstaller1.Username = Nothing
        '
        'ServiceInstaller1
        '
        Me.ServiceInstaller1.DisplayName = Localization.CurrentSoftwareName & " 2005 Dienst"
        '
        'Dienstnamen im Dienste-Manager: CommTechService
        '
        Me.ServiceInstaller1.ServiceName = "CommTechService"
        Me.ServiceInstaller1.StartType = System.ServiceProcess.ServiceStartMode.Automatic
        '
        'ProjectInstaller
        '
        Me.Installers.AddRange(New System.Configuration.Install.Installer() {Me.ServiceProcessInstaller1, Me.ServiceInstaller1})

    End Sub

#End Region

End Class
