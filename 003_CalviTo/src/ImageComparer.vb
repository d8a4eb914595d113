''' <summary>
''' Sorts grid rows by the width of the image in cell 1.
''' </summary>
Public Class ImageComparer
    Implements System.Collections.IComparer

    ' Specifies the Order to sort by (ascending or descending).
    Private sortOrderModifier As Integer = 1

    ' Constructor that allows the SortOrder to be specified. The parameter
    ' passed to the constructor may either be SortOrder.Ascending or 
    ' SortOrder.Descending.
    Sub New(ByVal sortOrder As SortOrder)

        ' Any other SortOrder, such as None, keeps ascending order.
        If sortOrder = sortOrder.Descending Then
            sortOrderModifier = -1
        ElseIf sortOrder = sortOrder.Ascending Then
            sortOrderModifier = 1
        End If
    End Sub    ' New

    ''' <summary>
    ''' Both rows must hold an Image in cell 1. A Nothing value throws at .Width. Equal widths
    ''' return 0, so ties have no fixed order.
    ''' </summary>
    Function Compare(ByVal x As [Object], ByVal y As [Object]) As Integer _
           Implements System.Collections.IComparer.Compare

        Dim d1 As System.Windows.Forms.DataGridViewRow = DirectCast(x, DataGridViewRow)
        Dim d2 As System.Windows.Forms.DataGridViewRow = DirectCast(y, DataGridViewRow)
        ' Compares the widths of the images in column 1 of both rows.

        Dim i1 As System.Drawing.Image = DirectCast(d1.Cells(1).Value, Image)
        Dim i2 As System.Drawing.Image = DirectCast(d2.Cells(1).Value, Image)
        Return i1.Width.CompareTo(i2.Width) * sortOrderModifier
    End Function    ' Compare

End Class ' ImageComparer
