Namespace RemoteControl
Partial Friend Class RCWarning
    Inherits SolbeLio.CommTeaching.Docking.DockChild

    ''' <summary>
    ''' Label1 must name the mode actually started, because the designer text only mentions full
    ''' screen.
    ''' </summary>
    Public Sub New(ByVal StartFull As Boolean)

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        'Text anpassen

        If StartFull Then

            Label1.Text = "Die Fernsteuerung wird im Vollbildmodus angezeigt."

        Else

            Label1.Text = "Die Fernsteuerung wird im Fenstermodus angezeigt."

        End If

    End Sub

End Class
End Namespace
