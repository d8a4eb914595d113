''' <summary>
''' Relays button clicks to Main for the websites grid: the new-website button calls
''' Main.WebsiteNewRow, while the clear buttons copy either every row or only the selected rows of
''' Main.DGVWesbites's grid into a list and then hand it to Main.WebsiteDeleteRows. The grid is
''' walked completely before Main receives the list.
''' </summary>
Public Class UCWebsites

    Private Sub btnNewWebsite_Click(sender As Object, e As EventArgs) Handles btnNewWebsite.Click
        Main.WebsiteNewRow()
    End Sub

    Private Sub btnClearAll_Click(sender As Object, e As EventArgs) Handles btnClearAll.Click
        Dim rows As New List(Of DataGridViewRow)
        For Each row As DataGridViewRow In Main.DGVWesbites.DGV.Rows
            rows.Add(row)
        Next
        Main.WebsiteDeleteRows(Main.DGVWesbites, rows)
    End Sub

    Private Sub btnClearSelected_Click(sender As Object, e As EventArgs) Handles btnClearSelected.Click
        Dim rows As New List(Of DataGridViewRow)
        For Each row As DataGridViewRow In Main.DGVWesbites.DGV.Rows
            If (row.Selected = True) Then
                rows.Add(row)
            End If
        Next
        Main.WebsiteDeleteRows(Main.DGVWesbites, rows)
    End Sub

End Class
