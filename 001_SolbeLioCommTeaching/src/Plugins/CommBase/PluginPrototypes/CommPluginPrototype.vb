' Base class for plugins that exchange sendable items over the networking layer. Incoming items
' reach ItemArrival, which subclasses override. Outgoing items go through SendSomething, which
' looks up the base and software plugins by name and chooses sockets according to whether this is
' the admin software.
Imports SolbeLio.CommTeaching.Engine.Networking
Imports SolbeLio.CommTeaching.PluginIFace
Imports System.Net
Imports SolbeLio.CommTeaching.Plugins.SoftWare

Namespace Plugins.CommBase.PluginPrototypes
	Public MustInherit Class CommPluginPrototype
		Inherits Plugin

		Public Overridable ReadOnly Property RequiredOnStudentPCs() As Boolean
			Get
				Return True
			End Get
		End Property

		Public Overridable Sub ItemArrival(ByVal Item As CommNetworking.CommTeachingSendableType, ByVal SenderSocket As CommNetworking.CommSocket)
			'do nothing
		End Sub

		Public Sub SendSomething(ByVal ObjectToSend As CommNetworking.CommTeachingSendableType)
			SendSomething(ObjectToSend, ObjectToSend.Recipient)
		End Sub

		''' <summary>
		''' Silently does nothing when either plugin is not registered or when no usable remote
		''' address can be found. A missing or wildcard Remote falls back to the item's own
		''' Recipient.
		''' </summary>
		Public Sub SendSomething(ByVal ObjectToSend As CommNetworking.CommTeachingSendableType, ByVal Remote As System.Net.IPEndPoint)
			Dim BasePlug As BasePlugin
			If PluginInterface.Contains(BasePlugin.DefaultName) Then
				BasePlug = CType(PluginInterface.GetPlugin(BasePlugin.DefaultName), BasePlugin)
			Else
				Exit Sub
			End If

			Dim Sock As CommNetworking.CommSocket
			Dim SoftPlug As SoftPlugin
			If PluginInterface.Contains(SoftPlugin.DefaultName) Then
				SoftPlug = CType(PluginInterface.GetPlugin(SoftPlugin.DefaultName), SoftPlugin)
			Else
				Exit Sub
			End If

			If Remote Is Nothing OrElse Remote.Address.Equals(IPAddress.Any) Then
				Remote = ObjectToSend.Recipient
			End If
			If Remote Is Nothing OrElse Remote.Address.Equals(IPAddress.Any) Then
				Exit Sub
			End If
			Dim Done As Boolean
			If SoftPlug.IsAdminSoftware Then
				' On the admin side, the item is sent on every connection whose standard endpoint
				' matches, so several matching sockets each receive it.
				For Each Sock In BasePlug.Connections
					If Sock.StandardRemoteEndPoint.Equals(Remote) Then
						Sock.SendSomething(ObjectToSend, Name)
                        Done = True
					End If
				Next
			Else
				' The student side routes everything through the "Teacher" socket. It also sends
				' to targets it has no connection to, unless they are loopback or that socket's
				' own local IP.
				If BasePlug.ContainsComputer("Teacher") Then
					Sock = BasePlug.GetComputer("Teacher")
					If Sock.HasConnection(Remote) Then
						Sock.SendSomething(ObjectToSend, Remote, Name)
                        Done = True
					Else
						If Not IPAddress.IsLoopback(Remote.Address) AndAlso Not Remote.Address.Equals(Sock.LocalIP) Then
							Sock.SendSomething(ObjectToSend, Remote, Name)
						End If
					End If
				End If
			End If
		End Sub
	End Class
End Namespace
