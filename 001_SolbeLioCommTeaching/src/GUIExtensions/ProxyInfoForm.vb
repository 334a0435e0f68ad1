' A dialog that gathers a proxy host, port and credentials, or a direct connection, and exposes
' them as read-only properties that Downloader reads after ShowDialog returns OK.
Imports System.Windows.Forms

Namespace GUIExtensions
	Partial Friend NotInheritable Class ProxyInfoForm

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
		Me.PassControl.PasswordChar = "*"c

	End Sub

    Public ReadOnly Property Host() As String
        Get
            Return AddressControl.Text
        End Get
    End Property

    Public ReadOnly Property Port() As Integer
        Get
            ' The port control holds a Decimal, which Decimal.ToInt32 converts to the Integer that
            ' WebProxy takes.
            Return Decimal.ToInt32(PortControl.Value)
        End Get
    End Property

	Public ReadOnly Property UserName() As String
		Get
			Return NameControl.Text
		End Get
	End Property

	Public ReadOnly Property UserPass() As String
		Get
			Return PassControl.Text
		End Get
	End Property

	Public ReadOnly Property DirectlyConnected() As Boolean
		Get
			Return chkDirect.Checked
		End Get
	End Property

	Private Sub chkDirect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDirect.CheckedChanged
		' Greys out the proxy fields whenever direct connection is ticked.
		Me.ProxyOpsPanel.Enabled = Not Me.chkDirect.Checked
	End Sub
End Class
End Namespace
