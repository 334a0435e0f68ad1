Imports SolbeLio.CommTeaching.Plugins.PermissionManagement
Imports SolbeLio.CommTeaching.Plugins.Logging

Namespace Global.SolbeLio.CommTeaching.Proxy
    ''' <summary>
    ''' The proxy of the internet sharing on this computer: it keeps one InternetAccessInfo per pupil
    ''' address (its RemoteHost), which the permission management gives it and saves from it.
    ''' Listening on Settings.HTTPListenPort and handing the pupils' connections to HttpClient belong
    ''' to the proxy's own part, which is not in the build yet.
    ''' </summary>
    Public Class ProxyEngine
        Implements IDisposable

        Private ReadOnly Rights As New Hashtable
        Private ReadOnly Settings As ProxyServerSettings
        Private ReadOnly Logging As LoggingPlugin

        Public Sub New(ByVal Settings As ProxyServerSettings, ByVal Logging As LoggingPlugin)
            Me.Settings = Settings
            Me.Logging = Logging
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

        Public Sub Dispose() Implements IDisposable.Dispose
            SyncLock Rights
                Rights.Clear()
            End SyncLock
        End Sub
    End Class
End Namespace
