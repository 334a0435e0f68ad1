Namespace CommGroup.GUI

    Partial Friend NotInheritable Class GroupAdd

        Private groupPlugin As CommGroupPlugin


        ''' <summary>
        ''' Controls exist only after InitializeComponent runs, so later setup must follow that
        ''' call.
        ''' </summary>
        Public Sub New(ByVal Connection As CommGroupPlugin)
            '
            ' Required by the Windows Form Designer
            '
            InitializeComponent()
            groupPlugin = Connection
        End Sub 'New

    End Class
End Namespace
