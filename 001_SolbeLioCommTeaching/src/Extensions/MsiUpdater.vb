Namespace Extensions
    ''' <summary>
    ''' Windows Installer queries for this product, whose package is named by
    ''' Localization.GetMsiProductCode.
    ''' </summary>
    Partial Public Class MsiUpdater
        Private Declare Unicode Function MsiGetProductInfo Lib "msi.dll" Alias "MsiGetProductInfoW" (ByVal szProduct As String, ByVal szProperty As String, ByVal lpValueBuf As System.Text.StringBuilder, ByRef pcchValueBuf As Integer) As Integer

        ''' <summary>
        ''' The installed version, e.g. "2.0.1234". Throws when the product is not installed;
        ''' callers catch and show "(n/a)".
        ''' </summary>
        Public Shared Function GetVersionInstalled() As String
            ' Without Windows Installer its stand-in's record answers.
            If Environment.OSVersion.Platform <> PlatformID.Win32NT Then Return WindowsInstaller.Installer.ProductVersion(Plugins.CommBase.Localization.GetMsiProductCode)
            Dim Buffer As New System.Text.StringBuilder(64)
            Dim Length As Integer = Buffer.Capacity
            Dim Result As Integer = MsiGetProductInfo(Plugins.CommBase.Localization.GetMsiProductCode, "VersionString", Buffer, Length)
            If Result <> 0 Then Throw New System.ComponentModel.Win32Exception(Result)
            Return Buffer.ToString
        End Function
    End Class
End Namespace
