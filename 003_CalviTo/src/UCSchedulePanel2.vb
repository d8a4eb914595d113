''' <summary>
''' Forwards button clicks to Main: the new-schedule button calls Main.Schedule2NewRow, while both
''' clear buttons copy rows of Main.DGVSchedules2's grid into a list, either only the selected rows
''' or all of them, and pass that list to Main.Schedule2DeleteRows. Enumeration of the grid finishes
''' before that call, so the rows are not being iterated while Main acts on them.
''' </summary>
Public Class UCSchedulePanel2

    Private Sub btnNewSchedule_Click(sender As Object, e As EventArgs) Handles btnNewSchedule.Click
        Main.Schedule2NewRow()
    End Sub

    Private Sub btnClearSelected_Click(sender As Object, e As EventArgs) Handles btnClearSelected.Click
        Dim rows As New List(Of DataGridViewRow)
        For Each row As DataGridViewRow In Main.DGVSchedules2.DGV.Rows
            If (row.Selected = True) Then
                rows.Add(row)
            End If
        Next
        Main.Schedule2DeleteRows(Main.DGVSchedules2, rows)
    End Sub

    Private Sub btnClearAll_Click(sender As Object, e As EventArgs) Handles btnClearAll.Click
        Dim rows As New List(Of DataGridViewRow)
        For Each row As DataGridViewRow In Main.DGVSchedules2.DGV.Rows
            rows.Add(row)
        Next
        Main.Schedule2DeleteRows(Main.DGVSchedules2, rows)
    End Sub

End Class
