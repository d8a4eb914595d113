''' <summary>
''' Buttons of the playlist panel that pass their work to Main: one asks for a new playlist row. The
''' other two collect either the selected rows or all rows of Main's playlist grid into a list. They
''' then pass that list in one call to PlaylistDeleteRows, once the loop over the grid's rows is
''' done.
''' </summary>
Public Class UCPlaylistPanel

    Private Sub btnNewPlaylist_Click(sender As Object, e As EventArgs) Handles btnNewPlaylist.Click
        Main.PlaylistNewRow()
    End Sub

    Private Sub btnClearSelected_Click(sender As Object, e As EventArgs) Handles btnClearSelected.Click
        Dim rows As New List(Of DataGridViewRow)
        For Each row As DataGridViewRow In Main.DGVPlaylists.DGV.Rows
            If (row.Selected = True) Then
                rows.Add(row)
            End If
        Next
        Main.PlaylistDeleteRows(Main.DGVPlaylists, rows)
    End Sub

    Private Sub btnClearAll_Click(sender As Object, e As EventArgs) Handles btnClearAll.Click
        Dim rows As New List(Of DataGridViewRow)
        For Each row As DataGridViewRow In Main.DGVPlaylists.DGV.Rows
            rows.Add(row)
        Next
        Main.PlaylistDeleteRows(Main.DGVPlaylists, rows)
    End Sub

End Class
