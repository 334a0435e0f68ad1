Namespace GUIExtensions
    ''' <summary>
    ''' Base of the product's windows: a form carrying the product icon of the current edition, like
    ''' DockChild. A designer that sets its own Icon afterwards replaces it.
    ''' </summary>
    Public Class IconForm
        Inherits System.Windows.Forms.Form

        Public Sub New()
            MyBase.New()
            Icon = ProductIcon()
        End Sub

        ''' <summary>
        ''' The product icon embedded in this assembly: CTLogo.ico for CommTeaching, CNALogo.ico for
        ''' the other product.
        ''' </summary>
        Friend Shared Function ProductIcon() As System.Drawing.Icon
            Dim Name As String = If(Plugins.CommBase.Localization.IsCommTeaching, "SolbeLio.CommTeaching.CTLogo.ico", "SolbeLio.CommTeaching.CNALogo.ico")
            Using S As System.IO.Stream = GetType(IconForm).Assembly.GetManifestResourceStream(Name)
                Return New System.Drawing.Icon(S)
            End Using
        End Function
    End Class

    ''' <summary>
    ''' Base of the small modal dialogs: a fixed frame without minimise, maximise or taskbar entry,
    ''' centred on its owner.
    ''' </summary>
    Public Class IconDialog
        Inherits IconForm

        Public Sub New()
            MyBase.New()
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            ShowInTaskbar = False
            StartPosition = FormStartPosition.CenterParent
        End Sub
    End Class
End Namespace
