Option Explicit On 
Option Strict On

Namespace Plugins.Roomview.GUI

    Partial Friend NotInheritable Class AddRoomForm

        ''' <summary>
        ''' Only builds the designer controls; the form keeps no other state.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
            InitializeComponent()

        End Sub

    End Class

End Namespace
