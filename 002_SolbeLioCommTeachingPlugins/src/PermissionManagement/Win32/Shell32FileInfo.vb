' ---------------------------------------------------------------------------------------------------
' Filename:		Shell32FileInfo.vb
'
' Description:	A class that wraps the windows API calls
' ---------------------------------------------------------------------------------------------------

Imports System.IO

Namespace PermissionManagement.Win32
    ''' <summary>
    ''' Groups the SHGetFileInfo constants, result structure and ANSI entry point. The private
    ''' constructor stops the class from being instantiated.
    ''' </summary>
    Public NotInheritable Class Shell32FileInfo
        Public Const NAMESIZE As Integer = 80
        Public Const MAX_PATH As Integer = 260
        Public Const FILE_ATTRIBUTE_NORMAL As Integer = &H80
        ''' <summary>
        ''' With this flag, SHGetFileInfo takes the attributes from dwFileAttributes, such as
        ''' FILE_ATTRIBUTE_NORMAL, instead of reading the file, so the path need not exist.
        ''' </summary>
        Public Const SHGFI_USEFILEATTRIBUTES As Integer = &H10
        Public Const SHGFI_TYPENAME As Integer = &H400
        Public Const SHGFI_DISPLAYNAME As Integer = &H200
        Public Const SHGFI_ATTRIBUTES As Integer = &H800
        Public Const SHGFI_ICON As Integer = &H100
        Public Const SHGFI_LARGEICON As Integer = &H0
        Public Const SHGFI_ICONLOCATION As Integer = &H1000
        Public Const SHGFI_OPENICON As Integer = &H2
        Public Const SHGFI_SMALLICON As Integer = &H1
        Public Const SHGFI_SHELLICONSIZE As Integer = &H4
        Public Const SHGFI_SYSICONINDEX As Integer = &H4000

        ''' <summary>
        ''' Field order and the fixed string sizes must match the native ANSI SHFILEINFO layout,
        ''' because the structure is marshalled by reference into the call.
        ''' </summary>
        Public Structure SHFILEINFOA
            Dim hIcon As IntPtr             ' : icon 
            Dim iIcon As Integer            ' : icoIndex
            Dim dwAttributes As Integer     ' : SFGAO_ flags
            ''' <summary>
            ''' ByValTStr with SizeConst embeds a fixed 260-character buffer inline rather than a
            ''' pointer.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs( _
              System.Runtime.InteropServices.UnmanagedType.ByValTStr, _
              SizeConst:=MAX_PATH)> _
            Public szDisplayName As String         ' : display name (or path)
            <System.Runtime.InteropServices.MarshalAs( _
              System.Runtime.InteropServices.UnmanagedType.ByValTStr, _
              SizeConst:=NAMESIZE)> _
            Public szTypeName As String         ' : type name
        End Structure

        ''' <summary>
        ''' uFlags combines SHGFI_ values, for example SHGFI_TYPENAME Or SHGFI_USEFILEATTRIBUTES
        ''' gives &amp;H410. cbFileInfo is the marshalled size of SHFILEINFOA, and the meaning of
        ''' the return value depends on the flags.
        ''' </summary>
        <Runtime.InteropServices.DllImport("Shell32.dll", EntryPoint:="SHGetFileInfoA")> _
        Public Shared Function SHGetFileInfoA( _
            ByVal pszPath As String, _
            ByVal dwFileAttributes As Integer, _
            ByRef psfi As SHFILEINFOA, _
            ByVal cbFileInfo As Integer, _
            ByVal uFlags As Integer) As IntPtr
        End Function

        Private Sub New()
        End Sub

    End Class
End Namespace
