Imports SolbeLio.CommTeaching.GUIExtensions

Namespace Chat2
Public Class ChatPass
    Inherits IconDialog

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' InitializeComponent must follow MyBase.New; controls stay Nothing until it runs.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

End Class
End Namespace
