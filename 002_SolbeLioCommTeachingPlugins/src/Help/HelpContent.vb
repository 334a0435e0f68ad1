' Holds a help topic's title, its help path and the list of SupportFile objects it needs. The
' shared function builds a SupportFile for a path joined from a root and a file name without
' reading the file. The constructors put one file, an array or an existing ArrayList into
' SupportFiles; a passed ArrayList is kept by reference, so later changes by the caller show up
' here.
Imports System.IO
Namespace Help
''' <summary>
''' Inhalt eines Hilfethemas
''' </summary>
''' <remarks></remarks>
Public Class HelpContent
    Private _HelpPath As String
    Private _Title As String
    Private _SupportFiles As ArrayList

    'Einzige Schnittstelle zum Laden von Hilfeinhalten
    Public Shared Function GetSupportFilesForFileName(ByVal RootPath As String, ByVal FileName As String) As SupportFile
        ' Path.Combine inserts the directory separator, e.g. "help" and "a.htm" give "help\a.htm";
        ' a rooted FileName replaces RootPath.
        Return New SupportFile(Path.Combine(RootPath, FileName))
    End Function

    ReadOnly Property HelpPath() As String
        Get
            Return _HelpPath
        End Get
    End Property

    ReadOnly Property Title() As String
        Get
            Return _Title
        End Get
    End Property

    Friend ReadOnly Property SupportFiles() As ArrayList
        Get
            Return _SupportFiles
        End Get
    End Property
    Sub New(ByVal Title As String, ByVal HelpPath As String, ByVal File As SupportFile)
        _HelpPath = HelpPath
        _Title = Title
        _SupportFiles = New ArrayList
        _SupportFiles.Add(File)
    End Sub

    Sub New(ByVal Title As String, ByVal HelpPath As String, ByVal Files As SupportFile())
        _HelpPath = HelpPath
        _Title = Title
        _SupportFiles = New ArrayList
        For Each f As SupportFile In Files
            _SupportFiles.Add(f)
        Next
    End Sub

    Sub New(ByVal Title As String, ByVal HelpPath As String, ByVal Files As ArrayList)
        _HelpPath = HelpPath
        _Title = Title
        _SupportFiles = Files
    End Sub

End Class
End Namespace
