Imports System.ComponentModel
Imports SolbeLio.CommTeaching.CommEngine
Imports SolbeLio.CommTeaching.GUIExtensions

Namespace CommGroup.GUI

    ''' <summary>
    ''' Represents the form that shows up when the GroupRename command is executed by the plugin. 
    ''' </summary>
    Partial Friend NotInheritable Class GroupRename

        Private m_connection As CommGroupPlugin

        ''' <summary>
        ''' Controls exist only after InitializeComponent runs; callers read the typed name from
        ''' txtGroupName, which is declared Friend.
        ''' </summary>
        Public Sub New(ByVal Connection As CommGroupPlugin)
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            m_connection = Connection

        End Sub
    End Class
End Namespace
