' Builds a sealed form visible only inside its assembly, whose constructor sets up its controls
' through InitializeComponent.
Namespace Plugins.Roomview.GUI
    Partial Friend NotInheritable Class UpdateRoomForm

        Public Sub New()
            InitializeComponent()
        End Sub

    End Class
End Namespace
