Imports System.ComponentModel
Imports SolbeLio.CommTeaching.CommEngine
Imports SolbeLio.CommTeaching.GUIExtensions

Namespace CommGroup.GUI

    ''' <summary>
    ''' Represents the dialog that shows up when the MemberRename command is executed by the plugin.
    ''' </summary>
    Partial Friend NotInheritable Class MemberRename

        Private m_connection As CommGroupPlugin

        ''' <summary>
        ''' With no explicit MyBase.New, Visual Basic calls the parameterless base constructor
        ''' implicitly before InitializeComponent.
        ''' </summary>
        Public Sub New(ByVal Connection As CommGroupPlugin)

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            m_connection = Connection

        End Sub

    End Class

End Namespace
