Option Strict On

Imports SolbeLio.CommTeaching.PluginIFace
Imports SolbeLio.CommTeaching.Plugins
Imports SolbeLio.CommTeaching.Engine.Networking
Imports SolbeLio.CommTeaching.Plugins.CommBase.PluginPrototypes
Imports SolbeLio.CommTeaching.Docking
Imports SolbeLio.CommTeaching.Engine.Instance
Imports System.Windows.Forms
Imports System.IO
Imports System.Drawing
Imports SolbeLio.CommTeaching.GUIExtensions
Imports SolbeLio.CommTeaching.Engine
Imports SolbeLio.CommTeaching.Plugins.SoftWare.GUI

Namespace Plugins.SoftWare
	''' <summary>
	''' Links plugins to the host application. Most public methods only raise a matching event for a
	''' host handler to carry out, and ByRef event parameters bring answers back to the caller. The
	''' class also shows balloon dialogs. It keeps the teacher's and the pupils' plugin sets in step
	''' over the network through ApplyList, Missing, plugin-file and Success messages.
	''' </summary>
	Public NotInheritable Class SoftPlugin
		Inherits CommPluginPrototype

		Public Overrides ReadOnly Property GUIName() As String
			Get
				Return "Softwareplugin"
			End Get
		End Property

		Public Overrides ReadOnly Property Description() As String
			Get
				Return "Bietet Ansteuerungs- Funktionen für die Software und liefert Informationen über die Software"
			End Get
		End Property

		''' <summary>
		''' Cancel is ByRef, so a handler can set it to True and the caller of
		''' FireBeforeBrowserNavigate sees that choice once the call returns.
		''' </summary>
		Public Event BeforeBrowserNavigate(ByVal DestURL As String, ByRef Cancel As Boolean)
		Public Sub FireBeforeBrowserNavigate(ByVal DestURL As String, ByRef Cancel As Boolean)
			RaiseEvent BeforeBrowserNavigate(DestURL, Cancel)
		End Sub

		Public Event OnDoShowSoftware(ByVal Show As Boolean)
		Public Sub ShowSoftware(ByVal Show As Boolean)
			RaiseEvent OnDoShowSoftware(Show)
		End Sub

		Private _CurrentUserToken As IntPtr
		Public Property CurrentUserToken() As IntPtr
			Get
				Return _CurrentUserToken
			End Get
			Set(ByVal Value As IntPtr)
				_CurrentUserToken = Value
			End Set
		End Property

		Private _CurrentUser As String
		''' <summary>
		''' The setter raises CurrentUserChanged only when the name differs. Setting the same name
		''' twice raises the event once. Because VB string comparison treats Nothing like "",
		''' setting "" while the field is still Nothing raises nothing.
		''' </summary>
		Public Property CurrentUser() As String
			Get
				Return _CurrentUser
			End Get
			Set(ByVal Value As String)
				If _CurrentUser <> CStr(Value) Then
					_CurrentUser = Value
					RaiseEvent CurrentUserChanged(_CurrentUser)
				End If
			End Set
		End Property

		''' <summary>
		''' This is fixed by the constructor and has no setter.
		''' </summary>
		Private _InService As Boolean
		Public ReadOnly Property InService() As Boolean
			Get
				Return _InService
			End Get
		End Property

		Private _IsAdminSoftware As Boolean
		Public ReadOnly Property IsAdminSoftware() As Boolean
			Get
				Return _IsAdminSoftware
			End Get
		End Property

		Public Event OnSaveUser()
		Public Sub SaveCurrentConfig()
			RaiseEvent OnSaveUser()
		End Sub

		Public Event SuspendRequested(ByRef DoSuspend As Boolean)
		Public Event LogoffRequested(ByRef DoLogoff As Integer)
		''' <summary>
		''' Shadows hides the base class member of this name, so handlers attached through a
		''' SoftPlugin reference get this event, raised by OnInstallSuccess.
		''' </summary>
		Public Shadows Event InstallSuccess(ByVal KeyUpdated As String)

		''' <summary>
		''' The result starts as True and goes to each handler ByRef, so any handler can veto the
		''' suspend by setting it to False. With no handler attached, the answer is True.
		''' </summary>
		Public Function DoSuspend() As Boolean
			DoSuspend = True
			RaiseEvent SuspendRequested(DoSuspend)
		End Function

		''' <summary>
		''' The default answer is 1. Handlers may overwrite it through the ByRef argument, and the
		''' last handler to write wins.
		''' </summary>
		Public Function DoLogoff() As Integer
			DoLogoff = 1
			RaiseEvent LogoffRequested(DoLogoff)
		End Function

		Public Sub OnInstallSuccess(ByVal KeyUpdated As String)
			RaiseEvent InstallSuccess(KeyUpdated)
		End Sub

		''' <summary>
		''' No code in this class reads or writes this counter.
		''' </summary>
		Private CTsConnected As Integer = 0

		Public Event SoftwareLoaded()
		Public Sub OnSoftwareLoaded()
			RaiseEvent SoftwareLoaded()
		End Sub

		Private _UIIsAvailable As Boolean
		Public ReadOnly Property UIIsAvailable() As Boolean
			Get
				Return _UIIsAvailable
			End Get
		End Property

		Public Event ConfigAvailabilityChanged(ByVal IsAvailable As Boolean)

		Public Event BeforeConfigSave()
		Public Sub OnBeforeConfigSave()
			RaiseEvent BeforeConfigSave()
		End Sub

		Public Event IconStateChanged(ByVal IsVisible As Boolean)
		Public Sub OnIconStateChanged(ByVal IsVisible As Boolean)
			RaiseEvent IconStateChanged(IsVisible)
		End Sub

		Public Event UIStateChanged(ByVal UIAvailable As Boolean)
		''' <summary>
		''' The field is stored before the event is raised, so handlers that read UIIsAvailable
		''' already see the new state.
		''' </summary>
		Public Sub OnUIStateChanged(ByVal UIAvailable As Boolean)
			_UIIsAvailable = UIAvailable


			RaiseEvent UIStateChanged(UIAvailable)
		End Sub


		''' <summary>
		''' Shared, so code can get the plugin's name without an instance. ShowTipBalloon also uses
		''' it as the config section under which "don't show again" flags are kept.
		''' </summary>
		Public Overloads Shared ReadOnly Property DefaultName() As String
			Get
				Return "SolbeLio.CommTeaching.Plugins.SoftWare.SoftPlugin"
			End Get
		End Property
		Public Overloads Overrides ReadOnly Property Name() As String
			Get
				Return SoftPlugin.DefaultName
			End Get
		End Property

		''' <summary>
		''' IsAdminSoft marks the teacher side. ItemArrival uses it to decide which half of the
		''' plugin-sync exchange this instance runs.
		''' </summary>
		Public Sub New(ByVal IsAdminSoft As Boolean, ByVal InService As Boolean)
			_IsAdminSoftware = IsAdminSoft
			_InService = InService
		End Sub

		Public Event CurrentUserChanged(ByVal NewUser As String)

		Public Event OnGetAdminForm(ByRef t As System.Windows.Forms.Form)
		''' <summary>
		''' The function's own return variable is passed ByRef to the handlers, so the form a
		''' handler assigns becomes the result. With no handler, the result is Nothing.
		''' </summary>
		Public Function GetAdminForm() As System.Windows.Forms.Form
			RaiseEvent OnGetAdminForm(GetAdminForm)
		End Function

		''' <summary>
		''' This goes through the CurrentUser setter, so CurrentUserChanged fires only if the name
		''' actually changes.
		''' </summary>
		Public Sub OnCurrentUserChanged(ByVal NewUser As String)
			CurrentUser = NewUser
		End Sub

		Public Event OnCheckAdminPassword(ByRef Success As Boolean)
		''' <summary>
		''' A handler reports success by setting the ByRef return value. With no handler the check
		''' returns False.
		''' </summary>
		Public Function CheckAdminPassword() As Boolean
			RaiseEvent OnCheckAdminPassword(CheckAdminPassword)
		End Function

		Public Sub ShowInfoBalloon(ByVal BalloonText As String, ByVal BlockingCall As Boolean)
			Dim nBall As New GUIExtensions.Balloon(BalloonText, "Info")
			Dim screenBounds As Rectangle = Screen.PrimaryScreen.Bounds
			' The balloon is placed near the screen centre. On a 1920x1080 primary screen the
			' position is (960-150, 540+100) = (810, 640).
			Dim Location As Point = New Point((screenBounds.Width \ 2) - 150, (screenBounds.Height \ 2) + 100)

			' A blocking call shows the balloon modally and returns only after it closes.
			' Otherwise Show returns at once and the balloon stays open on its own.
			If BlockingCall = True Then
				nBall.SetPosition(Location)
				nBall.ShowDialog()
			Else
				nBall.SetPosition(Location)
				nBall.Show()
			End If
		End Sub
		Public Sub ShowInfoBalloon(ByVal Content As DockChild, ByVal BlockingCall As Boolean)
			' The size is taken from the content's MainForm, not from the DockChild itself. It
			' sizes the balloon below.
			Dim partsize As Drawing.Size = Content.MainForm.Size
			Dim nBall As New GUIExtensions.Balloon(Content, Content.Text)
			Dim screenBounds As Rectangle = Screen.FromControl(Content).Bounds
			Dim Location As Point = New Point((screenBounds.Width \ 2) - partsize.Width, ((screenBounds.Height \ 2) + (partsize.Height)) - 30)

			With nBall
				.StartPosition = FormStartPosition.CenterParent
				.Origin = GUIExtensions.Balloon.eAnchorPoint.LeftBottom
				' The balloon grows by 20x64 around the content, so a 300x200 part gives a 320x264
				' balloon.
				.Size = partsize + New Drawing.Size(20, 64)
			End With

			If BlockingCall = True Then
				nBall.ShowDialog()
			Else
				nBall.Show()
			End If
		End Sub

		Public Event OnDoShowBrowser(ByVal Url As String)
		Public Sub ShowBrowser(ByVal Url As String)
			RaiseEvent OnDoShowBrowser(Url)
		End Sub

		Public Event OnDoHideMDIBrowser()
		Public Sub HideMDIBrowser()
			RaiseEvent OnDoHideMDIBrowser()
		End Sub

		''' <summary>
		''' DockedForm is 0, MDIChild 1, Menu 2 and OptionContent 4, so 3 is never used. Each alias
		''' equals one of these four values, so a handler that switches on the value treats, for
		''' example, MainForm and Dock exactly like MDIChild.
		''' </summary>
		Enum ContentTypeEnum
			''' <summary>
			''' A complete form which has its contentarea cleared and its window style to none. 
			''' It can be docked inside the MDI panel 
			''' </summary>
			DockedForm

			''' <summary>
			''' A MDIChildForm docked inside the MDI panel 
			''' </summary>
			MDIChild

			''' <summary>
			''' A static menu item 
			''' </summary>
			Menu

			''' <summary>
			''' Only an UserControl which is stored in the OptionsTabs-List 
			''' </summary>
			OptionContent = 4

			' The names the host and the plugins use for the same four kinds.
			Form = DockedForm : Documentation = DockedForm
			MDIForm = MDIChild : Dock = MDIChild : Plugin = MDIChild : MainForm = MDIChild : ContentView = MDIChild : Normal = MDIChild
			MenuItem = Menu
			OptionsContent = OptionContent : OptionPanel = OptionContent
		End Enum
		Public Event OnDoAddContent(ByVal ContentType As ContentTypeEnum, ByVal Content As Object)
		''' <summary>
		''' The content type and object go unchanged to the host handler, which decides where the
		''' content is placed.
		''' </summary>
		Public Sub AddContent(ByVal ContentType As ContentTypeEnum, ByVal Content As Object)
			RaiseEvent OnDoAddContent(ContentType, Content)
		End Sub

		Public Function ShowTipBalloon(ByVal Title As String, ByVal Text As String, ByVal Icon As SoftWare.GUI.IconConstants) As DialogResult
			' This overload leaves "don't show again" unchecked at first.
			Return ShowTipBalloon(Title, Text, Icon, False)
		End Function
		Public Function ShowTipBalloon(ByVal Title As String, ByVal Text As String, ByVal Icon As SoftWare.GUI.IconConstants, ByVal InitiallyDontShowAgainChecked As Boolean) As DialogResult
			Dim result As Byte()
			' The tip's title is the config key, so two tips with the same title share one "don't
			' show again" flag. Any stored value, not only {1}, stops the tip from showing.
			LoadFromConfig(result, SoftPlugin.DefaultName, Title)
			' If the tip was suppressed, this If is skipped and the function ends without a
			' Return. It then yields the default DialogResult.None.
			If result Is Nothing Then
				Dim Content As New SoftWare.GUI.TipForm(Icon, Text)

				Content.CheckBox1.Checked = InitiallyDontShowAgainChecked

				Dim Balloon As New GUIExtensions.Balloon(Content, Title)
				Balloon.StartPosition = FormStartPosition.CenterScreen
				Balloon.Origin = GUIExtensions.Balloon.eAnchorPoint.RightBottom

				Dim resultx As DialogResult = Balloon.ShowDialog()
				' The flag is written only after the modal balloon closes. Ticking the box means
				' the next call with this Title finds data and skips the balloon.
				If Content.CheckBox1.Checked = True Then SaveIntoConfig(SoftPlugin.DefaultName, Title, New Byte() {1})
				Return resultx
			End If
		End Function
		''' <summary>
		''' This works like the text overload, but the tip body is the DockChild's MainForm instead
		''' of a text label.
		''' </summary>
		Public Function ShowTipBalloon(ByVal Title As String, ByVal Content As DockChild, ByVal Icon As SoftWare.GUI.IconConstants, ByVal InitiallyDontShowAgainChecked As Boolean) As DialogResult
			Dim result As Byte()
			LoadFromConfig(result, SoftPlugin.DefaultName, Title)
			If result Is Nothing Then

				Dim TipForm As New SoftWare.GUI.TipForm(Icon, Content.MainForm)

				TipForm.CheckBox1.Checked = InitiallyDontShowAgainChecked

				Dim Balloon As New GUIExtensions.Balloon(TipForm, Title)
				Balloon.StartPosition = FormStartPosition.CenterScreen
				Balloon.Origin = GUIExtensions.Balloon.eAnchorPoint.RightBottom

				Dim resultx As DialogResult = Balloon.ShowDialog()
				If TipForm.CheckBox1.Checked = True Then SaveIntoConfig(SoftPlugin.DefaultName, Title, New Byte() {1})
				Return resultx
			End If
		End Function
		''' <summary>
		''' This overload never reads or writes config. The checkbox is hidden, and the label grows
		''' by the checkbox height so the text takes over the freed space.
		''' </summary>
		Public Shared Function ShowTipBalloonWithoutCheck(ByVal Title As String, ByVal Text As String, ByVal Icon As SoftWare.GUI.IconConstants) As DialogResult
			Dim TipForm As New SoftWare.GUI.TipForm(Icon, Text)
			TipForm.CheckBox1.Visible = False
			TipForm.Label1.Height += TipForm.CheckBox1.Height

			Dim Balloon As New GUIExtensions.Balloon(TipForm, Title)
			Balloon.StartPosition = FormStartPosition.CenterScreen
			Balloon.Origin = GUIExtensions.Balloon.eAnchorPoint.RightBottom

			Dim result As DialogResult = Balloon.ShowDialog()
			Return result
		End Function
		Public Event OnDoRemoveContent(ByVal ContentType As ContentTypeEnum, ByVal Content As Object)
		Public Sub RemoveContent(ByVal ContentType As ContentTypeEnum, ByVal Content As Object)
			RaiseEvent OnDoRemoveContent(ContentType, Content)
		End Sub

		Public Event OnDoResetAppTitle()
		Public Sub ResetAppTitle()
			RaiseEvent OnDoResetAppTitle()
		End Sub

		Public Event OnDoResetStatusText()
		Public Sub DoResetStatusText()
			RaiseEvent OnDoResetStatusText()
		End Sub

		Public Event OnDoGetApplicationPath(ByRef Path As String)
		Public Function GetApplicationPath() As String
			RaiseEvent OnDoGetApplicationPath(GetApplicationPath)
		End Function

		Public Event OnDoRemoveFromGlobalConfig(ByVal Name As String, ByVal objkey As String)
		Public Sub RemoveFromGlobalConfig(ByVal Name As String, ByVal objkey As String)
			RaiseEvent OnDoRemoveFromGlobalConfig(Name, objkey)
		End Sub

		Public Event OnDoLoadFromGlobalConfig(ByRef Data As Byte(), ByVal Name As String, ByVal Key As String)
		''' <summary>
		''' Data is ByRef and stays as the caller passed it unless a handler fills it in.
		''' ShowTipBalloon relies on it staying Nothing when no value is stored.
		''' </summary>
		Public Sub LoadFromGlobalConfig(ByRef Data As Byte(), ByVal Name As String, ByVal Key As String)
			RaiseEvent OnDoLoadFromGlobalConfig(Data, Name, Key)
		End Sub

		Public Event OnDoSaveIntoGlobalConfig(ByVal Name As String, ByVal objkey As String, ByVal Data As Byte())
		Public Sub SaveIntoGlobalConfig(ByVal Name As String, ByVal Key As String, ByVal Data As Byte())
			RaiseEvent OnDoSaveIntoGlobalConfig(Name, Key, Data)
		End Sub

		Public Event OnDoRemoveFromConfig(ByVal Name As String, ByVal objkey As String)
		Public Sub RemoveFromConfig(ByVal Name As String, ByVal objkey As String)
			RaiseEvent OnDoRemoveFromConfig(Name, objkey)
		End Sub

		Public Event OnDoLoadFromConfig(ByRef Data As Byte(), ByVal Name As String, ByVal objkey As String)
		''' <summary>
		''' This has the same ByRef contract as LoadFromGlobalConfig. A Nothing result is read as
		''' "no entry".
		''' </summary>
		Public Sub LoadFromConfig(ByRef Data As Byte(), ByVal Name As String, ByVal Key As String)
			RaiseEvent OnDoLoadFromConfig(Data, Name, Key)
		End Sub

		Public Event OnDoSaveIntoConfig(ByVal Name As String, ByVal objkey As String, ByVal data As Byte())
		Public Sub SaveIntoConfig(ByVal Name As String, ByVal Key As String, ByVal Data As Byte())
			RaiseEvent OnDoSaveIntoConfig(Name, Key, Data)
		End Sub

		Public Event OnDoSetAppTitle(ByVal NewTitle As String)
		Public Sub SetAppTitle(ByVal NewTitle As String)
			RaiseEvent OnDoSetAppTitle(NewTitle)
		End Sub

		Public Event OnDoSetStatusText(ByVal NewText As String)
		Public Sub SetStatusText(ByVal NewText As String)
			RaiseEvent OnDoSetStatusText(NewText)
		End Sub

		''' <summary>
		''' This holds the connection-owning plugin while it is loaded. OnOtherPluginInserted sets
		''' it, and OnOtherPluginBeforeRemove clears it. DistributePlugins sends nothing while it is
		''' Nothing.
		''' </summary>
		Private BasePlugin As CommBase.BasePlugin
		Public Overrides Sub OnOtherPluginInserted(ByVal Plugin As PluginIFace.Plugin)
			If TypeOf (Plugin) Is CommBase.BasePlugin Then
				BasePlugin = DirectCast(Plugin, CommBase.BasePlugin)
			End If
		End Sub

		Public Overrides Sub OnOtherPluginBeforeRemove(ByVal Plugin As PluginIFace.Plugin)
			If Plugin Is BasePlugin Then
				BasePlugin = Nothing
			End If
		End Sub

		''' <summary>
		''' This is the teacher side. It builds a semicolon-terminated list such as "A;B;" of the
		''' plugins pupils must run. That means every plugin that is not a CommPluginPrototype, plus
		''' those marked RequiredOnStudentPCs. It then sends the list as an ApplyList command to
		''' every open connection.
		''' </summary>
		Public Sub DistributePlugins(ByVal Plugins As IDictionary)
			Dim CurPlugin As PluginIFace.Plugin
			Dim ListPlug As String
			For Each CurPlugin In Plugins.Values
				If TypeOf CurPlugin Is CommPluginPrototype = False OrElse DirectCast(CurPlugin, CommPluginPrototype).RequiredOnStudentPCs = True Then
					ListPlug &= CurPlugin.Name & ";"
				End If
			Next
			' The list is built before this check but sent only when BasePlugin is present,
			' because the sockets come from BasePlugin.Connections.
			If BasePlugin Is Nothing Then Exit Sub
			Dim Connections As CommBase.CommSocketList = BasePlugin.Connections

			Dim sock As CommNetworking.CommSocket
			For Each sock In Connections.Values
				sock.SendSomething(CommNetworking.Command.FromData("ApplyList", "", Me.Name, Now, _
			   CommNetworking.Args.FromData(New CommNetworking.Argument() {CommNetworking.Argument.FromData("Plugins", ListPlug)}), True, ""), Me.Name)
			Next
		End Sub

		''' <summary>
		''' The sync exchange runs like this. The teacher's ApplyList makes a pupil drop the plugins
		''' not listed and answer Missing with the names it lacks. The teacher then sends each
		''' missing plugin's assembly file as CommData. The pupil writes and loads each file and
		''' answers Success after the item flagged Reply, and the teacher then raises
		''' InstallSuccess.
		''' </summary>
		Public Overrides Sub ItemArrival(ByVal Item As CommNetworking.CommTeachingSendableType, ByVal SenderSocket As CommNetworking.CommSocket)


			If TypeOf (Item) Is CommNetworking.Command Then
				Dim Command As CommNetworking.Command = DirectCast(Item, CommNetworking.Command)
				' Only a pupil instance acts on ApplyList. A teacher ignores it.
				If Command.CommandCode = "ApplyList" AndAlso Not IsAdminSoftware Then
					Dim ListPlug As String = Command.Arguments("Plugins").Value.ToString
					' The trailing separator is stripped so Split gives no empty last entry:
					' "A;B;" becomes "A;B" and then {"A","B"}. An empty list gives a zero-length
					' array, so every plugin becomes a candidate for removal.
					If ListPlug.EndsWith(";") Then ListPlug = ListPlug.Substring(0, ListPlug.Length - 1)
					Dim PlugArr As String()


					If ListPlug = "" Then
						ReDim PlugArr(-1)
					Else
						PlugArr = Split(ListPlug, ";")
					End If


					Dim MissingPlugs As String
					Dim CurPlugin As PluginIFace.Plugin

					' This collects, by name, every loaded plugin whose name is not in the
					' teacher's list. These are the ones removed below.
					Dim myDictionary As New SortedList
					For Each CurPlugin In CType(PluginInterface.GetPlugins(), SortedList).Values
						If Array.IndexOf(PlugArr, CurPlugin.Name) = -1 Then
							myDictionary.Add(CurPlugin.Name, CurPlugin)
						End If
					Next

					Dim NeedsPlugin As String
					' Each required name is looked up among the loaded plugins. The ones not found
					' are joined as "X;Y;" for the Missing reply.
					For Each NeedsPlugin In PlugArr
						Dim PluginFound As Boolean = False
						For Each CurPlugin In PluginInterface.Plugins
							If CurPlugin.Name = NeedsPlugin Then PluginFound = True
						Next
						If PluginFound = False Then
							MissingPlugs &= NeedsPlugin & ";"
						End If
					Next


					For Each CurPlugin In myDictionary.Values
						'Never remove BasePlugin, this Plugin and the LoggingPlugin
						If TypeOf (CurPlugin) Is CommBase.BasePlugin Then Continue For
						If TypeOf (CurPlugin) Is SoftPlugin Then Continue For
						If TypeOf (CurPlugin) Is Logging.LoggingPlugin Then Continue For
						PluginInterface.RemovePlugin(CurPlugin.Name)
					Next

					' The Missing reply goes back over the socket the ApplyList came in on,
					' addressed to the command's sender, even when no plugin is missing.
					SenderSocket.SendSomething(Command.FromData("Missing", _
						"", Me.Name, Now, _
						  CommNetworking.Args.FromData(New CommNetworking.Argument() {CommNetworking.Argument.FromData("MissingPlugs", MissingPlugs)}), True, ""), Command.Sender, Me.Name)


				ElseIf Command.CommandCode = "Missing" Then
					Dim Missing As String = Command.Arguments("MissingPlugs").Value.ToString
					' An empty Missing list means the pupil already has every required plugin, so
					' success is reported at once for that socket's OwnKey.
					If Missing = "" Then
						OnInstallSuccess(SenderSocket.OwnKey)
						Exit Sub
					End If
					If Right(Missing, 1) = ";" Then Missing = Left(Missing, Len(Missing) - 1)
					Dim MissArr As String() = Split(Missing, ";")
					Dim i As Integer
					For i = 0 To MissArr.Length - 1
						Dim CurPlugin As PluginIFace.Plugin
						Dim CurPName As String = MissArr(i)
						For Each CurPlugin In PluginInterface.Plugins
							If CurPlugin.Name = CurPName Then

								Try
									' The whole assembly file behind the loaded plugin is read
									' into one buffer, opened with FileShare.Read so the loaded
									' copy can still be shared.
									Dim fs As New FileStream(CurPlugin.GetType.Assembly.Location, FileMode.Open, FileAccess.Read, FileShare.Read)
									Dim Arr(CInt(fs.Length) - 1) As Byte
									fs.Read(Arr, 0, Arr.Length)
									fs.Flush()
									fs.Close()
									Dim cxk As CommNetworking.CommData = CommNetworking.CommData.FromByteArray(Arr, Me.Name, CurPlugin.GetType.FullName & "-#-" & _
				New FileInfo(fs.Name).Name)
									cxk.Compress = True
									' Reply is set only on the item for the last missing name.
									' That item makes the pupil send Success once the batch is
									' through.
									cxk.Reply = (i = MissArr.Length - 1)
									SenderSocket.SendSomething(cxk, Command.Sender, Me.Name)
								Catch
								End Try
							End If
						Next
					Next
				ElseIf Command.CommandCode = "Success" Then
					OnInstallSuccess(SenderSocket.OwnKey)
				End If
			ElseIf TypeOf (Item) Is CommNetworking.CommData Then
				Dim DateiData As CommNetworking.CommData = DirectCast(Item, CommNetworking.CommData)
				' Plugin files go from the teacher to the pupils only, and a pupil takes items from its teacher alone.
				If Item.SenderPlugin = Me.Name AndAlso Not IsAdminSoftware Then
					Dim SplitInfo() As String = Split(Item.ExtraInfo, "-#-")
					Dim PluginClassName As String = SplitInfo(0)
					Dim PluginFileName As String = SplitInfo(1)

					Dim AlreadyExists As Boolean = False
					Dim CurPlugin As PluginIFace.Plugin
					For Each CurPlugin In PluginInterface.Plugins
						If CurPlugin.Name = PluginClassName Then
							AlreadyExists = True
							Exit For
						End If
					Next
					Dim DestPath As String
					' Received plugin files are written next to this plugin's own assembly, with a
					' trailing backslash added so the file name can be appended.
					DestPath = New IO.FileInfo(Me.GetType.Assembly.Location).DirectoryName
					If DestPath.EndsWith("\") = False Then DestPath &= "\"
					' A plugin that is already loaded is neither written nor loaded again. File
					' names that carry path parts, like "..\x.dll", are rejected by
					' IsPlainFileName.
					If AlreadyExists = False AndAlso IsPlainFileName(PluginFileName) Then
						Try
							Using wr As New FileStream(DestPath & PluginFileName, FileMode.OpenOrCreate, FileAccess.Write)
								wr.Write(DateiData.Buffer, 0, DateiData.Buffer.Length)
								' Old trailing bytes are cut only after the new ones are in, so a copy that this
								' process has loaded never sees an empty file.
								wr.SetLength(DateiData.Buffer.Length)
								wr.Flush()
							End Using
						Catch
						End Try
						' The written file is loaded as an assembly, and the class named in
						' ExtraInfo is registered with the plugin interface.
						PluginInterface.AddPlugin(Reflection.Assembly.LoadFrom(DestPath & PluginFileName), PluginClassName)
					End If
					' Success is sent for the item flagged Reply whether or not this item's plugin
					' was newly installed.
					If DateiData.Reply = True Then
						SenderSocket.SendSomething(CommNetworking.Command.FromData("Success", "", Me.Name, Now, Nothing, False, ""), DateiData.Sender, Me.Name)
					End If
				End If
			End If
		End Sub

		''' <summary>
		''' This accepts a bare file name only. "x.dll" passes, while empty names, names with
		''' characters from GetInvalidFileNameChars (path separators among them), "." and ".." fail.
		''' </summary>
		Private Shared Function IsPlainFileName(ByVal FileName As String) As Boolean
			If String.IsNullOrEmpty(FileName) OrElse FileName.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 Then Return False
			Return FileName <> "." AndAlso FileName <> ".."
		End Function

		''' <summary>
		''' This is always False, so the plugin is not marked for reloading at the next startup.
		''' </summary>
		Public Overrides ReadOnly Property ReloadOnNextStartup() As Boolean
			Get
				Return False
			End Get
		End Property

		Public Event ShutDownSoft()
		''' <summary>
		''' This only raises ShutDownSoft. The host handler carries out the actual shutdown.
		''' </summary>
		Public Sub ShutDownCommTech()
			RaiseEvent ShutDownSoft()
		End Sub
	End Class
End Namespace
