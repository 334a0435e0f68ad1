Imports System.Globalization

Namespace Global.SolbeLio.CommTeaching.Proxy
    ''' <summary>
    ''' Settings of the internet sharing: the upstream proxy (HTTPProxyAddress:HTTPPort, the Socks
    ''' relay in the FTP fields), the ports the proxy listens on and the address the pupils' browsers
    ''' are pointed at. ToString is the wire and configuration format, FromString reads it back.
    ''' </summary>
    Public Class ProxyServerSettings
        Public UseProxy As Boolean
        Public EnableProxy As Boolean
        Public HTTPProxyAddress As String = ""
        Public HTTPPort As Integer
        Public FTPProxyAddress As String = ""
        Public FTPPort As Integer
        Public HTTPListenPort As Integer
        Public FTPListenPort As Integer
        Public ProxyIP As String = ""

        Public Overrides Function ToString() As String
            Return String.Join("|", New String() {CInt(UseProxy).ToString(CultureInfo.InvariantCulture), CInt(EnableProxy).ToString(CultureInfo.InvariantCulture), _
                HTTPProxyAddress, HTTPPort.ToString(CultureInfo.InvariantCulture), FTPProxyAddress, FTPPort.ToString(CultureInfo.InvariantCulture), _
                HTTPListenPort.ToString(CultureInfo.InvariantCulture), FTPListenPort.ToString(CultureInfo.InvariantCulture), ProxyIP})
        End Function

        Public Shared Function FromString(ByVal Text As String) As ProxyServerSettings
            Dim Parts() As String = Split(Text, "|")
            Dim Result As New ProxyServerSettings
            If Parts.Length < 9 Then Return Result
            Result.UseProxy = Integer.Parse(Parts(0), CultureInfo.InvariantCulture) <> 0
            Result.EnableProxy = Integer.Parse(Parts(1), CultureInfo.InvariantCulture) <> 0
            Result.HTTPProxyAddress = Parts(2)
            Result.HTTPPort = Integer.Parse(Parts(3), CultureInfo.InvariantCulture)
            Result.FTPProxyAddress = Parts(4)
            Result.FTPPort = Integer.Parse(Parts(5), CultureInfo.InvariantCulture)
            Result.HTTPListenPort = Integer.Parse(Parts(6), CultureInfo.InvariantCulture)
            Result.FTPListenPort = Integer.Parse(Parts(7), CultureInfo.InvariantCulture)
            Result.ProxyIP = Parts(8)
            Return Result
        End Function
    End Class
End Namespace
