Imports System.Management

Namespace PermissionManagement
    ''' <summary>
    ''' Shares folders in the network and ends such shares, through Windows' share management
    ''' (WMI Win32_Share). Other systems have no such shares: there nothing is shared.
    ''' </summary>
    Friend NotInheritable Class FolderSharer
        Public Shared Sub AddShare(ByVal Path As String, ByVal ShareName As String)
            If Environment.OSVersion.Platform <> PlatformID.Win32NT Then Exit Sub
            Using Shares As New ManagementClass("Win32_Share")
                ' Type 0 is a disk drive share; an existing share of the same name is kept.
                Shares.InvokeMethod("Create", New Object() {Path.TrimEnd("\"c), ShareName, 0})
            End Using
        End Sub

        Public Shared Sub RemoveShare(ByVal Path As String)
            If Environment.OSVersion.Platform <> PlatformID.Win32NT OrElse Path = "" Then Exit Sub
            Using Searcher As New ManagementObjectSearcher("SELECT * FROM Win32_Share WHERE Path = '" & Path.TrimEnd("\"c).Replace("\", "\\").Replace("'", "\'") & "'")
                For Each Share As ManagementObject In Searcher.Get()
                    Share.InvokeMethod("Delete", Nothing)
                Next
            End Using
        End Sub
    End Class
End Namespace
