' Resolves the file-system paths of the current user's, the all-users and the default-user start
' menus, choosing a method from Environment.OSVersion.Platform. On NT it uses the framework's
' special-folder lookup and shell32. On other platforms GetVar asks shell32 for a shell folder id
' and turns the returned item list into a path. The Win9x and older-NT fallbacks build the shared
' menus from a known folder: they walk up its parents, append a fixed subfolder named after the
' per-user menu's leaf, and create any missing directories along the way. The class also declares
' token and thread access masks and a public DuplicateTokenEx import.
Imports System.Runtime.InteropServices

Namespace PermissionManagement
    Public NotInheritable Class ShellDirectoryRetriever

        ''' <summary>
        ''' Shell folder ids passed as nFolder. The FLAG_ members lie within FLAG_MASK (&amp;HFF00)
        ''' and are Or-ed onto a folder value, as GetDefaultStartmenu does with STARTMENU Or
        ''' FLAG_CREATE.
        ''' </summary>
        Public Enum eCSIDL As Integer
            DESKTOP = &H0&
            INTERNET = &H1&
            PROGRAMS = &H2&
            CONTROLS = &H3&
            PRINTERS = &H4&
            PERSONAL = &H5&
            FAVORITES = &H6&
            STARTUP = &H7&
            RECENT = &H8&
            SENDTO = &H9&
            BITBUCKET = &HA&
            STARTMENU = &HB&
            MYDOCUMENTS = &HC&
            MYMUSIC = &HD&
            MYVIDEO = &HE&
            DESKTOPDIRECTORY = &H10&
            DRIVES = &H11&
            NETWORK = &H12&
            NETHOOD = &H13&
            FONTS = &H14&
            TEMPLATES = &H15&
            COMMON_STARTMENU = &H16&
            COMMON_PROGRAMS = &H17&
            COMMON_STARTUP = &H18&
            COMMON_DESKTOPDIRECTORY = &H19&
            APPDATA = &H1A&
            PRINTHOOD = &H1B&
            LOCAL_APPDATA = &H1C&
            ALTSTARTUP = &H1D&
            COMMON_ALTSTARTUP = &H1E&
            COMMON_FAVORITES = &H1F&
            INTERNET_CACHE = &H20&
            COOKIES = &H21&
            HISTORY = &H22&
            COMMON_APPDATA = &H23&
            WINDOWS = &H24&
            SYSTEM = &H25&
            PROGRAM_FILES = &H26&
            MYPICTURES = &H27&
            PROFILE = &H28&
            SYSTEMX86 = &H29&
            PROGRAM_FILESX86 = &H2A&
            PROGRAM_FILES_COMMON = &H2B&
            PROGRAM_FILES_COMMONX86 = &H2C&
            COMMON_TEMPLATES = &H2D&
            COMMON_DOCUMENTS = &H2E&
            COMMON_ADMINTOOLS = &H2F&
            ADMINTOOLS = &H30&
            CONNECTIONS = &H31&
            COMMON_MUSIC = &H35&
            COMMON_PICTURES = &H36&
            COMMON_VIDEO = &H37&
            RESOURCES = &H38&
            RESOURCES_LOCALIZED = &H39&
            COMMON_OEM_LINKS = &H3A&
            CDBURN_AREA = &H3B&
            COMPUTERSNEARME = &H3D&
            FLAG_PER_USER_INIT = &H800&
            FLAG_NO_ALIAS = &H1000&
            FLAG_DONT_VERIFY = &H4000&
            FLAG_CREATE = &H8000&
            FLAG_MASK = &HFF00&
        End Enum

        <StructLayout(LayoutKind.Sequential)> Private Structure ITEMIDLIST
            Public mkid As SHITEMID
        End Structure

        <StructLayout(LayoutKind.Sequential)> Private Structure SHITEMID
            Public cb As Integer
            Public abID As Byte
        End Structure

        Private Declare Function SHGetSpecialFolderLocation Lib "shell32.dll" (ByVal hwndOwner As Integer, ByVal nFolder As Integer, ByRef pidl As ITEMIDLIST) As Integer
        Private Declare Function SHGetPathFromIDList Lib "shell32.dll" Alias "SHGetPathFromIDListA" (ByVal pidl As Integer, ByVal pszPath As String) As Integer
        Private Declare Function SHGetSpecialFolderLocationPtr Lib "shell32.dll" Alias "SHGetSpecialFolderLocation" (ByVal hwndOwner As IntPtr, ByVal nFolder As Integer, ByRef ppidl As IntPtr) As Integer
        Private Declare Function SHGetPathFromIDListPtr Lib "shell32.dll" Alias "SHGetPathFromIDListA" (ByVal pidl As IntPtr, ByVal pszPath As String) As Integer
        Private Declare Unicode Function SHGetFolderPath Lib "shell32.dll" Alias "SHGetFolderPathW" (ByVal hwndOwner As IntPtr, ByVal nFolder As Integer, ByVal hToken As IntPtr, ByVal dwFlags As Integer, ByVal pszPath As System.Text.StringBuilder) As Integer

        ''' <summary>
        ''' Writes the folder path into a 256-character buffer pre-filled with Chr(0), then cuts it
        ''' at the first null. If the shell wrote C:\Menu, IndexOf finds the null at 4 and
        ''' Substring(0, 4) returns C:\Menu. With no null, the whole 256-character buffer is
        ''' returned.
        ''' </summary>
        Public Shared Function GetVar(ByVal Var As eCSIDL) As String
            Dim v_IDL As IntPtr = IntPtr.Zero
            Dim v_Res As Integer
            Dim v_Path As String = New String(Chr(0), 256)
            Dim v_Pos As Integer
            v_Res = SHGetSpecialFolderLocationPtr(IntPtr.Zero, Var, v_IDL)
            ' The item list is converted to a path before it is released on the next line, because
            ' SHGetPathFromIDListPtr reads it.
            SHGetPathFromIDListPtr(v_IDL, v_Path)
            ' The shell allocates the item list with its task allocator, so it is released with
            ' FreeCoTaskMem.
            Marshal.FreeCoTaskMem(v_IDL)
            v_Pos = v_Path.IndexOf(Chr(0))
            If v_Pos > -1 Then
                Return v_Path.Substring(0, v_Pos)
            Else
                Return v_Path
            End If
        End Function

        ''' <summary>
        ''' The desired access is typed as TokenPrivs so callers can Or the flags below; the new
        ''' handle comes back through phNewToken.
        ''' </summary>
        Public Declare Function DuplicateTokenEx Lib "Advapi32.dll" ( _
        ByVal hExistingToken As IntPtr, _
        ByVal dwDesiredAccess As TokenPrivs, _
        ByVal lpTokenAttributes As IntPtr, _
        ByVal ImpersonationLevel As Integer, _
        ByVal TokenType As Integer, _
        ByRef phNewToken As IntPtr) _
        As Integer

        ''' <summary>
        ''' Access-right bit flags, each a single power of two, meant to be combined with Or.
        ''' </summary>
        Public Enum TokenPrivs
            TOKEN_ASSIGN_PRIMARY = (&H1)
            TOKEN_DUPLICATE = (&H2)
            TOKEN_IMPERSONATE = (&H4)
            TOKEN_QUERY = (&H8)
            TOKEN_QUERY_SOURCE = (&H10)
            TOKEN_ADJUST_PRIVILEGES = (&H20)
            TOKEN_ADJUST_GROUPS = (&H40)
            TOKEN_ADJUST_DEFAULT = (&H80)
            TOKEN_ADJUST_SESSIONID = (&H100)
        End Enum
        Private Enum UserAccessTokenConstants
            TOKEN_ASSIGN_PRIMARY = (&H1)
            TOKEN_DUPLICATE = (&H2)
            TOKEN_IMPERSONATE = (&H4)
            TOKEN_QUERY = (&H8)
            ''' <summary>
            ''' Combines &amp;H20000 with TOKEN_QUERY (&amp;H8), giving &amp;H20008.
            ''' </summary>
            TOKEN_READ = (&H20000 Or TOKEN_QUERY)
            TOKEN_QUERY_SOURCE = (&H10)
            TOKEN_ADJUST_PRIVILEGES = (&H20)
            TOKEN_ADJUST_GROUPS = (&H40)
            TOKEN_ADJUST_DEFAULT = (&H80)
            TOKEN_ADJUST_SESSIONID = (&H100)
        End Enum

        Private Enum ThreadAccessPriviledges
            THREAD_TERMINATE = (&H1)

            THREAD_SUSPEND_RESUME = (&H2)

            THREAD_GET_CONTEXT = (&H8)

            THREAD_SET_CONTEXT = (&H10)

            THREAD_SET_INFORMATION = (&H20)

            THREAD_QUERY_INFORMATION = (&H40)

            THREAD_SET_THREAD_TOKEN = &H80

            THREAD_IMPERSONATE = &H100

            THREAD_DIRECT_IMPERSONATION = &H200

            THREAD_SYNCHRONISE = &H100000
        End Enum

        ''' <summary>
        ''' Picks the per-user menu by platform: the framework lookup on NT, a Start Menu folder
        ''' under ApplicationData on Unix, and the shell's STARTMENU folder otherwise.
        ''' </summary>
        Public Shared Function GetUserStartmenu() As String
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                ' NT/2000/XP-Style startmenu
                Return Environment.GetFolderPath(Environment.SpecialFolder.StartMenu)
            ElseIf Environment.OSVersion.Platform = PlatformID.Unix Then
                ' No shell folders here: the menu is a folder of links below the application data.
                Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Start Menu")
            Else
                ' Win9x-Style startmenu
                Return GetVar(eCSIDL.STARTMENU)
            End If
        End Function

        ''' <summary>
        ''' LoadLocalStartmenu in StartmenuInfo treats the empty result on Unix as a single per-user
        ''' menu.
        ''' </summary>
        Public Shared Function GetAllUsersStartmenu() As String
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                ' NT-Style startmenu
                Return GetVar(eCSIDL.COMMON_STARTMENU)
            ElseIf Environment.OSVersion.Platform = PlatformID.Unix Then
                ' One menu per user, as on Win9x without profiles.
                Return ""
            Else
                ' Win9x-Style startmenu
                Dim v_Dir As IO.DirectoryInfo = IO.Directory.CreateDirectory(GetVar(eCSIDL.STARTMENU))
                ' Only the leaf name of the per-user menu is kept, so the shared menu gets the
                ' same folder name; CreateDirectory also creates the per-user folder if it is
                ' missing.
                Dim v_Name As String = v_Dir.Name
                ' For example, with the per-user menu at C:\WINDOWS\Start Menu and a system
                ' directory of C:\WINDOWS\SYSTEM, the result is C:\WINDOWS\All Users\Start Menu,
                ' created if absent.
                v_Dir = IO.Directory.CreateDirectory(Environment.SystemDirectory).Parent.CreateSubdirectory("All Users").CreateSubdirectory(v_Name)

                Return v_Dir.FullName
            End If
        End Function

        ''' <summary>
        ''' Returns the default-user menu on NT, creating folders as needed, and an empty string on
        ''' every other platform, Unix included.
        ''' </summary>
        Public Shared Function GetDefaultStartmenu() As String
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                ' NT-Style startmenu
                If Environment.OSVersion.Version.Major >= 6 Then
                    ' The common menu is not below the profiles folder here; the token -1 asks the
                    ' shell for the Default User's own menu, created if missing.
                    Dim v_Buf As New System.Text.StringBuilder(260)
                    ' SHGetFolderPath returns 0 on success, and the 260-character buffer is the
                    ' usual maximum path length. On any other result, or on versions below 6, the
                    ' path is instead derived from the common menu.
                    If SHGetFolderPath(IntPtr.Zero, eCSIDL.STARTMENU Or eCSIDL.FLAG_CREATE, New IntPtr(-1), 0, v_Buf) = 0 Then Return v_Buf.ToString()
                End If
                Dim v_Dir As IO.DirectoryInfo = IO.Directory.CreateDirectory(GetVar(eCSIDL.COMMON_STARTMENU))
                Dim v_Name As String = v_Dir.Name
                ' Goes two levels above the common menu and into Default User with the same leaf
                ' name. For example, C:\Documents and Settings\All Users\Start Menu yields
                ' C:\Documents and Settings\Default User\Start Menu.
                v_Dir = IO.Directory.CreateDirectory(v_Dir.Parent.Parent.FullName).CreateSubdirectory("Default User").CreateSubdirectory(v_Name)

                Return v_Dir.FullName

            Else
                ' Win9x-Style startmenu
                Return ""
            End If
        End Function

    End Class
End Namespace
