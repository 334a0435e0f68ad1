Namespace Extensions
    Partial Public Class MsiUpdater

        Public Enum UpdateError
            UpdateOK
            UpdaterServerIsDown
            NothingToUpdate
        End Enum

        Private Shared _UpdateServer As String = If(Environment.GetEnvironmentVariable("COMMTEACHING_UPDATESERVER"), "http://127.0.0.1:23003/")

        ''' <summary>
        ''' The update server's address, ending in "/" (the environment variable COMMTEACHING_UPDATESERVER
        ''' when set).
        ''' </summary>
        Public Shared Property UpdateServer() As String
            Get
                Return _UpdateServer
            End Get
            Set(ByVal Value As String)
                _UpdateServer = Value
            End Set
        End Property

        ''' <summary>
        ''' Asks the update server for a patch of the installed Version. The server answers the patch's
        ''' address and MD5 one line each, or nothing when no patch is newer.
        ''' </summary>
        Public Shared Function GetUpdateIsAvailable(ByVal Version As String, ByRef Url As String, ByVal AskForProxy As Boolean, ByRef Hash As String) As UpdateError
            Dim Answer As Byte() = GUIExtensions.Downloader.GetURL(UpdateServer & "update?product=" & Uri.EscapeDataString(Plugins.CommBase.Localization.GetMsiProductCode) & _
                                                                   "&version=" & Uri.EscapeDataString(Version), AskForProxy)
            If Answer Is Nothing Then Return UpdateError.UpdaterServerIsDown
            Dim Lines As String() = System.Text.Encoding.UTF8.GetString(Answer).Split(New Char() {ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            If Lines.Length < 2 Then Return UpdateError.NothingToUpdate
            Url = Lines(0)
            Hash = Lines(1)
            Return UpdateError.UpdateOK
        End Function
    End Class
End Namespace
