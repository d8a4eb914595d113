Imports System.Collections
Imports System.Windows.Forms

''' <summary>
''' Comparer for ListView.ListViewItemSorter. While Order stays None every pair compares equal.
''' </summary>
Public Class PlayerColumnSorter
    Implements IComparer
    ' Specifies the column to be sorted
    Private ColumnToSort As Integer
    ' Specifies the order in which to sort (i.e. 'Ascending').
    Private OrderOfSort As SortOrder
    ' Case insensitive comparer object
    Private ObjectCompare As CaseInsensitiveComparer

    ' Class constructor.  Initializes various elements
    Public Sub New()
        ' Initialize the column to '0'.
        SortColumn = 0

        ' Initialize the sort order to 'none'.
        Order = SortOrder.None

        ' Initialize the CaseInsensitiveComparer object.
        ObjectCompare = New CaseInsensitiveComparer()
    End Sub

    ' This method is inherited from the IComparer interface.  It compares the two objects passed using a case insensitive comparison.
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        ' Image indexes in column 2 are compared as text, so 10 sorts before 2. Every other column
        ' needs a subitem at SortColumn in every item, or SubItems.Item throws
        ' ArgumentOutOfRangeException.
        Dim compareResult As Integer
        Dim listviewX As ListViewItem
        Dim listviewY As ListViewItem

        ' Cast the objects to be compared to ListViewItem objects.
        listviewX = CType(x, ListViewItem)
        ' Both arguments must be ListViewItems, or CType throws InvalidCastException.
        listviewY = CType(y, ListViewItem)

        ' Column 2 is sorted by the items' image index.
        If SortColumn = 2 Then
            ' Compare the two items by their image index.
            compareResult = ObjectCompare.Compare(listviewX.ImageIndex.ToString, listviewY.ImageIndex.ToString)

            ' Calculate correct return value based on object comparison.
            If (Order = SortOrder.Ascending) Then

                ' Ascending Sort is selected, return normal result of compare operation.
                Return compareResult

            ElseIf (Order = SortOrder.Descending) Then

                ' Descending Sort is selected, return negative result of compare operation.
                Return (-compareResult)

            Else

                ' Return '0' to indicate that they are equal.
                Return 0

            End If
        Else
            ' Compare the two items asis (as strings).
            compareResult = ObjectCompare.Compare(listviewX.SubItems.Item(SortColumn).Text, listviewY.SubItems.Item(SortColumn).Text)

            ' Calculate correct return value based on object comparison.
            If (Order = SortOrder.Ascending) Then

                ' Ascending Sort is selected, return normal result of compare operation.
                Return compareResult

            ElseIf (Order = SortOrder.Descending) Then

                ' Descending Sort is selected, return negative result of compare operation.
                Return (-compareResult)

            Else

                ' Return '0' to indicate that they are equal.
                Return 0

            End If
        End If

    End Function

    ' Gets or sets the number of the column to which to apply the sorting operation (Defaults to '0').
    Public Property SortColumn() As Integer
        Set(ByVal Value As Integer)
            ColumnToSort = Value
        End Set
        Get
            Return ColumnToSort
        End Get
    End Property

    ' Gets or sets the order of sorting to apply (for example, 'Ascending' or 'Descending').
    Public Property Order() As SortOrder
        Set(ByVal Value As SortOrder)
            OrderOfSort = Value
        End Set
        Get
            Return OrderOfSort
        End Get
    End Property

End Class
