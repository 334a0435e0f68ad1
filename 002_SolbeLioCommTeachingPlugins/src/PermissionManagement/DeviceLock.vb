Imports System.Runtime.InteropServices

Namespace PermissionManagement
  ''' <summary>
  ''' Locks one volume per instance. The volume handle is opened by LockDevice and held until
  ''' UnlockDevice closes it, so the lock and the media removal block last for that whole time.
  ''' </summary>
  Public Class DeviceLock
    Private _DeviceName As String
    Private _IsFloppy As Boolean
    Private LockThread As Threading.Thread

    Public ReadOnly Property DeviceName() As String
      Get
        Return _DeviceName
      End Get
    End Property

    Public ReadOnly Property IsFloppy() As Boolean
      Get
        Return _IsFloppy
      End Get
    End Property

    Public Sub New( _
     ByVal DeviceName As String, _
     ByVal IsFloppy As Boolean)
      _DeviceName = DeviceName
      _IsFloppy = IsFloppy
    End Sub

    Public ReadOnly Property IsLocked() As Boolean
      Get
        Return _IsLocked
      End Get
    End Property
    Public Function LockDevice() As Boolean
      ' A second call while locked returns at once, so no second handle is opened over hVolume.
      If IsLocked Then Return True

      Dim BytesReturned As Integer
      Dim Status As Integer
      Dim access As Integer
      ' The \\.\ prefix opens the volume device itself rather than a file on it. For example, a
      ' DeviceName of "E:" gives "\\.\E:".
      Dim VolumeName As String = "\\.\" & _DeviceName

      'this code will save your app from unwanted system err boxes
      SetErrorMode(SEM_FAILCRITICALERRORS Or SEM_NOOPENFILEERRORBOX)

      access = GENERIC_READ
      access = access Or GENERIC_WRITE

      hVolume = CreateFile( _
      VolumeName, _
      access, _
      FILE_SHARE_READ Or FILE_SHARE_WRITE, _
      New SECURITY_ATTRIBUTES, _
      OPEN_EXISTING, _
      0, _
      0)

      ' An invalid handle (access denied or any other open failure) returns False. _IsLocked
      ' stays False, so a later call tries again from the start.
      If hVolume = New IntPtr(-1) Then Return False

      '===== copy protected floppy code start =====
      Dim Status2 As Integer
      Dim vpmr As _PREVENT_MEDIA_REMOVAL
      Status = 0
      ' Blocks ejecting the media as well as locking the volume, so media that cannot take a
      ' volume lock is still held in the drive.
      vpmr.PreventMediaRemoval = True

      ' The size 4 matches the structure, whose Boolean is marshalled as a 4-byte Win32 BOOL.
      Status2 = DeviceIoControl2( _
          hVolume, _
          IOCTL_STORAGE_MEDIA_REMOVAL, _
          vpmr, _
          4, _
          System.IntPtr.Zero, _
          0, _
          BytesReturned, _
          New OVERLAPPED _
          )
      '===== copy protected floppy code end =====

      Status = DeviceIoControl( _
      hVolume, _
      FSCTL_LOCK_VOLUME, _
      New IntPtr, _
      0, _
      New IntPtr, _
      0, _
      BytesReturned, _
      New OVERLAPPED)

      ' The volume lock fails while other handles are open on the volume. The background thread
      ' keeps retrying, and the method still reports the device as locked.
      If Status <> 1 Then
        'disk alerdy lock. 
        'how many programs may lock a disk? Two? 
        'What I should do in this case?
        'I think this is not a error. 

        LockThread = New Threading.Thread( _
        New System.Threading.ThreadStart(AddressOf Me.LockDeviceThread))

        ' A background thread does not keep the process alive if the lock is never obtained.
        LockThread.IsBackground = True
        'Dont set the thread to higher priority.
        LockThread.Priority = System.Threading.ThreadPriority.Lowest

        LockThread.Start()
      End If

      _IsLocked = True
      Return True
    End Function

    ''' <summary>
    ''' Runs until FSCTL_LOCK_VOLUME succeeds on hVolume, or until UnlockDevice aborts the thread.
    ''' </summary>
    Private Sub LockDeviceThread()
      Dim BytesReturned As Integer
      Dim Status As Integer

      ' The abort from UnlockDevice arrives here as an exception. The empty Catch ends the thread
      ' quietly.
      Try
        ' Status starts at 0, so at least one attempt is made. The loop only ends on a return
        ' value of 1.
        While Status <> 1
          Status = DeviceIoControl( _
          hVolume, _
          FSCTL_LOCK_VOLUME, _
          New IntPtr, _
          0, _
          New IntPtr, _
          0, _
          BytesReturned, _
          New OVERLAPPED)

          ' The short sleep yields the processor between attempts, so the loop does not spin at
          ' full load.
          System.Threading.Thread.Sleep(1)
        End While
      Catch
      End Try
    End Sub

    Public Function UnlockDevice() As Boolean
      Dim BytesReturned As Integer
      Dim Status As Integer

      ' Unlocking a device that is not locked does nothing, and hVolume is not touched.
      If Not IsLocked Then Return True

      'Unlock the drive
      If LockThread IsNot Nothing Then
        If LockThread.IsAlive Then
          Try
            LockThread.Abort()
            LockThread.Join()
          Catch
          End Try
        End If
      End If
      '===== to unlock, not necessary but just for the case of lack of integrity =====
      Dim vMR As _PREVENT_MEDIA_REMOVAL
      vMR.PreventMediaRemoval = False

      ' Releases the volume lock first, then allows the media to be removed again, then closes the
      ' handle.
      Status = DeviceIoControl( _
      hVolume, _
      FSCTL_UNLOCK_VOLUME, _
      New IntPtr, _
      0, _
      New IntPtr, _
      0, _
      BytesReturned, _
      New OVERLAPPED)

      'unprotect floppy code end
      Status = DeviceIoControl2( _
          hVolume, _
          IOCTL_STORAGE_MEDIA_REMOVAL, _
          vMR, _
          4, _
          System.IntPtr.Zero, _
          0, _
          BytesReturned, _
          New OVERLAPPED _
          )

      '===== to unlock, not necessary but just for the case of lack of integrity =====
      Status = CloseHandle(hVolume)
      ' Cleared so that the next LockDevice opens a fresh handle.
      _IsLocked = False
      Return True
    End Function

    Private _IsLocked As Boolean
    Private Declare Unicode Function CreateEvent Lib "kernel32.dll" Alias "CreateEventW" (ByRef lpEventAttributes As SECURITY_ATTRIBUTES, ByVal bManualReset As Integer, ByVal bInitialState As Integer, ByVal lpName As String) As IntPtr
    Private Declare Unicode Function DeviceIoControl Lib "kernel32.dll" Alias "DeviceIoControl" (ByVal hDevice As IntPtr, ByVal dwIoControlCode As Integer, ByRef lpInBuffer As IntPtr, ByVal nInBufferSize As Integer, ByVal lpOutBuffer As IntPtr, ByVal nOutBufferSize As Integer, ByRef lpBytesReturned As Integer, ByRef lpOverlapped As OVERLAPPED) As Integer
    Private Declare Unicode Function DeviceIoControl2 Lib "kernel32.dll" Alias "DeviceIoControl" (ByVal hDevice As IntPtr, ByVal dwIoControlCode As Integer, ByRef lpInBuffer As _PREVENT_MEDIA_REMOVAL, ByVal nInBufferSize As Integer, ByVal lpOutBuffer As IntPtr, ByVal nOutBufferSize As Integer, ByRef lpBytesReturned As Integer, ByRef lpOverlapped As OVERLAPPED) As Integer
    Private Declare Unicode Function CreateFile Lib "kernel32.dll" Alias "CreateFileW" (ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByRef lpSecurityAttributes As SECURITY_ATTRIBUTES, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As Integer) As IntPtr
    Private Declare Function WaitForSingleObject Lib "kernel32.dll" (ByVal hHandle As IntPtr, ByVal dwMilliseconds As Integer) As Integer
    Private Declare Function LockFileEx Lib "kernel32.dll" (ByVal hFile As Integer, ByVal dwFlags As Integer, ByVal dwReserved As Integer, ByVal nNumberOfBytesToLockLow As Integer, ByVal nNumberOfBytesToLockHigh As Integer, ByRef lpOverlapped As OVERLAPPED) As Integer
    Private Declare Function CloseHandle Lib "kernel32.dll" (ByVal hObject As IntPtr) As Integer
    Private Declare Function SetErrorMode Lib "kernel32.dll" (ByVal wMode As Integer) As Integer

    Private Const DBTF_MEDIA = &H1
    Private Const DBTF_NET = &H2
    Private Const ERROR_IO_PENDING = 997
    Private Const BROADCAST_QUERY_DENY = &H424D5144
    Private Const FILE_SHARE_READ = &H1
    Private Const FILE_SHARE_WRITE = &H2
    Private Const GENERIC_READ = &H80000000
    Private Const OPEN_EXISTING = 3
    Private Const INFINITE = -1
    Private Const FILE_FLAG_OVERLAPPED = &H40000000
    Private Const SEM_FAILCRITICALERRORS = &H1 'Windows should not show any critical error message that occurs in the calling process, but return criticalerror to the process.
    Private Const SEM_NOALIGNMENTFAULTEXCEPT = &H4 'Automatically correct data misalignment for instructions that permit it. 
    Private Const SEM_NOGPFAULTERRORBOX = &H2 ' Windows should not display the message box when a general protection (GP) fault occurs. This enables a process to suppress the display of the message box. The process might want to display its own message box or suppress the notification entirely.
    Private Const SEM_NOOPENFILEERRORBOX = &H8000 'Windows should not display the OpenFile dialog box when opening a file fails. This enables a process to suppress the display of the dialog box.
    Private Const LOCKFILE_EXCLUSIVE_LOCK = 2
    Private Const IOCTL_STORAGE_MEDIA_REMOVAL = &H2D4804 ' to protect nonlockable media
    Private Const FSCTL_LOCK_VOLUME = &H90018
    Private Const FSCTL_UNLOCK_VOLUME = &H9001C
    Private Const GENERIC_WRITE = &H40000000

    ''' <summary>
    ''' Valid only between a successful LockDevice and the next UnlockDevice.
    ''' </summary>
    Private hVolume As IntPtr

    Private Const DBT_DEVTYP_VOLUME As Integer = 2
    Private Const DEVICE_NOTIFY_SERVICE_HANDLE As Integer = 1
    Private Const DEVICE_NOTIFY_WINDOW_HANDLE As Integer = 0

    Private Const DBT_CONFIGCHANGECANCELED As Integer = 25
    Private Const DBT_CONFIGCHANGED As Integer = 24
    Private Const DBT_CUSTOMEVENT As Integer = 32774
    Private Const DBT_DEVICEARRIVAL As Integer = 32768
    Private Const DBT_DEVICEQUERYREMOVE As Integer = 32769
    Private Const DBT_DEVICEQUERYREMOVEFAILED As Integer = 32770
    Private Const DBT_DEVICEREMOVECOMPLETE As Integer = 32772
    Private Const DBT_DEVICEREMOVEPENDING As Integer = 32771
    Private Const DBT_DEVICETYPESPECIFIC As Integer = 32773
    Private Const DBT_DEVNODES_CHANGED As Integer = 7
    Private Const DBT_DEVTYP_DEVICEINTERFACE As Integer = 5
    Private Const DBT_DEVTYP_HANDLE As Integer = 6
    Private Const DBT_DEVTYP_OEM As Integer = 0
    Private Const DBT_DEVTYP_PORT As Integer = 3
    Private Const DBT_QUERYCHANGECONFIG As Integer = 23
    Private Const DBT_USERDEFINED As Integer = 65535
    Private Const WM_DEVICECHANGE As Integer = 537

    Public Structure DEV_BROADCAST_HDR
      Dim dbcv_size As Integer
      Dim dbcv_devicetype As Integer
      Dim dbcv_reserved As Integer
      Dim dbcv_unitmask As Integer
      Dim dbcv_flags As Short
    End Structure

    Private Structure _DEV_BROADCAST_HDR
      Dim dbch_size As Integer
      Dim dbch_devicetype As Integer
      Dim dbch_reserved As Integer
    End Structure

    ''' <summary>
    ''' Boolean is marshalled as a 4-byte BOOL, which is the 4-byte buffer passed to
    ''' IOCTL_STORAGE_MEDIA_REMOVAL.
    ''' </summary>
    Private Structure _PREVENT_MEDIA_REMOVAL
      Dim PreventMediaRemoval As Boolean
    End Structure

    Private Structure OVERLAPPED
      Dim ternal As Integer
      Dim ternalHigh As Integer
      Dim offset As Integer
      Dim OffsetHigh As Integer
      Dim hEvent As IntPtr
    End Structure

    Private Structure SECURITY_ATTRIBUTES
      Dim nLength As Integer
      Dim lpSecurityDescriptor As Integer
      Dim bInheritHandle As Integer
    End Structure
  End Class
End Namespace
