Imports CCMServerLib

''' <summary>
''' Saving and deleting rows for the playlist, stream, website and schedule editors.
''' </summary>
Module DialogEditorUtil

    ''' <summary>
    ''' Writes values into the columns 0, 1, ... of row, or of a new row when row is Nothing, and
    ''' commits. Refuses an empty name (values(0)) and, for a new row, a name already in the table.
    ''' </summary>
    Public Function SaveEditorRow(ByVal owner As IWin32Window, ByVal dt As CCMDataTable, ByVal row As DataRow, ByVal values() As Object, ByVal what As String) As Boolean
        values(0) = CStr(values(0)).Trim()
        If values(0).Length = 0 Then
            CodeProject.Dialog.MsgBox.Show(owner, "Please enter a name for the " & what & ".", "")
            Return False
        End If
        If row Is Nothing AndAlso dt.Table.Rows.Find(values(0)) IsNot Nothing Then
            CodeProject.Dialog.MsgBox.Show(owner, String.Format("A {0} named ""{1}"" already exists.", what, values(0)), "")
            Return False
        End If
        Dim isNew As Boolean = row Is Nothing
        If isNew Then row = dt.Table.NewRow()
        For i As Integer = 0 To values.Length - 1
            dt.SetData(row, i, values(i))
        Next
        If isNew Then dt.Table.Rows.Add(row)
        Dim msg As String = ""
        If Not dt.ApplyChangesToDB(msg) Then
            CodeProject.Dialog.MsgBox.Show(owner, "Database error!" & msg, "")
            dt.Table.RejectChanges()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Deletes the given grid rows after the user confirms, and commits. With previewCol, the
    ''' previews of the deleted rows are removed too.
    ''' </summary>
    Public Function DeleteEditorRows(ByVal dgv As CCMDataGridView, ByVal rows As List(Of DataGridViewRow), Optional ByVal previewCol As Integer = -1) As Boolean
        dgv.SelectNone()
        For Each r As DataGridViewRow In rows
            r.Selected = True
        Next
        Dim picrows As List(Of DataRow) = dgv.GetSelectedRows()
        If picrows.Count = 0 Then
            CodeProject.Dialog.MsgBox.Show(dgv.DGV, "Please select item(s) to delete", "")
            Return False
        End If
        If CodeProject.Dialog.MsgBox.Show(dgv.DGV, "Are you sure you want to delete the selected item(s)?", "", MessageBoxButtons.YesNo) <> DialogResult.Yes Then Return False
        Dim previews As New List(Of String)
        If previewCol >= 0 Then previews = picrows.Select(Function(r) CStr(dgv.CCMDT.GetData(r, previewCol, ""))).ToList()
        DGVEditor._DeleteSelectedRows(dgv)
        Dim msg As String = ""
        If Not dgv.CCMDT.ApplyChangesToDB(msg) Then
            CodeProject.Dialog.MsgBox.Show(dgv.DGV, "Database error!" & msg, "")
            dgv.CCMDT.Table.RejectChanges()
            Return False
        End If
        For Each p As String In previews
            PreviewManager.Instance.DeletePreview(p)
        Next
        Return True
    End Function

End Module
