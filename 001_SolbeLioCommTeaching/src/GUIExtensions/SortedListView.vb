Namespace GUIExtensions
    ''' <summary>
    ''' A list view that sorts its rows by the clicked column. Clicking the same column again reverses
    ''' the order; a ColumnClick handler that sets Sorting itself decides the direction.
    ''' </summary>
    Public Class SortedListView
        Inherits ListView

        Private SortColumn As Integer

        Protected Overrides Sub OnColumnClick(ByVal e As ColumnClickEventArgs)
            Dim Before As SortOrder = Sorting
            MyBase.OnColumnClick(e)
            ' A handler that sets Sorting itself decides the direction; otherwise a click on a new
            ' column sorts ascending and a click on the same column reverses the order.
            If Sorting = Before Then
                If e.Column <> SortColumn OrElse Sorting = SortOrder.None Then
                    Sorting = SortOrder.Ascending
                Else
                    Sorting = If(Sorting = SortOrder.Ascending, SortOrder.Descending, SortOrder.Ascending)
                End If
            End If
            SortColumn = e.Column
            ListViewItemSorter = New ColumnComparer(Me)
        End Sub

        Private Class ColumnComparer
            Implements IComparer

            Private ReadOnly Owner As SortedListView

            Public Sub New(ByVal Owner As SortedListView)
                Me.Owner = Owner
            End Sub

            ''' <summary>
            ''' Compares the texts of the sort column; numbers and dates compare by value. A row
            ''' without that column sorts first.
            ''' </summary>
            Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
                Dim A As String = CellText(DirectCast(x, ListViewItem)), B As String = CellText(DirectCast(y, ListViewItem))
                Dim Result As Integer
                Dim NumA, NumB As Double, DateA, DateB As Date
                If Double.TryParse(A, NumA) AndAlso Double.TryParse(B, NumB) Then
                    Result = NumA.CompareTo(NumB)
                ElseIf Date.TryParse(A, DateA) AndAlso Date.TryParse(B, DateB) Then
                    Result = DateA.CompareTo(DateB)
                Else
                    Result = String.Compare(A, B, StringComparison.CurrentCultureIgnoreCase)
                End If
                If Owner.Sorting = SortOrder.Descending Then Result = -Result
                Return Result
            End Function

            Private Function CellText(ByVal Item As ListViewItem) As String
                If Owner.SortColumn < Item.SubItems.Count Then Return Item.SubItems(Owner.SortColumn).Text
                Return ""
            End Function
        End Class
    End Class
End Namespace
