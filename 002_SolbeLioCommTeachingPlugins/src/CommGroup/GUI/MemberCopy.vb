Imports System.ComponentModel
Imports SolbeLio.CommTeaching.CommEngine
Imports SolbeLio.CommTeaching.GUIExtensions

Namespace CommGroup.GUI

    ''' <summary>
    ''' Represents the dialog that shows up when the MemberCopy command is executed by the plugin.
    ''' </summary>
    Partial Friend NotInheritable Class MemberCopy

        Private m_connection As CommGroupPlugin

        ''' <summary>
        ''' Controls exist only after InitializeComponent runs; callers read the typed name from
        ''' txtMemberName.
        ''' </summary>
        Public Sub New(ByVal Connection As CommGroupPlugin)
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            m_connection = Connection

        End Sub

        ''' <summary>
        ''' This Handles clause needs dialogControl1 declared WithEvents in the designer file.
        ''' </summary>
        Private Sub dialogControl1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dialogControl1.Click

        End Sub
    End Class
End Namespace
