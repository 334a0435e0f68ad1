Imports System.Drawing
Imports System.Windows.Forms

Imports CommBase
Imports PluginInterface
Imports CommBase.Enumerations
Imports CommEngine
Imports SolbeLio.CommTeaching.Docking
Imports SolbeLio.CommTeaching.EventArguments
Imports SolbeLio.CommTeaching.WebLibrary

Imports Crownwood.Magic.Common
Imports Crownwood.Magic.Menus
Imports SolbeLio.CommTeaching.XMLTools

Namespace CommLearning.Editor.Elements.GUI
    Partial Friend Class Quest
        Inherits DockChild


#Region " Windows Form Designer generated code "

#End Region

    End Class
End Namespace
