' Locks every CD-ROM or floppy drive among the logical drives and later releases those locks. Each
' DeviceLock it creates is kept in a shared list for its drive kind. Each lock call adds to that
' list. The matching unlock call releases every held lock and drops the list, so unlocking when
' nothing is locked simply returns.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.IO

Imports SolbeLio.CommTeaching.Plugins.PermissionManagement.Win32

Namespace PermissionManagement
	Public Class VolumeLocking


		#Region "Floppy and CDROM Locking Code"

        Private Shared CDDeviceArray As System.Collections.ArrayList

		Private Declare Ansi Function GetDriveType Lib "kernel32" Alias "GetDriveTypeA" (ByVal nDrive As String) As Integer

		Public Shared Sub LockCDs()

			Dim Drive As String
			Dim Device As DeviceLock

			' Use this to loop all the drives of a particular type
			For Each Drive In Directory.GetLogicalDrives()

				' GetDriveType returns 5 (DRIVE_CDROM) for optical drives. The root path such as
				' "D:\" is trimmed to "D:" before it is handed to DeviceLock.
				If (GetDriveType(Drive) = 5) Then
                    Device = New DeviceLock(Drive.Substring(0, 2), False)
                    Device.LockDevice()
                    ' The list is created lazily and only ever appended to, so calling LockCDs
                    ' twice holds two locks per drive until UnLockCDs runs.
                    If CDDeviceArray Is Nothing Then
                        CDDeviceArray = New System.Collections.ArrayList()
                    End If
                    CDDeviceArray.Add(Device)
				End If
			Next

		End Sub

		Public Shared Sub UnLockCDs()

			Dim Device As DeviceLock

			If CDDeviceArray Is Nothing Then Exit Sub
			For Each Device In CDDeviceArray
				Device.UnlockDevice()
			Next
			' Clearing and setting the list to Nothing lets the next LockCDs start a fresh list.
			CDDeviceArray.Clear()
			CDDeviceArray = Nothing
		End Sub

        Private Shared FloppyDeviceArray As System.Collections.ArrayList
		Public Shared Sub LockFloppys()

			Dim Drive As String
			Dim Device As DeviceLock

			' Use this to loop all the drives of a particular type
			For Each Drive In Directory.GetLogicalDrives()

				' 2 is DRIVE_REMOVABLE, which covers floppy drives and also other media Windows
				' reports as removable.
				If (GetDriveType(Drive) = 2) Then
                    Device = New DeviceLock(Drive.Substring(0, 2), True)
                    Device.LockDevice()
                    If FloppyDeviceArray Is Nothing Then
                        FloppyDeviceArray = New System.Collections.ArrayList()
                    End If
                    FloppyDeviceArray.Add(Device)
				End If
			Next

		End Sub

		Public Shared Sub UnLockFloppys()

			Dim Device As DeviceLock

            If FloppyDeviceArray Is Nothing Then Exit Sub
			For Each Device In FloppyDeviceArray
				Device.UnlockDevice()
			Next
			FloppyDeviceArray.Clear()
            FloppyDeviceArray = Nothing

		End Sub

		#End Region

	End Class
End Namespace
