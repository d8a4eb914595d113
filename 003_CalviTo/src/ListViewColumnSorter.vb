Imports System
Imports System.Collections
Imports System.Windows.Forms

''' <summary>
''' Comparer for ListView items, sorting either by a column's text or by file size.
''' </summary>
Public Class ListViewColumnSorter

    Implements IComparer

    'Specifies the column to be sorted
    Private ColumnToSort As Integer
    'Specifies the order in which to sort (e.g. 'Ascending').
    Private OrderOfSort As SortOrder
    'Case insensitive comparer object
    Private ObjectCompare As CaseInsensitiveComparer

    Public Sub New()
        ' Initialize the column to '0'.
        ColumnToSort = 0

        'Initialize the sort order to 'none'.
        OrderOfSort = SortOrder.None

        ' Initialize the CaseInsensitiveComparer object.
        ObjectCompare = New CaseInsensitiveComparer()
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Compares two Listview Items objects
    ''' </summary>
    ''' <param name="x">Listview Item 1</param>
    ''' <param name="y">Listview Item 2</param>
    ''' <returns>Value that represents their relative order (greater or less than zero)</returns>
    ''' -----------------------------------------------------------------------------
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim ox As SmartFileItem
        Dim oy As SmartFileItem

        Dim LVIx As ListViewItem
        Dim LVIy As ListViewItem

        Dim Ret As Integer
        Dim N As Integer

        LVIx = CType(x, ListViewItem)
        LVIy = CType(y, ListViewItem)

        ' Text mode compares the SortColumn sub-item case-insensitively, so "10 KB" sorts before
        ' "9 KB". File size mode exists to order sizes numerically instead.
        If mCustomFileSizeSort = False Then

            ' Compare the two items
            N = ObjectCompare.Compare(LVIx.SubItems(ColumnToSort).Text, LVIy.SubItems(ColumnToSort).Text)

            If (OrderOfSort = SortOrder.Ascending) Then
                ' Ascending sort is selected, return normal result of compare operation
                Return N
            ElseIf (OrderOfSort = SortOrder.Descending) Then
                ' Descending sort is selected, return negative result of compare operation
                Return (-N)
            End If

        Else

            ' Size mode ignores SortColumn and needs every item's Tag to be a SmartFileItem. A
            ' missing Tag throws.
            ox = CType(LVIx.Tag, SmartFileItem)
            oy = CType(LVIy.Tag, SmartFileItem)

            ' Three-way result: for example, 2048 against 512 gives 1 and the reverse gives -1.
            If (ox.Size > oy.Size) Then
                N = 1
            ElseIf (ox.Size < oy.Size) Then
                N = -1
            Else
                N = 0
            End If

            If (OrderOfSort = SortOrder.Ascending) Then
                ' Ascending sort is selected, return normal result of compare operation
                Return N
            ElseIf (OrderOfSort = SortOrder.Descending) Then
                ' Descending sort is selected, return negative result of compare operation
                Return (-N)
            End If

        End If

        ' Reached only when Order is None, which makes every pair equal.
        Return 0
    End Function

    ''' <summary>
    ''' The value must be a valid sub-item index for every item, or text mode throws.
    ''' </summary>
    Public Property SortColumn() As Integer

        Set(ByVal Value As Integer)
            ColumnToSort = Value
        End Set

        Get
            Return ColumnToSort
        End Get

    End Property
    Public Property Order() As SortOrder
        Set(ByVal Value As SortOrder)
            OrderOfSort = Value
        End Set

        Get
            Return OrderOfSort
        End Get

    End Property


#Region "CustomSort"

    Private mCustomFileSizeSort As Boolean = False
    Public Property CustomFileSizeSort() As Boolean
        Set(ByVal value As Boolean)
            mCustomFileSizeSort = value
        End Set
        Get
            Return mCustomFileSizeSort
        End Get
    End Property

#End Region

End Class
