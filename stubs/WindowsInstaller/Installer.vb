' Stand-in for Windows Installer (msi.dll and msiexec), a host program that does not exist here. It keeps a
' record of the installed products, one line "<product code>=<version>" each, in the file RecordFile (the
' environment variable COMMTEACHING_MSIRECORD, else WindowsInstaller.record beside this library). A patch it
' is given is a text file whose line "ProductVersion=<version>" names the version after patching; applying
' it sets that version in the record and adds a line to <RecordFile>.log telling what was given.
Imports System.IO

Namespace WindowsInstaller

    Public NotInheritable Class Installer

        Private Shared _RecordFile As String = Environment.GetEnvironmentVariable("COMMTEACHING_MSIRECORD")

        Public Shared Property RecordFile() As String
            Get
                If String.IsNullOrEmpty(_RecordFile) Then Return Path.Combine(Path.GetDirectoryName(GetType(Installer).Assembly.Location), "WindowsInstaller.record")
                Return _RecordFile
            End Get
            Set(ByVal Value As String)
                _RecordFile = Value
            End Set
        End Property

        ''' <summary>
        ''' The installed version; throws when the product is not installed (Windows Installer's error 1605).
        ''' </summary>
        Public Shared Function ProductVersion(ByVal ProductCode As String) As String
            SyncLock GetType(Installer)
                Dim Products As Dictionary(Of String, String) = Read()
                If Not Products.ContainsKey(ProductCode) Then Throw New ComponentModel.Win32Exception(1605)
                Return Products(ProductCode)
            End SyncLock
        End Function

        ''' <summary>
        ''' Applies the patch to the installed product; throws when the product is not installed (1605) or the
        ''' file is no patch (1636).
        ''' </summary>
        Public Shared Sub ApplyPatch(ByVal PatchFile As String, ByVal ProductCode As String, ByVal Silent As Boolean)
            SyncLock GetType(Installer)
                Dim Products As Dictionary(Of String, String) = Read()
                If Not Products.ContainsKey(ProductCode) Then Throw New ComponentModel.Win32Exception(1605)
                Dim Version As String = Nothing
                For Each Line As String In File.ReadAllLines(PatchFile)
                    If Line.StartsWith("ProductVersion=") Then Version = Line.Substring(15).Trim
                Next
                If String.IsNullOrEmpty(Version) Then Throw New ComponentModel.Win32Exception(1636)
                Products(ProductCode) = Version
                Dim Lines As New List(Of String)
                For Each Product As KeyValuePair(Of String, String) In Products
                    Lines.Add(Product.Key & "=" & Product.Value)
                Next
                File.WriteAllLines(RecordFile, Lines.ToArray)
                File.AppendAllText(RecordFile & ".log", Now.ToString("s") & " " & ProductCode & " patch " & PatchFile & If(Silent, " silent", "") & " -> " & Version & Environment.NewLine)
            End SyncLock
        End Sub

        Private Shared Function Read() As Dictionary(Of String, String)
            Dim Products As New Dictionary(Of String, String)
            If File.Exists(RecordFile) Then
                For Each Line As String In File.ReadAllLines(RecordFile)
                    Dim At As Integer = Line.IndexOf("="c)
                    If At > 0 Then Products(Line.Substring(0, At).Trim) = Line.Substring(At + 1).Trim
                Next
            End If
            Return Products
        End Function
    End Class
End Namespace
