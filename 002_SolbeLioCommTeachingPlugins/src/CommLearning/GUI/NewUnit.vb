Namespace CommLearning.GUI
Friend NotInheritable Class NewUnit
    Inherits SolbeLio.CommTeaching.GUIExtensions.IconDialog

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' TextBox1, Label1 and DialogControl1 stay Nothing until InitializeComponent runs.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region

End Class
End Namespace
