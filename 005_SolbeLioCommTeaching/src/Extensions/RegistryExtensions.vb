Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Namespace Extensions

Public Module RegistryExtensions

    'Converts a SID structure (Security identifier)
    'to its textual form.
    Private Declare Function GetTextualSid Lib "HookDLL.dll" Alias "GetTextualSid" _
                            (ByVal Psid As IntPtr, _
                            <MarshalAs(UnmanagedType.VBByRefStr)> ByRef SID As String, _
                            ByRef cbSid As Int32) As Boolean

    Private Const ERROR_INSUFFICIENT_BUFFER As Int32 = 122
    Private Declare Function GetTokenInformation Lib "advapi32.dll" _
            (ByVal TokenHandle As IntPtr, _
            ByVal TokenInformationClass As Int16, _
            ByVal TokenInformation As IntPtr, _
            ByVal TokenInformationLength As Int32, _
            ByRef ReturnLength As Int32) As Int32
    Private Const TokenUser As Int32 = 1
    Private Declare Function CloseHandle Lib "kernel32.dll" (ByVal hObject As IntPtr) As Int32

    'Returns the SID of the user given an access token in text format
    <Runtime.CompilerServices.Extension()> Public Function GetSid(ByVal UserToken As IntPtr) As String
        Dim res As Int32
        Dim BufferLength As Int32

        If UserToken.Equals(IntPtr.Zero) Then Return Nothing

        'Determine how large the buffer lenth is to hold the data.
        'Will fail because zero length buffer was passed, so continue.
        res = GetTokenInformation(UserToken, TokenUser, IntPtr.Zero, 0, BufferLength)

        If res <> 0 Then
            Return Nothing
        End If
        If BufferLength = 0 OrElse Runtime.InteropServices.Marshal.GetLastWin32Error <> ERROR_INSUFFICIENT_BUFFER Then
            Return Nothing 'get called failed
        End If

        'Create a new block of  memory to hold the TOKENUSER structure
        Dim TokenInfo(BufferLength - 1) As Byte
        Dim TokenHandle As GCHandle
        TokenHandle = GCHandle.Alloc(TokenInfo, Runtime.InteropServices.GCHandleType.Pinned)

        'Lock down the struct so it doesn't move around in memory.
        'Then call the GetTokenInfo method to get the TokenUser
        'structure in the TokenInfo() memory block.

        res = GetTokenInformation(UserToken, TokenUser, TokenHandle.AddrOfPinnedObject, _
                                  BufferLength, BufferLength)
        If res = 0 Then
            TokenHandle.Free()
            Return Nothing 'GetInfo Failed
        End If
        TokenHandle.Free()

        'Use the TokenUser structure which is essentially reading in the contents of a 32 bit pointer.
        Dim SidPointer As IntPtr

        'Use the first 4 bytes of the Tokeninfo array as an IntPtr (just like before, just read a 32 bit pointer).
        'This will point to a SID structure.
        SidPointer = New IntPtr(BitConverter.ToInt32(TokenInfo, 0))

        Dim SID As String
        'Get the SID (textual) for the SID structure that SidPointer points to.
        SID = New String(Chr(0), 1024)
        If GetTextualSid(SidPointer, SID, 1024) = True Then
            'get sid completed successfully
            Return SID.TrimEnd(CChar(Chr(0)))
        End If
        Return Nothing
    End Function

    'Returns an return a Registry Key that can be written and read 
    'to on behalf of a user. The UserToken is used to derive
    'the Sid, which identifies the user uniquely and is used
    'to open that sub keys that the user has permission to load into
    'the registry
    <Runtime.CompilerServices.Extension()> Public Function GetRegKeyForUser(ByVal UserToken As IntPtr) As RegistryKey
        If UserToken.Equals(IntPtr.Zero) OrElse Environment.OSVersion.Platform <> PlatformID.Win32NT Then
            Return Registry.CurrentUser
        End If

        Dim sid As String
        sid = GetSid(UserToken)

        If sid Is Nothing Then Return Nothing
        'Will return nothing, a null refernce if it is an invalid user token
        Return Registry.Users.OpenSubKey(sid, True) 'open a registry key for reading and writing
    End Function

End Module

End Namespace
