Public Class DialogSelectVideo

    ''' <summary>
    ''' Lists the videos by name, with the entry at index selected first. On OK, file gets the
    ''' chosen video's name.
    ''' </summary>
    Public Shared Function RunDialog(ByVal index As Integer, ByRef file As String) As DialogResult
        Dim dlg As New DialogSelectVideo
        For Each dr As DataRow In Main.DataManager.DataTableMedia.Table.Rows
            dlg.lbVideos.Items.Add(CStr(dr(0)))
        Next
        If index >= 0 AndAlso index < dlg.lbVideos.Items.Count Then dlg.lbVideos.SelectedIndex = index
        Dim result As DialogResult = dlg.ShowDialog()
        If result = DialogResult.OK Then file = CStr(dlg.lbVideos.SelectedItem)
        Return result
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click, lbVideos.DoubleClick
        If lbVideos.SelectedItem IsNot Nothing Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub
End Class
