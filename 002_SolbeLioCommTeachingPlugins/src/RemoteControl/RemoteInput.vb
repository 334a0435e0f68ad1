Imports SolbeLio.CommTeaching.Engine.Networking.CommNetworking

Namespace RemoteControl
    ''' <summary>
    ''' Stand-in for the operating system's input on a remote-controlled computer. The pointer is
    ''' moved through Windows Forms (Cursor.Position); mouse buttons and keys cannot be given to
    ''' other programs through Windows Forms, so this reports on the console what would be pressed.
    ''' </summary>
    Friend NotInheritable Class RemoteInput

        Private Sub New()
        End Sub

        ''' <summary>Carries out an "Input" command (Kind: Move, Down, Up, KeyDown, KeyUp, CtrlAltDel).</summary>
        Public Shared Sub Inject(ByVal Cmd As Command)
            Dim Position As New Point(CInt(Cmd.Arguments("X").Value), CInt(Cmd.Arguments("Y").Value))
            Dim Kind As String = Cmd.Arguments("Kind").Value
            Select Case Kind
                Case "Move", "Down", "Up"
                    System.Windows.Forms.Cursor.Position = Position
                    If Kind <> "Move" Then Console.WriteLine("Fernsteuerung: Maustaste {0} {1} bei {2}, {3}", Cmd.Arguments("Key").Value, _
                                                             If(Kind = "Down", "gedrückt", "losgelassen"), Position.X, Position.Y)
                Case "KeyDown", "KeyUp"
                    Console.WriteLine("Fernsteuerung: Taste {0} {1}", Cmd.Arguments("Key").Value, If(Kind = "KeyDown", "gedrückt", "losgelassen"))
                Case "CtrlAltDel"
                    Console.WriteLine("Fernsteuerung: Strg + Alt + Entf")
            End Select
        End Sub
    End Class
End Namespace
