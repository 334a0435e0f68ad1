Option Explicit On 
Namespace Plugins.Logging
Friend Class Legend
    Inherits SolbeLio.CommTeaching.GUIExtensions.IconDialog

#Region " Vom Windows Form Designer generierter Code "

    ''' <summary>
    ''' Add setup only after InitializeComponent, which creates every control.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Hinzufügen von Initialisierungen nach dem InitializeComponent()-Aufruf.

    End Sub

#End Region

End Class
End Namespace
