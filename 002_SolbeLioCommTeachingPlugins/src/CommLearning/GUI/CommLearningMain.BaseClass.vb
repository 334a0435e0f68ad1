#Region " Imports "

#End Region

Namespace CommLearning.GUI

  Partial Public NotInheritable Class CommLearningMain
#Region "Windows Form Designer generated code "

#Region " Declarations "
    Inherits Docking.DockChild
    Implements ICLConnection

#End Region

#End Region
#Region "Docking/TabbedGroups Code"
#End Region

  End Class
End Namespace
