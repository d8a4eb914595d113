''' <summary>
''' Shows the layouts, playlists or kiosk projects with their previews and hands back the name
''' of the one picked. current may be a name or a "name - description" text; that row starts
''' selected.
''' </summary>
Public Class DialogPickLayout

    Public Shared Function ShowLayoutPicker(ByVal current As String, ByRef picked As String) As DialogResult
        Return ShowPicker("Pick a Layout", Main.DataManager.DataTableTemplateInfo, DTTemplateInfo.cIndex.preview_id, current, picked)
    End Function

    Public Shared Function ShowPlaylistPicker(ByVal current As String, ByRef picked As String) As DialogResult
        Return ShowPicker("Pick a Playlist", Main.DataManager.DataTablePlaylistInfo, DTPlaylistInfo.cIndex.preview_id, current, picked)
    End Function

    Public Shared Function ShowKioskProjectPicker(ByVal current As String, ByRef picked As String) As DialogResult
        ' Kiosk projects keep their preview id in column 3, passed as a bare index where the other
        ' pickers pass a cIndex value.
        Return ShowPicker("Pick a Kiosk Project", Main.DataManager.DataTableKioskProjectInfo, 3, current, picked)
    End Function

    Private Shared Function ShowPicker(ByVal title As String, ByVal dt As CCMServerLib.CCMDataTable, ByVal previewCol As Integer, ByVal current As String, ByRef picked As String) As DialogResult
        Dim dlg As New DialogPickLayout
        dlg.Text = title
        If current Is Nothing Then current = ""
        For Each row As DataRow In dt.Table.Rows
            Dim name As String = dt.GetData(row, 0, "")
            Dim desc As String = dt.GetData(row, 1, "")
            Dim img As Bitmap = PreviewManager.Instance.GetPreview(dt.GetData(row, previewCol, ""))
            ' Stored under the row name, which is also the item's image key, so a row without a
            ' preview shows no picture.
            If img IsNot Nothing Then dlg.ImageList1.Images.Add(name, img)
            Dim item As ListViewItem = dlg.lvItems.Items.Add(name, If(desc.Length = 0, name, name & " - " & desc), name)
            ' For example, current "Lobby - main screen" selects the row named Lobby, as does
            ' "Lobby". A row named "Lob" is not selected, because " - " must follow the whole
            ' name.
            item.Selected = (current = name OrElse current.StartsWith(name & " - "))
        Next
        Dim res As DialogResult = dlg.ShowDialog()
        ' OK is set only with a selection, so SelectedItems(0) exists. Its Name is the row name,
        ' not the shown text.
        If res = DialogResult.OK Then picked = dlg.lvItems.SelectedItems(0).Name
        Return res
    End Function

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click, lvItems.ItemActivate
        If lvItems.SelectedItems.Count = 0 Then Return
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
