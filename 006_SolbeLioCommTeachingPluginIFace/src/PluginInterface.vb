''' <summary>
''' Hosts plugins. Classes deriving from Plugin are found in assemblies by reflection, created with
''' their parameterless constructor, and stored in PluginInterface, a sorted list keyed by each
''' plugin's Name. The interface's add methods insert through InternalAddPlugin, which records the
''' plugin in DestroyQueue, sets its PluginInterface, calls OnInsert and then exchanges
''' OnOtherPluginInserted calls with each plugin already present. RemovePlugin mirrors this with
''' OnOtherPluginBeforeRemove and OnBeforeRemove. DestroyQueue keeps insertion order, so Destroy
''' removes plugins newest first, and GetPluginRestoreData serializes the types that ask to be
''' reloaded for LoadPluginsFromRestoreData to rebuild.
''' </summary>
Public MustInherit Class Plugin

    ''' <summary>
    ''' Back-reference to the interface holding this plugin; InternalAddPlugin and IsPlugin set it,
    ''' and it stays Nothing for instances only created by GetPluginsFromFile.
    ''' </summary>
    Private _PluginInterface As PluginInterface

    ''' <summary>
    ''' Gets the name of the plugin.
    ''' </summary>
    ''' <remarks>This hast to be implemented.</remarks>
    MustOverride ReadOnly Property Name() As String

    ''' <summary>
    ''' Gets a short plugin description.
    ''' </summary>
    ''' <remarks>This is an optional property.</remarks>
    Overridable ReadOnly Property Description() As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Gets a custom name if the plugins's handlers are represented in a GUI.
    ''' </summary>
    ''' <remarks>If this proprty is overwritten as ReadOnly it is possible to translate 
    ''' it.</remarks>
    Overridable ReadOnly Property GUIName() As String
        Get
            Return "Plugin"
        End Get
    End Property

    ''' <summary>
    ''' Should return true if the plugin should be automatically reloaded on next startup.
    ''' </summary>
    Overridable ReadOnly Property ReloadOnNextStartup() As Boolean
        Get
            ' Defaulting to True means GetPluginRestoreData writes this plugin's type into the
            ' restore data unless a subclass overrides it.
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Gets/Sets the plugin's interface.
    ''' </summary>
    ''' <remarks>It was handy to add the PluginInterface property that let the plugins know what
    ''' else is in the pluginlist.</remarks>
    Public Property PluginInterface() As PluginInterface
        Set(ByVal Value As PluginInterface)
            _PluginInterface = Value
        End Set
        Get
            Return _PluginInterface
        End Get
    End Property

    ''' <summary>
    ''' Inserting the plugin into plugininterface first calls OnInsert, then all 
    ''' OnOtherPluginInserted calls. Initialization of the plugin while
    ''' being in the interface should take place in this sub unless the constructor of the 
    ''' plugin initializes the plugin into a way that it does not react on events not
    ''' yet handled by the interface.</summary>
    Overridable Sub OnInsert()
    End Sub

    ''' <summary>
    ''' Is called by the plugininterface before the plugin is removed.</summary>
    Overridable Sub OnBeforeRemove()
    End Sub

    ''' <summary>
    ''' This function is called after a new plugin is added to the interface.</summary>
    Overridable Sub OnOtherPluginInserted(ByVal Plugin As Plugin)
    End Sub

    ''' <summary>
    ''' This function is called before a plugin is removed.
    ''' </summary>
    Overridable Sub OnOtherPluginBeforeRemove(ByVal plugin As Plugin)
    End Sub

End Class

Public Class PluginInterface
    Inherits PluginList

    Public Class PluginDoesntExistException
        Inherits Exception

        Public Overrides ReadOnly Property Message() As String
            Get
                Return "PluginKey or Plugin object doesn't exist."
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Plugins in the order InternalAddPlugin inserted them; Destroy removes from its end and
    ''' GetPluginRestoreData reads it to keep that order.
    ''' </summary>
    Public DestroyQueue As New ArrayList

    ''' <summary>
    ''' True when the type is a plugin; it is also True if a plugin with the same Name already
    ''' existed, because IsPlugin returns the fresh instance without adding it.
    ''' </summary>
    Public Function AddPlugin(ByVal Plugin As Type) As Boolean
        Return Not IsPlugin(Plugin, "", Me) Is Nothing
    End Function

    Public Function AddPlugin(ByVal Assembly As System.Reflection.Assembly) As Boolean
        Return AddPlugin(Assembly, "")
    End Function

    ''' <summary>
    ''' With a TypeName only that type is looked up, and an unknown name gives False without a
    ''' message; with an empty TypeName every type of the assembly is tried.
    ''' </summary>
    Public Function AddPlugin(ByVal Assembly As System.Reflection.Assembly, ByVal TypeName As String) As Boolean
        Dim Types() As Type
        Dim i As Integer

        Try
            If TypeName <> "" Then
                ReDim Types(0)
                Types(0) = Assembly.GetType(TypeName)
                If Types(0) Is Nothing Then
                    Return False
                End If
            Else
                ' GetTypes can throw when some types of the assembly cannot be loaded; that case
                ' shows a message box and returns False.
                Types = Assembly.GetTypes
            End If
        Catch ex As Exception
            MsgBox("Fehler beim Einfügen des Plugins aus " _
                + Assembly.FullName + ":" _
                + TypeName + ": " + ex.ToString, MsgBoxStyle.Critical, _
                "Fehler beim Einfügen des Plugins")
            Return False
        End Try

        Dim ReturnValue As Boolean = True
        For i = LBound(Types) To (UBound(Types))
            Try
                ' A failure while constructing or inserting one type is shown and marks the result
                ' False, but the loop goes on with the remaining types.
                If IsPlugin(Types(i), TypeName, Me) Is Nothing Then
                    ReturnValue = False
                Else
                    If TypeName <> "" Then ReturnValue = True
                End If
            Catch ex As Exception
                MsgBox("Fehler beim Einfügen des Plugins aus " _
                    + Assembly.FullName + ":" _
                    + TypeName + ": " + ex.ToString, MsgBoxStyle.Critical, _
                    "Fehler beim Einfügen des Plugins")
                ReturnValue = False
            End Try
        Next
        Return ReturnValue
    End Function

    ''' <summary>
    ''' An existing entry with the same Name wins: the passed instance is not inserted, but the call
    ''' still reports True.
    ''' </summary>
    Public Function AddPluginByReference(ByVal Plugin As Plugin) As Boolean
        If Plugin Is Nothing Then
            Return False
        End If
        If Me.ContainsKey((Plugin.Name)) Then
            Return True
        End If
        Plugin.PluginInterface = Me
        InternalAddPlugin(Me, Plugin)
        Return True
    End Function

    ''' <summary>
    ''' Existing entries are copied first so the pairwise notifications cover only plugins present
    ''' before this one, and the new plugin is never told about itself.
    ''' </summary>
    Private Shared Sub InternalAddPlugin(ByVal Iface As PluginInterface, ByVal Plugin As Plugin)
        Dim OldPluginList As New SortedList
        Dim DictEntry As DictionaryEntry
        Dim Easterie As IDictionaryEnumerator = Iface.GetEnumerator
        While Easterie.MoveNext
            DictEntry = Easterie.Current
            OldPluginList.Add(DictEntry.Key, DictEntry.Value)
        End While
        ' Add throws on a duplicate Name, so both callers check ContainsKey first; an exception
        ' here propagates before the plugin reaches DestroyQueue.
        Iface.Add(Plugin.Name, Plugin)
        Iface.DestroyQueue.Add(Plugin)
        Plugin.PluginInterface = Iface
        ' OnInsert runs before any pairwise notification; then each older plugin, in key order, is
        ' paired both ways. An exception in any callback ends the remaining notifications, while
        ' the plugin stays inserted.
        Try
            Plugin.OnInsert()

            Dim Easterie2 As IDictionaryEnumerator = OldPluginList.GetEnumerator
            While Easterie2.MoveNext
                DictEntry = Easterie2.Current
                Plugin.OnOtherPluginInserted(CType(DictEntry.Value, Plugin))
                CType(DictEntry.Value, Plugin).OnOtherPluginInserted(Plugin)
            End While
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Unknown names are ignored.
    ''' </summary>
    Public Sub RemovePlugin(ByVal Name As String)
        If Not Me.Contains(Name) Then
            Return
        End If

        Dim Plugin As Plugin = Me(Name)

        ' The leaving plugin and every other plugin are told about each other in both directions,
        ' each call guarded on its own so one failing plugin does not stop the rest.
        For Each OtherPlugin As Plugin In Me.Values
            Try
                If OtherPlugin IsNot Plugin Then Plugin.OnOtherPluginBeforeRemove(OtherPlugin)
            Catch ex As Exception
            End Try
            Try
                If OtherPlugin IsNot Plugin Then OtherPlugin.OnOtherPluginBeforeRemove(Plugin)
            Catch ex As Exception
            End Try
        Next

        ' Dropping it from DestroyQueue before OnBeforeRemove lets Destroy's loop, which takes the
        ' queue's last entry, move on even if OnBeforeRemove throws.
        DestroyQueue.Remove(Plugin)
        Try
            Plugin.OnBeforeRemove()
            Plugin = Nothing
        Catch ex As Exception
        End Try
        ' The list entry goes last, so the plugin is still found by name during all the callbacks
        ' above.
        Me.Remove(Name)
    End Sub


    Public Function SearchAndAddPlugin(ByVal PluginPartialAssemblyName As String) As Boolean
        Return SearchAndAddPlugin(PluginPartialAssemblyName, "")
    End Function

    ''' <summary>
    ''' Looks up OnlyAddThis ignoring case, or scans every type; per-type failures are skipped and
    ''' the result is True once the scan finishes, whether or not anything was added.
    ''' </summary>
    Public Function SearchAndAddPlugin(ByVal PluginPartialAssemblyName As String, ByVal OnlyAddThis As String) As Boolean

        Try
            Dim Uebergabe As System.Reflection.Assembly

            ' If no assembly is found, the member access below fails and the inner Catch returns
            ' False.
            Uebergabe = System.Reflection.Assembly.LoadWithPartialName(PluginPartialAssemblyName)
            Dim Types() As Type
            Dim i As Integer

            Try
                If OnlyAddThis <> "" Then
                    ReDim Types(0)
                    Types(0) = Uebergabe.GetType(OnlyAddThis, False, True)
                    If Types(0) Is Nothing Then
                        Return False
                    End If
                Else
                    Types = Uebergabe.GetTypes()
                End If
            Catch
                Return False
            End Try

            For i = LBound(Types) To UBound(Types)
                Try
                    IsPlugin(Types(i), OnlyAddThis, Me)
                Catch
                End Try
            Next

            Return True
        Catch
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Instantiates every plugin type in the file without inserting it anywhere and returns them
    ''' keyed by Name; Nothing means the file could not be loaded or its types listed.
    ''' </summary>
    Public Function GetPluginsFromFile(ByVal Path As String) As SortedList

        Dim ReturnList As New SortedList

        Dim Uebergabe As System.Reflection.Assembly
        Try
            Uebergabe = System.Reflection.Assembly.LoadFrom(Path)
        Catch
            ReturnList = Nothing
            GoTo ende
        End Try
        Dim i As Integer
        Dim GotPlugin As Plugin
        Dim PluginTypes() As Type

        Try
            PluginTypes = Uebergabe.GetTypes()
        Catch
            ReturnList = Nothing
            GoTo ende
        End Try
        For i = LBound(PluginTypes) To UBound(PluginTypes)
            Try
                GotPlugin = IsPlugin(PluginTypes(i), "", Nothing)
                If Not GotPlugin Is Nothing Then
                    Try
                        ' A second plugin with an already used Name makes Add throw; the catch
                        ' keeps the first one.
                        Dim PluginName As String = PluginTypes(i).GetProperty("Name"). _
                         GetValue(GotPlugin, Nothing).ToString
                        ReturnList.Add(PluginName, GotPlugin)
                    Catch
                    End Try
                End If
            Catch
            End Try
        Next

ende:
        Return ReturnList
    End Function

    Public Function ContainsPlugin(ByVal Plugin As Plugin) As Boolean
        Return Me.ContainsValue(Plugin)
    End Function

    Public Function ContainsPlugin(ByVal PluginKey As String) As Boolean
        Return Me.ContainsKey(PluginKey)
    End Function

    ''' <summary>
    ''' Returns Nothing for an unknown name.
    ''' </summary>
    Public Function GetPlugin(ByVal Name As String) As Plugin
        If Me.Contains(Name) Then
            Return CType(MyBase.Item(Name), Plugin)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns this same object, so later changes to the list show through it.
    ''' </summary>
    Public Function GetPlugins() As PluginList
        Return Me
    End Function

    ''' <summary>
    ''' Like GetPluginsFromFile, but each plugin is also inserted here; when its name was already
    ''' present, the returned object is the newly created instance, not the one stored in the list.
    ''' </summary>
    Public Function AddAndGetPlugins(ByVal Path As String) As SortedList
        Dim ReturnList As New SortedList

        Dim Uebergabe As System.Reflection.Assembly
        Try
            Uebergabe = System.Reflection.Assembly.LoadFrom(Path)
        Catch
            ReturnList = Nothing
            GoTo ende
        End Try
        Dim i As Integer
        Dim GotPlugin As Plugin
        Dim PluginTypes() As Type

        Try
            PluginTypes = Uebergabe.GetTypes()
        Catch
            ReturnList = Nothing
            GoTo ende
        End Try
        For i = LBound(PluginTypes) To UBound(PluginTypes)
            Try
                GotPlugin = IsPlugin(PluginTypes(i), "", Me)
                If Not GotPlugin Is Nothing Then
                    Dim PluginName As String = PluginTypes(i).GetProperty("Name"). _
                     GetValue(GotPlugin, Nothing).ToString
                    If Not ReturnList.ContainsKey(PluginName) Then
                        ReturnList.Add(PluginName, GotPlugin)
                    End If
                End If
            Catch
            End Try
        Next

ende:
        Return ReturnList
    End Function

    ''' <summary>
    ''' Layout: Int32 lengths at offsets 0, 4 and 8, then the UTF-16 location, the public key, the
    ''' UTF-16 full type name and 16 version bytes. A 20-byte location, no key and a 30-byte name
    ''' give 12 + 20 + 0 + 30 + 16 = 78 bytes, name at 32, version at 62.
    ''' </summary>
    Public Shared Function GetUniqueTypeData(ByVal Type As Type, ByVal LoadingType As Type) As Byte()
        Dim ReturnValue() As Byte

        Dim UsedAss As System.Reflection.Assembly = Type.Assembly
        Dim AssName As System.Reflection.AssemblyName = System.Reflection.AssemblyName.GetAssemblyName( _
        UsedAss.Location)

        Dim AsseBase As String
        Dim PubKey() As Byte
        Dim FileInfO1 As New System.IO.FileInfo(Type.Assembly.Location)
        ' An assembly beside the loading type's assembly is stored as "./file" so the data stays
        ' valid after the directory moves; LoadTypeFromUniqueData resolves that prefix against
        ' RootDir.
        If FileInfO1.DirectoryName = New System.IO.FileInfo(LoadingType.Assembly.Location).DirectoryName Then
            AsseBase = "./" + FileInfO1.Name
        Else
            AsseBase = AssName.CodeBase
        End If

        Dim AsseBaseByte() As Byte = System.Text.Encoding.Unicode.GetBytes(AsseBase)
        PubKey = AssName.GetPublicKey
        If PubKey Is Nothing Then PubKey = New Byte() {} ' Mono gives Nothing for an unsigned assembly.
        Dim TypeName() As Byte = System.Text.Encoding.Unicode.GetBytes(Type.FullName)
        ' Four Int32 parts of 4 bytes each, in the order Major, Minor, Revision, Build.
        Dim VersionByte(15) As Byte
        System.BitConverter.GetBytes(AssName.Version.Major).CopyTo(VersionByte, 0)
        System.BitConverter.GetBytes(AssName.Version.Minor).CopyTo(VersionByte, 4)
        System.BitConverter.GetBytes(AssName.Version.Revision).CopyTo(VersionByte, 8)
        System.BitConverter.GetBytes(AssName.Version.Build).CopyTo(VersionByte, 12)

        ' ReDim takes an upper bound, so adding 15 gives exactly 16 bytes for the version at the
        ' end.
        ReDim ReturnValue(4 + AsseBaseByte.Length + 4 + PubKey.Length + 4 + TypeName.Length + 15)

        System.BitConverter.GetBytes(AsseBaseByte.Length).CopyTo(ReturnValue, 0)
        System.BitConverter.GetBytes(PubKey.Length).CopyTo(ReturnValue, 4)
        System.BitConverter.GetBytes(TypeName.Length).CopyTo(ReturnValue, 8)
        AsseBaseByte.CopyTo(ReturnValue, 12)
        PubKey.CopyTo(ReturnValue, 12 + AsseBaseByte.Length)
        TypeName.CopyTo(ReturnValue, 12 + AsseBaseByte.Length + PubKey.Length)
        VersionByte.CopyTo(ReturnValue, 12 + AsseBaseByte.Length + PubKey.Length + TypeName.Length)
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Reverses GetUniqueTypeData using the three stored lengths; the version bytes are not read.
    ''' The assembly is loaded by code base and public key, and CreateInstance gives Nothing if the
    ''' type is not found.
    ''' </summary>
    Public Shared Function LoadTypeFromUniqueData(ByVal UniqueData() As Byte, ByVal RootDir As String) As Object
        Dim AssName As New System.Reflection.AssemblyName

        Dim AsseBaseLen As Integer = System.BitConverter.ToInt32(UniqueData, 0)
        Dim PubKeyLen As Integer = System.BitConverter.ToInt32(UniqueData, 4)
        Dim TNLen As Integer = System.BitConverter.ToInt32(UniqueData, 8)
        AssName.CodeBase = System.Text.Encoding.Unicode.GetString(UniqueData, 12, AsseBaseLen)
        If AssName.CodeBase.StartsWith("./") Then
            AssName.CodeBase = RootDir + AssName.CodeBase.Substring(2)
        End If
        Dim TypeName As String = System.Text.Encoding.Unicode.GetString(UniqueData, 12 + AsseBaseLen + PubKeyLen, TNLen)
        ' An upper bound of PubKeyLen - 1 gives an empty array for a zero-length key, matching
        ' what is written for an unsigned assembly.
        Dim PubKey(PubKeyLen - 1) As Byte
        Array.Copy(UniqueData, 12 + AsseBaseLen, PubKey, 0, PubKeyLen)
        AssName.SetPublicKey(PubKey)
        Return System.Reflection.Assembly.Load(AssName).CreateInstance(TypeName)

    End Function


    ''' <summary>
    ''' Result: an Int32 count, one Int32 length per entry, then the entries back to back. Only
    ''' plugins with ReloadOnNextStartup True are included, and types that fail to serialize are
    ''' skipped.
    ''' </summary>
    Public Function GetPluginRestoreData() As Byte()
        Dim LenSum As Integer
        Dim ItemCount As Integer
        Dim UniqueVal() As Byte
        Dim i As Integer
        Dim ArrayCopy As ArrayList = DirectCast(DestroyQueue.Clone, ArrayList)
        Dim UniqueData As New ArrayList
        Dim gotplugin As Plugin
        ' Walking the copy from its end fills UniqueData newest first; popping UniqueData from its
        ' end below writes entries in insertion order again, so reloading inserts plugins in their
        ' original order.
        While ArrayCopy.Count > 0
            gotplugin = DirectCast(ArrayCopy(ArrayCopy.Count - 1), Plugin)
            ArrayCopy.Remove(gotplugin)
            If gotplugin.ReloadOnNextStartup Then
                Try
                    UniqueVal = GetUniqueTypeData(gotplugin.GetType, Me.GetType)
                    LenSum += UniqueVal.Length
                    ItemCount += 1
                    UniqueData.Add(UniqueVal)
                Catch ex As Exception
                End Try
            End If
        End While

        ' Assigning to the function name builds the return value. Two entries of 50 and 60 bytes
        ' give 4 + 2 * 4 + 110 = 122 bytes, lengths at 4 and 8, entries at 12 and 62.
        ReDim GetPluginRestoreData(4 + ItemCount * 4 + LenSum - 1)
        System.BitConverter.GetBytes(ItemCount).CopyTo(GetPluginRestoreData, 0)

        LenSum = 0
        For i = 0 To ItemCount - 1
            UniqueVal = CType(UniqueData(UniqueData.Count - 1), Byte())
            UniqueData.RemoveAt(UniqueData.Count - 1)
            System.BitConverter.GetBytes(UniqueVal.Length).CopyTo(GetPluginRestoreData, 4 + i * 4)
            UniqueVal.CopyTo(GetPluginRestoreData, 4 + ItemCount * 4 + LenSum)
            LenSum += UniqueVal.Length
        Next

    End Function

    ''' <summary>
    ''' Entry i's length is at 4 + 4 * i, and its bytes start after the length table plus the sizes
    ''' of earlier entries; a failing entry is skipped while LenSum still moves past it.
    ''' </summary>
    Public Sub LoadPluginsFromRestoreData(ByVal Data() As Byte)
        If Data Is Nothing Then
            Return
        End If
        Dim ItemCount As Integer = System.BitConverter.ToInt32(Data, 0)
        Dim i As Integer
        Dim UniqueData() As Byte

        ' Relative "./" locations resolve against the directory of the assembly defining this
        ' object's runtime type, the same type GetPluginRestoreData passes as LoadingType.
        Dim RootDir As String = New System.IO.FileInfo(Me.GetType.Assembly.Location).DirectoryName
        If Not RootDir.EndsWith("\") AndAlso Not RootDir.EndsWith("/") Then RootDir += IO.Path.DirectorySeparatorChar
        Dim LenSum As Integer
        For i = 0 To ItemCount - 1
            ReDim UniqueData(System.BitConverter.ToInt32(Data, 4 + i * 4) - 1)
            Array.Copy(Data, 4 + 4 * ItemCount + LenSum, UniqueData, 0, UniqueData.Length)
            Try
                ' A load error or a non-Plugin object is caught here; a Nothing instance is
                ' rejected by AddPluginByReference.
                AddPluginByReference(DirectCast(LoadTypeFromUniqueData(UniqueData, RootDir), Plugin))
            Catch ex As Exception
            End Try
            LenSum += UniqueData.Length
        Next
    End Sub

    ''' <summary>
    ''' Removes queued plugins newest first, then any entries added to the list directly and never
    ''' queued, iterating a copy because RemovePlugin changes the list.
    ''' </summary>
    Public Sub Destroy()
        Dim Key As String
        Do While DestroyQueue.Count > 0
            Key = DirectCast(DestroyQueue.Item(DestroyQueue.Count - 1), Plugin).Name
            RemovePlugin(Key)
        Loop
        Dim PluginArr As ArrayList = New ArrayList
        Dim Plg As Plugin
        For Each Plg In Me.Values
            PluginArr.Add(Plg)
        Next
        For Each Plg In PluginArr
            RemovePlugin(Plg.Name)
        Next
    End Sub

    ''' <summary>
    ''' Walks the base-type chain; a type counts if it or an ancestor is Plugin or is named "plugin"
    ''' in any letter case, whatever its namespace.
    ''' </summary>
    Private Function IsPlugin2(ByVal TypeToCheck As Type) As Boolean
        If TypeToCheck Is Nothing Then
            Return False
        End If
        If LCase(TypeToCheck.Name) = "plugin" Then Return True
        If TypeToCheck.Equals(GetType(Plugin)) Then Return True
        If TypeToCheck.BaseType Is Nothing Then
            Return False
        Else
            Return IsPlugin2(TypeToCheck.BaseType)
        End If
    End Function

    ''' <summary>
    ''' The instance is created before the OnlyAddThis filter, so constructors of non-matching
    ''' plugin types still run; the filter compares full names ignoring case. With a target, the
    ''' plugin is inserted only if its Name is new, yet the created instance is returned either way.
    ''' </summary>
    Private Function IsPlugin(ByVal TypetoCheck As Type, ByVal OnlyAddThis As String, ByVal TargetIface As PluginInterface) As Plugin
        If IsPlugin2(TypetoCheck) Then
            Dim GotPlugin As Plugin = CType(Activator.CreateInstance(TypetoCheck), Plugin)
            Dim PluginTypeName As String = GotPlugin.Name
            If OnlyAddThis <> "" Then
                If LCase(TypetoCheck.FullName) <> LCase(OnlyAddThis) Then
                    Return Nothing
                End If
            End If

            If Not TargetIface Is Nothing Then
                GotPlugin.PluginInterface = TargetIface
                If Not TargetIface.ContainsKey(PluginTypeName) Then
                    InternalAddPlugin(TargetIface, GotPlugin)
                End If
            End If
            Return GotPlugin
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The stored plugins in key order as a plain collection.
    ''' </summary>
    Public ReadOnly Property Plugins() As System.Collections.ICollection
        Get
            Return MyBase.Values()
        End Get
    End Property
End Class

''' <summary>
''' SortedList with string keys and Plugin values; the Shadows members give typed access in place of
''' the Object-based base members.
''' </summary>
Public Class PluginList
    Inherits SortedList

    Public Sub Add(ByVal key As String, ByVal value As Plugin)
        MyBase.Add(key, value)
    End Sub

    ''' <summary>
    ''' A missing key reads as Nothing, since the base SortedList indexer returns Nothing for it.
    ''' </summary>
    Default Public Shadows Property Item(ByVal key As String) As Plugin
        Get
            Return CType(MyBase.Item(key), Plugin)
        End Get
        Set(ByVal Value As Plugin)
            MyBase.Item(key) = Value
        End Set
    End Property

    Public Shadows Function IndexOfValue(ByVal value As Plugin) As Integer
        Return MyBase.IndexOfValue(value)
    End Function

    Public Shadows Function ContainsValue(ByVal value As Plugin) As Boolean
        Return MyBase.ContainsValue(value)
    End Function

End Class
