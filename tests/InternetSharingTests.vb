Imports System.Net
Imports System.Net.Sockets
Imports Microsoft.Win32
Imports SolbeLio.CommTeaching.Plugins.CommBase
Imports SolbeLio.CommTeaching.Plugins.PermissionManagement
Imports Xunit

''' <summary>
''' The internet sharing: the pupil's service is the internet computer; a set's internet page reaches its proxy
''' and the pupil's browser settings point at it.
''' </summary>
Partial Public Class PermissionManagementTests

    <Fact>
    Public Sub ASetsInternetRightsReachTheProxyOnTheInternetComputer()
        Linked(25058, Sub(Pupil, Teacher, Sock)
                          Dim Free As New TcpListener(IPAddress.Loopback, 0)
                          Free.Start()
                          Dim Port As Integer = CType(Free.LocalEndpoint, IPEndPoint).Port
                          Free.Stop()
                          ' What "Setup der Internetfreigabe" sets when OK is clicked.
                          Teacher.PM.ProxyComputer = "127.0.0.1"
                          Teacher.PM.ProxySettings.EnableProxy = True
                          Teacher.PM.ProxySettings.HTTPListenPort = Port
                          Teacher.PM.RefreshProxySettings()
                          Assert.True(Until(Function() Pupil.PM.MyProxy IsNot Nothing))

                          Dim R As New RightSet With {.Name = "Internet"}
                          R.InternetAccessRights = InternetAccessInfo.FromString("0|0|-1||gesperrt.example|||", "")
                          Teacher.PM.RightSets.Add(R)
                          Dim PCs As New CommSocketList
                          PCs.Add(Sock, "pc1")
                          Teacher.PM.SetRights(PCs, R)
                          ' Until the set's rights, not only the pupil's entry, have arrived.
                          Assert.True(Until(Function() Pupil.PM.MyProxy.GetRightList().Length = 1 AndAlso Pupil.PM.MyProxy.GetRightList()(0).ForbiddenHosts.Contains("gesperrt.example")))
                          Assert.Equal("127.0.0.1", Pupil.PM.MyProxy.GetRightList()(0).RemoteHost)
                          Using Browser As New TcpClient("127.0.0.1", Port)
                              Dim Request() As Byte = Text.Encoding.ASCII.GetBytes("GET http://gesperrt.example/ HTTP/1.1" & vbCrLf & "Host: gesperrt.example" & vbCrLf & vbCrLf)
                              Browser.GetStream().Write(Request, 0, Request.Length)
                              Assert.Contains("Seite gesperrt!", New IO.StreamReader(Browser.GetStream()).ReadToEnd())
                          End Using
                          Assert.True(Until(Function()
                                                Using Key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Internet Settings")
                                                    Return Key IsNot Nothing AndAlso Equals(Key.GetValue("ProxyServer"), "https=127.0.0.1:" & Port & ";http=127.0.0.1:" & Port)
                                                End Using
                                            End Function))
                      End Sub)
    End Sub

End Class
