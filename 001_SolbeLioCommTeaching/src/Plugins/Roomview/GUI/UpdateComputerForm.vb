' Builds a sealed form visible only inside its assembly, whose constructor sets up its controls
' through InitializeComponent.
Imports SolbeLio.CommTeaching.GUIExtensions

Namespace Plugins.Roomview.GUI
	Partial Friend NotInheritable Class UpdateComputerForm

		Public Sub New()
			InitializeComponent()
		End Sub

	End Class

End Namespace
