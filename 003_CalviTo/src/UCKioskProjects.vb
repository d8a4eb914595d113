''' <summary>
''' Wires the kiosk projects panel's buttons: one starts a new project through the layout designer
''' manager, and two gather rows of the main form's kiosk projects grid and pass them to the main
''' form's deletion routine.
''' </summary>
Public Class UCKioskProjects
    Private Sub btnNewProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewProject.Click
        LayoutDesignerManager.Instance.NewProject()
    End Sub

    Private Sub btnClearSelected_Click(sender As Object, e As EventArgs) Handles btnClearSelected.Click
        ' Selected rows are copied into a separate list, so the deletion routine gets a fixed set
        ' rather than the grid's own row collection.
        Dim rows As New List(Of DataGridViewRow)
        For Each row As DataGridViewRow In Main.DGVKioskProjects.DGV.Rows
            If (row.Selected = True) Then
                rows.Add(row)
            End If
        Next
        ' The call is still made with an empty list when no row is selected.
        Main.KioskProjectsDeleteRows(Main.DGVKioskProjects, rows)
    End Sub

    Private Sub btnClearAll_Click(sender As Object, e As EventArgs) Handles btnClearAll.Click
        Dim rows As New List(Of DataGridViewRow)
        For Each row As DataGridViewRow In Main.DGVKioskProjects.DGV.Rows
            rows.Add(row)
        Next
        Main.KioskProjectsDeleteRows(Main.DGVKioskProjects, rows)
    End Sub
End Class
