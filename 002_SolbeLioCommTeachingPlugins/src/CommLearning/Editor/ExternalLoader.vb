' Renders one unit into an HTML stream outside the editor UI, reusing one editor instance whose
' element types are all registered at construction. Each call first detaches the previous call's
' elements, then loads the unit's elements and starts the page. It attaches the connection and
' unit to each element before writing it, and finally closes the page.
Imports System.IO
Imports SolbeLio.CommTeaching.Plugins.CommLearning.Editor.Elements

Namespace CommLearning.Editor

    Public Class ExternalLoader

        Private PageBuilder As HTMLBuilder
        Public Editor As EditorPlugin
        Public Elements As SortedList

        Public Sub New()
            Editor = New EditorPlugin(Nothing, Nothing)
            Editor.AddAllElements()
        End Sub

        Public Sub WriteUnitToStream(ByVal Connection As ICLConnection, ByVal Stream As Stream, ByVal Unit As Unit, ByVal Book As String, ByVal Lesson As String, ByVal Icon As String, ByVal IsWBT As Boolean, ByVal Navig As String, ByVal Navig2 As String)
            If Not Elements Is Nothing Then
                For Each o As ElementBase In Elements.Values
                    ' Clearing these drops the previous unit's references before the list is
                    ' replaced.
                    o.Player = Nothing
                    o.CurrentUnit = Nothing
                    o.Connection = Nothing
                    o.Settings = Nothing
                Next
                Elements.Clear()
            End If
            PageBuilder = New HTMLBuilder(Stream)
            Elements = Editor.LoadPage(Unit)
            PageBuilder.Start(Unit.Name, False, Book, Lesson, Icon, Unit.Description, Navig, Navig2)
            For Each o As ElementBase In Elements.Values
                o.Player = Connection
                o.CurrentUnit = Unit
                o.Connection = Connection
                PageBuilder.ApplyElement(o, False, IsWBT)
            Next
            PageBuilder.CloseFile(False)
        End Sub

    End Class

End Namespace
