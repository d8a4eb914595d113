Imports CCMServerLib

Public Class DGVEditor

    ''' <summary>
    ''' Marks the grid's selected rows deleted; the caller commits them to the database.
    ''' </summary>
    Public Shared Sub _DeleteSelectedRows(ByVal dgv As CCMDataGridView)
        For Each r As DataRow In dgv.GetSelectedRows()
            r.Delete()
        Next
    End Sub

End Class
