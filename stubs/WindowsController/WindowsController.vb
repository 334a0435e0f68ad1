' Stand-in for WindowsController and RestartOptions, the power actions (log off, shut down, restart,
' standby, hibernate) StandardCommands carries out on the pupil's PC. It powers nothing off: ExitWindows
' only reports the requested action, as a line on the console and through the ExitRequested event.
Namespace SolbeLio.CommTeaching.Plugins.StandardCommands

    ''' <summary>What ExitWindows is asked to do; shut down and power off may be combined.</summary>
    <Flags()> _
    Public Enum RestartOptions
        LogOff = 0
        ShutDown = 1
        Reboot = 2
        PowerOff = 8
        Suspend = -1
        Hibernate = -2
    End Enum

    Public NotInheritable Class WindowsController

        ''' <summary>Raised for every requested action, in place of carrying it out.</summary>
        Public Shared Event ExitRequested(ByVal How As RestartOptions, ByVal Force As Boolean)

        Private Sub New()
        End Sub

        Public Shared Sub ExitWindows(ByVal How As RestartOptions, ByVal Force As Boolean)
            Console.WriteLine("WindowsController (stand-in): " & How.ToString() & If(Force, " (forced)", "") & " requested, nothing is done.")
            RaiseEvent ExitRequested(How, Force)
        End Sub

    End Class

End Namespace
