Imports SolbeLio.CommTeaching.Plugins.PermissionManagement
Imports SolbeLio.CommTeaching.Plugins.Logging
Imports System.Net
Imports System.Net.Sockets

Namespace Global.SolbeLio.CommTeaching.Proxy
    ''' <summary>
    ''' The proxy of the internet sharing on this computer: it keeps one InternetAccessInfo per pupil
    ''' address (its RemoteHost), which the permission management gives it and saves from it. While
    ''' Settings.EnableProxy is set it listens on Settings.HTTPListenPort and hands each browser's
    ''' connection to an HttpClient with the rights of the browser's address (a computer without
    ''' rights of its own goes unfiltered), through the upstream proxy when Settings.UseProxy.
    ''' </summary>
    Public Class ProxyEngine
        Implements IDisposable

        Private ReadOnly Rights As New Hashtable
        Private ReadOnly Settings As ProxyServerSettings
        Private ReadOnly Logging As LoggingPlugin
        Private Listener As TcpListener
        Private ReadOnly Clients As New ArrayList

        Public Sub New(ByVal Settings As ProxyServerSettings, ByVal Logging As LoggingPlugin)
            Me.Settings = Settings
            Me.Logging = Logging
            If Settings Is Nothing OrElse Not Settings.EnableProxy Then Exit Sub
            Try
                Listener = New TcpListener(IPAddress.Any, Settings.HTTPListenPort)
                Listener.Start()
                Listener.BeginAcceptSocket(AddressOf OnAccept, Listener)
            Catch ex As SocketException
                Listener = Nothing
                If Logging IsNot Nothing Then Logging.Log(LoggingPlugin.ErrorImportance.Warning, LoggingPlugin.ErrorType.FuntionNotAvaiable, LoggingPlugin.ErrorSource.Plugin, "Die Internetfreigabe konnte den Port " & Settings.HTTPListenPort & " nicht öffnen: " & ex.Message, "Wählen Sie unter ""Setup der Internetfreigabe"" einen anderen Port.", 0, "Rechtemanagement", "")
            End Try
        End Sub

        Private Sub OnAccept(ByVal ar As IAsyncResult)
            Dim Source As TcpListener = CType(ar.AsyncState, TcpListener)
            Dim Accepted As Socket
            Try
                Accepted = Source.EndAcceptSocket(ar)
                Source.BeginAcceptSocket(AddressOf OnAccept, Source)
            Catch
                Exit Sub
            End Try
            Dim Address As String = CType(Accepted.RemoteEndPoint, IPEndPoint).Address.ToString
            Dim Right As InternetAccessInfo
            SyncLock Rights
                Right = CType(Rights(Address), InternetAccessInfo)
            End SyncLock
            If Right Is Nothing Then Right = InternetAccessInfo.FromString("", Address)
            Dim Relay As IPEndPoint = Nothing
            If Settings.UseProxy Then
                Try
                    Relay = New IPEndPoint(Dns.GetHostAddresses(Settings.HTTPProxyAddress)(0), Settings.HTTPPort)
                Catch
                End Try
            End If
            Dim NewClient As New HttpClient(Settings.UseProxy, Relay, Accepted, AddressOf Remove, Right)
            SyncLock Clients
                Clients.Add(NewClient)
            End SyncLock
            NewClient.StartHandshake()
        End Sub

        Private Sub Remove(ByVal Client As Client)
            SyncLock Clients
                Clients.Remove(Client)
            End SyncLock
        End Sub

        ''' <summary>
        ''' Sets the rights of the pupil at Right.RemoteHost, replacing earlier ones.
        ''' </summary>
        Public Sub AddRight(ByVal Right As InternetAccessInfo)
            SyncLock Rights
                Rights(Right.RemoteHost) = Right
            End SyncLock
        End Sub

        Public Function GetRightList() As InternetAccessInfo()
            SyncLock Rights
                Dim Result(Rights.Count - 1) As InternetAccessInfo
                Rights.Values.CopyTo(Result, 0)
                Return Result
            End SyncLock
        End Function

        ''' <summary>
        ''' Stops listening and ends every open connection.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If Listener IsNot Nothing Then Listener.Stop()
            Listener = Nothing
            Dim Open() As Object
            SyncLock Clients
                Open = Clients.ToArray
            End SyncLock
            For Each C As Client In Open
                C.Dispose()
            Next
            SyncLock Rights
                Rights.Clear()
            End SyncLock
        End Sub
    End Class
End Namespace
