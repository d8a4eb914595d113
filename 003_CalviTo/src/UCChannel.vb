''' <summary>
''' Buttons of the channel panel that hand their work to Main: one asks for a new channel row, and
''' the other two gather either the selected rows or every row of Main's channel grid into a list
''' first. That list then goes to ChannelDeleteRows in a single call, made only after the loop over
''' the grid's rows has finished.
''' </summary>
Public Class UCChannel

    Private Sub btnNewChannel_Click(sender As Object, e As EventArgs) Handles btnNewChannel.Click
        Main.ChannelNewRow()
    End Sub

    Private Sub btnClearSelected_Click(sender As Object, e As EventArgs) Handles btnClearSelected.Click
        Dim rows As New List(Of DataGridViewRow)
        For Each row As DataGridViewRow In Main.DGVChannels.DGV.Rows
            If (row.Selected = True) Then
                rows.Add(row)
            End If
        Next
        Main.ChannelDeleteRows(Main.DGVChannels, rows)
    End Sub

    Private Sub btnClearAll_Click(sender As Object, e As EventArgs) Handles btnClearAll.Click
        Dim rows As New List(Of DataGridViewRow)
        For Each row As DataGridViewRow In Main.DGVChannels.DGV.Rows
            rows.Add(row)
        Next
        Main.ChannelDeleteRows(Main.DGVChannels, rows)
    End Sub

End Class
