''' <summary>
''' Buttons of the template panel: a new layout is started through the shared LayoutDesignerManager
''' instance, and the export dialog is given Main's DataManager. The two delete buttons gather the
''' selected rows, or every row, of Main's template grid into a list. Only after that loop ends do
''' they hand the list to TemplateDeleteRows.
''' </summary>
Public Class UCTemplatePanel

    Private Sub btnNewLayout_Click(sender As Object, e As EventArgs) Handles btnNewLayout.Click
        LayoutDesignerManager.Instance.NewLayout()
    End Sub

    Private Sub btnExportLayout_Click(sender As Object, e As EventArgs) Handles btnExportLayout.Click
        DialogExportLayout.ShowExportDialog(Main.DataManager)
    End Sub

    Private Sub btnClearSelected_Click(sender As Object, e As EventArgs) Handles btnClearSelected.Click
        Dim rows As New List(Of DataGridViewRow)
        For Each row As DataGridViewRow In Main.DGVTemplates.DGV.Rows
            If (row.Selected = True) Then
                rows.Add(row)
            End If
        Next
        Main.TemplateDeleteRows(Main.DGVTemplates, rows)
    End Sub

    Private Sub btnClearAll_Click(sender As Object, e As EventArgs) Handles btnClearAll.Click
        Dim rows As New List(Of DataGridViewRow)
        For Each row As DataGridViewRow In Main.DGVTemplates.DGV.Rows
            rows.Add(row)
        Next
        Main.TemplateDeleteRows(Main.DGVTemplates, rows)
    End Sub

End Class
