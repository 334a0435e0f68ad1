' Downloads a URL into a byte array while a ProgressWindow shows status and percent, and can ask
' for proxy settings through ProxyInfoForm first. Proxy choices may be kept in the shared
' SavedInfo, so later calls with AskForProxy skip the dialog. Any failure clears SavedInfo, so the
' next call asks again. Both overloads return Nothing on cancel or error.
Imports System.Net
Imports System.Net.Sockets
Imports System.Web
Imports System.IO
Imports System.Threading


Namespace GUIExtensions
	Public Class Downloader

		Public Shared Function GetURL(ByVal URL As String, ByVal AskForProxy As Boolean) As Byte()
			' -1 marks the size as unknown until the response's ContentLength says otherwise.
			Return GetURL(URL, AskForProxy, -1)
		End Function

		Public Shared Function GetURL(ByVal URL As String, ByVal AskForProxy As Boolean, ByVal FileSize As Integer) As Byte()
			Dim downloadProgress As ProgressWindow = New ProgressWindow()

			Try
				downloadProgress.SetStatusText("Download wird gestartet")

				Dim request As HttpWebRequest = HttpWebRequest.Create(URL)
				Dim reader As Stream
				Dim totalRead As Integer
				Dim iteration As Integer
				Dim bytesRead As Integer
				Dim documentInBytes As Byte()

				If AskForProxy Then
					'--- Request Proxy configuration
					If SavedInfo Is Nothing Then
						Using proxyInfo As ProxyInfoForm = New ProxyInfoForm()

						If proxyInfo.ShowDialog() = DialogResult.OK Then
							If proxyInfo.chkSaveSettings.Checked Then
								' It is created before the direct-or-proxy choice, so a saved
								' direct connection leaves Host as Nothing, which the saved branch
								' below turns into a plain WebProxy().
								SavedInfo = New ProxyInfo()
							End If

							If Not proxyInfo.DirectlyConnected Then
								request.Proxy = New WebProxy(proxyInfo.Host, proxyInfo.Port)
								request.Proxy.Credentials = New NetworkCredential(proxyInfo.UserName, proxyInfo.UserPass)

								If SavedInfo IsNot Nothing Then
									SavedInfo.Host = proxyInfo.Host
									SavedInfo.UserName = proxyInfo.UserName
									SavedInfo.UserPass = proxyInfo.UserPass
									SavedInfo.Port = proxyInfo.Port
								End If
							Else
								request.Proxy = New WebProxy()
							End If
						Else
							downloadProgress.Close()
							Return Nothing
						End If
						End Using
					Else
						If SavedInfo.Host IsNot Nothing Then
							request.Proxy = New WebProxy(SavedInfo.Host, SavedInfo.Port)
							request.Proxy.Credentials = New NetworkCredential(SavedInfo.UserName, SavedInfo.UserPass)
						Else
							request.Proxy = New WebProxy()
						End If
					End If
				End If

				request.Timeout = 20000

				downloadProgress.SetStatusText("Anfrage wird gesendet")

				' Frees the connection; left open, the third request to the same server waited for one
				' until it timed out.
				Using response As WebResponse = request.GetResponse()

				reader = response.GetResponseStream()

				downloadProgress.SetStatusText("Download läuft...")

				' A usable ContentLength overrides the caller's FileSize, while zero, unknown or
				' too-large lengths keep it.
				If response.ContentLength > 0 AndAlso response.ContentLength < Integer.MaxValue Then
					FileSize = CType(response.ContentLength, Integer)
				End If

				If FileSize = -1 Then
					documentInBytes = New [Byte](8191) {}
				Else
					documentInBytes = New [Byte](FileSize - 1) {}
				End If

				iteration = 1
				bytesRead = 0

				totalRead = 0

				While iteration > 0
					' With an unknown size the buffer grows so that 8192 free bytes follow
					' totalRead before each read; for example, after 8192 bytes it becomes 16384.
					If FileSize = -1 AndAlso totalRead + 8192 > documentInBytes.Length Then
						ReDim Preserve documentInBytes(totalRead + 8192 - 1)
					End If

					If FileSize > -1 Then
						' Reads are capped at the bytes still expected, so the array of exactly
						' FileSize bytes is not overrun.
						If totalRead + 8192 > FileSize Then
							iteration = reader.Read(documentInBytes, totalRead, FileSize - totalRead)
						Else
							iteration = reader.Read(documentInBytes, totalRead, 8192)
						End If
					Else
						iteration = reader.Read(documentInBytes, totalRead, 8192)
					End If

					totalRead += iteration

					downloadProgress.SetStatusText((totalRead \ 1024).ToString() + " KB downgeloadet.")

					If FileSize = -1 Then
						' Without a total, the bar just cycles in steps of 18: 18, 36, 54, 72, 90,
						' 8 and so on.
						bytesRead += 18
						bytesRead = bytesRead Mod 100
					Else
						' CLng keeps totalRead*100 from overflowing Integer; for example, 4096 of
						' 16384 bytes gives 25.
						bytesRead = CType(CLng(totalRead)*100\FileSize, Integer)

						If bytesRead > 100 Then
							bytesRead = 100
						End If
					End If

					downloadProgress.SetProgress(bytesRead)

					' A known size ends the loop once all bytes have arrived; otherwise it ends
					' when Read returns 0.
					If FileSize > -1 AndAlso FileSize - totalRead = 0 Then
						Exit While
					End If
				End While

				If FileSize = -1 Then
					' Trims the 8192-step buffer to the bytes actually read, so zero bytes give an
					' empty array.
					ReDim Preserve documentInBytes(totalRead - 1)
				End If
				End Using

				downloadProgress.Close()

				Return documentInBytes
			Catch e As Exception
				downloadProgress.Close()
				' Dropping the saved proxy settings after any error makes the next AskForProxy
				' call show the dialog again.
				SavedInfo = Nothing
			End Try

			Return Nothing
		End Function

		Private Class ProxyInfo
			Public Host As String

			Public Port As Integer

			Public UserName As String

			Public UserPass As String

		End Class

		Private Shared SavedInfo As ProxyInfo
	End Class
End Namespace
