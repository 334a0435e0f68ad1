' Shows a folder picker and keeps the chosen path with a trailing backslash. ShowDialog copies the
' description and a start folder into a reused FolderBrowser from FolderNameEditor, which the
' class inherits so it can create that nested type. Where that browser throws
' NotImplementedException, the Windows Forms FolderBrowserDialog is used instead, without a start
' folder. After OK, ReturnPath holds the normalized path; after any other result it is emptied.
' Description persists between calls.
Option Strict On
Option Explicit On 

Imports System.Windows.Forms.Design

Namespace GUIExtensions
    ''' <summary>
    ''' Öffnet einen Ordnerdialog
    ''' </summary>
    Public NotInheritable Class OpenDirectoryDialog
        Inherits FolderNameEditor

        ''' <summary>
        ''' Members are translated one by one in ShowDialog, so these numbers are never handed to
        ''' the folder browser themselves.
        ''' </summary>
        Public Enum FolderBrowserFolder
            Desktop = &H0
            Favorites = &H6
            MyComputer = &H11
            MyDocuments = &H5
            MyPictures = &H27
            NetAndDialUpConnections = &H31
            NetworkNeighborhood = &H12
            Printers = &H4
            Recent = &H8
            SendTo = &H9
            Startmenu = &HB
            Templates = &H15
        End Enum

        ''' <summary>
        ''' Created once with the object and reused by every ShowDialog call.
        ''' </summary>
        Dim fb As New FolderNameEditor.FolderBrowser
        Public Property Description() As String
            Get
                Return _description
            End Get
            Set(ByVal Value As String)
                _description = Value
            End Set
        End Property
        Public ReadOnly Property ReturnPath() As String
            Get
                Return _returnPath
            End Get
        End Property
        Private _description As String = "Bitte wählen Sie einen Ordner aus."
        Private _returnPath As String = String.Empty

        'Gibt den Pfad zurück (falls angeklickt und den OK-Button gedrückt)
        'z.B. Public Function ShowDialog(FolderBrowser1.Startmenu)
        Public Overloads Function ShowDialog(ByVal StartIn As FolderBrowserFolder) As DialogResult
            ' Description is copied on each call, so a change between calls takes effect on the
            ' next call.
            fb.Description = _description
            ' This is the default start folder. A StartIn value matching no named member falls
            ' through the Select and keeps MyComputer.
            fb.StartLocation = FolderNameEditor.FolderBrowserFolder.MyComputer
            Select Case StartIn
                Case FolderBrowserFolder.Desktop
                    fb.StartLocation = FolderNameEditor.FolderBrowserFolder.Desktop
                Case FolderBrowserFolder.Favorites
                    fb.StartLocation = FolderNameEditor.FolderBrowserFolder.Favorites
                Case FolderBrowserFolder.MyComputer
                    fb.StartLocation = FolderNameEditor.FolderBrowserFolder.MyComputer
                Case FolderBrowserFolder.MyDocuments
                    fb.StartLocation = FolderNameEditor.FolderBrowserFolder.MyDocuments
                Case FolderBrowserFolder.MyPictures
                    fb.StartLocation = FolderNameEditor.FolderBrowserFolder.MyPictures
                Case FolderBrowserFolder.NetAndDialUpConnections
                    fb.StartLocation = FolderNameEditor.FolderBrowserFolder.NetAndDialUpConnections
                Case FolderBrowserFolder.NetworkNeighborhood
                    fb.StartLocation = FolderNameEditor.FolderBrowserFolder.NetworkNeighborhood
                Case FolderBrowserFolder.Printers
                    fb.StartLocation = FolderNameEditor.FolderBrowserFolder.Printers
                Case FolderBrowserFolder.Recent
                    fb.StartLocation = FolderNameEditor.FolderBrowserFolder.Recent
                Case FolderBrowserFolder.SendTo
                    fb.StartLocation = FolderNameEditor.FolderBrowserFolder.SendTo
                Case FolderBrowserFolder.Startmenu
                    fb.StartLocation = FolderNameEditor.FolderBrowserFolder.StartMenu
                Case FolderBrowserFolder.Templates
                    fb.StartLocation = FolderNameEditor.FolderBrowserFolder.Templates
            End Select

            ' Both branches fill result and Path. The fallback dialog does not use StartIn.
            Dim result As DialogResult, Path As String
            Try
                result = fb.ShowDialog
                Path = fb.DirectoryPath
            Catch ex As NotImplementedException
                ' Mono has no FolderNameEditor.FolderBrowser: its Windows Forms folder dialog instead.
                Using Dialog As New FolderBrowserDialog
                    Dialog.Description = _description
                    result = Dialog.ShowDialog
                    Path = Dialog.SelectedPath
                End Using
            End Try
            If result = DialogResult.OK Then
                ' Example: a selection of C:\Temp becomes C:\Temp\, while a path already ending in
                ' a backslash, such as C:\, stays as is.
                If Strings.Right(Path, 1) = "\" Then
                    _returnPath = Path
                Else
                    _returnPath = Path & "\"
                End If
            Else
                ' Cancelling clears any path left from an earlier call.
                _returnPath = String.Empty
            End If

            ' The result is returned as well, so a caller can tell a cancel apart from a chosen
            ' path.
            Return result
        End Function
    End Class
End Namespace
