''' <summary>
''' Makes a new preview for the video grid's current row from the frame at the chosen second.
''' </summary>
Public Class DialogPreviewGenerate

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim MyDT As DTMedia = Main.DGVVideos.CCMDT
        Dim pm As PreviewManager = PreviewManager.Instance
        If Not IsNothing(Main.DGVVideos.DGV.CurrentRow) Then
            Dim row As DataRow = CType(Main.DGVVideos.DGV.CurrentRow.DataBoundItem, DataRowView).Row
            Dim dur As Integer = 0
            Dim oldpreview As String = CStr(MyDT.GetData(row, 11, ""))
            Dim f As String = pm.AutoGenerateOnePreview(CStr(row(1)), CInt(nudSeconds.Value), dur)
            row(11) = f
            row(12) = dur
            Dim msg As String = ""
            ' As when a video is added: the old preview goes once the row is saved, the new one
            ' when the save fails.
            If MyDT.ApplyChangesToDB(msg) Then
                pm.DeletePreview(oldpreview)
            Else
                CodeProject.Dialog.MsgBox.Show(Me, "database error! " & msg, "")
                MyDT.Table.RejectChanges()
                pm.DeletePreview(f)
            End If
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
