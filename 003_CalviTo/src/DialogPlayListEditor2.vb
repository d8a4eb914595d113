''' <summary>
''' Names and describes a playlist and puts videos, images, music, streams and websites in order,
''' with durations. Saved as a PlayListObj in column 2 of tbl_playlist_info, with a preview made
''' from the first items' previews in column 4.
''' </summary>
Public Class DialogPlayListEditor2
    Private mDM As DataManagerQS
    ' The row being edited; Nothing for a new playlist or a copy.
    Private mRow As DataRow

    Public Sub New(ByVal dm As DataManagerQS)
        InitializeComponent()
        mDM = dm
        cbSource.SelectedIndex = 0
    End Sub

    Public Sub New(ByVal dm As DataManagerQS, ByVal row As DataRow)
        Me.New(dm)
        mRow = row
        tbName.Text = dm.DataTablePlaylistInfo.GetData(row, 0, "")
        tbName.Enabled = False
        tbDescription.Text = dm.DataTablePlaylistInfo.GetData(row, 1, "")
        Dim xml As String = dm.DataTablePlaylistInfo.GetData(row, 2, "")
        If xml.Length <> 0 Then
            For Each pi As PlaylistItem In PlayListObj.DeSerialize(xml).PlayList
                mlPlaylist.AddItem(MakeTile(pi))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Opens the editor on a copy of the row, to be saved under a new name.
    ''' </summary>
    Public Shared Function ShowMakeCopy(ByVal dm As DataManagerQS, ByVal row As DataRow) As DialogResult
        Dim d As New DialogPlayListEditor2(dm, row)
        d.mRow = Nothing
        d.tbName.Enabled = True
        d.tbName.Text = "Copy of " & d.tbName.Text
        Return d.ShowDialog()
    End Function

    Public Function DeletePLRows(ByVal dgv As DGVPlaylists, ByVal rows As List(Of DataGridViewRow)) As Boolean
        Return DeleteEditorRows(dgv, rows, DTPlaylistInfo.cIndex.preview_id)
    End Function

    ''' <summary>
    ''' The preview of the item's video, image or music row; Nothing for other items or when the
    ''' row has none.
    ''' </summary>
    Private Shared Function GetItemPreview(ByVal dm As DataManagerQS, ByVal pi As PlaylistItem) As Bitmap
        Dim dt As CCMServerLib.CCMDataTable = Nothing
        Select Case pi.Type
            Case PlaylistItem.PlaylistItemType.pliVideo : dt = dm.DataTableMedia
            Case PlaylistItem.PlaylistItemType.pliImage : dt = dm.DataTableImages
            Case PlaylistItem.PlaylistItemType.pliMusic : dt = dm.DataTableMusic
        End Select
        If dt Is Nothing Then Return Nothing
        Dim row As DataRow = dt.Table.Rows.Find(pi.FileName)
        If row Is Nothing Then Return Nothing
        Dim img As Bitmap = PreviewManager.Instance.GetPreview(dt.GetData(row, 11, ""))
        Return If(img Is PreviewManager.Instance.NoPreviewImage, Nothing, img)
    End Function

    ''' <summary>
    ''' Makes the playlist's preview from the previews of its first four items that have one and
    ''' stores it in the row, replacing the old one.
    ''' </summary>
    Public Shared Sub UpdatePlaylistPreview(ByVal dm As DataManagerQS, ByVal name As String)
        Dim dt As DTPlaylistInfo = dm.DataTablePlaylistInfo
        Dim row As DataRow = dt.Table.Rows.Find(name)
        If row Is Nothing Then Return
        Dim bmp As New Bitmap(128, 72)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.Black)
            Dim xml As String = dt.GetData(row, 2, "")
            If xml.Length <> 0 Then
                Dim n As Integer = 0
                For Each pi As PlaylistItem In PlayListObj.DeSerialize(xml).PlayList
                    Dim img As Bitmap = GetItemPreview(dm, pi)
                    If img IsNot Nothing AndAlso n < 4 Then
                        g.DrawImage(img, (n Mod 2) * 64, (n \ 2) * 36, 64, 36)
                        n += 1
                    End If
                Next
            End If
        End Using
        PreviewManager.Instance.DeletePreview(dt.GetData(row, 4, ""))
        dt.SetData(row, 4, PreviewManager.Instance.GeneratePreviewFromBitMap(bmp))
        Dim msg As String = ""
        If Not dt.ApplyChangesToDB(msg) Then dt.Table.RejectChanges()
    End Sub

    Private Function MakeTile(ByVal pi As PlaylistItem) As ucMediaItem
        Dim t As New ucMediaItem
        t.SetMediaItemData(pi.FileName, pi.ToString, If(pi.Duration > 0, String.Format("Duration: {0} s", pi.Duration), ""), GetItemPreview(mDM, pi), pi)
        Return t
    End Function

    Private Sub cbSource_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbSource.SelectedIndexChanged
        mlSource.Clear()
        Dim dt As CCMServerLib.CCMDataTable = {mDM.DataTableMedia, mDM.DataTableImages, mDM.DataTableMusic, mDM.DataTableChannelInfo, mDM.DataTableWebsiteInfo}(cbSource.SelectedIndex)
        For Each row As DataRow In dt.Table.Rows
            Dim pi As New PlaylistItem
            pi.FileName = dt.GetData(row, 0, "")
            Select Case cbSource.SelectedIndex
                Case 0 : pi.Type = PlaylistItem.PlaylistItemType.pliVideo
                Case 1 : pi.Type = PlaylistItem.PlaylistItemType.pliImage
                Case 2 : pi.Type = PlaylistItem.PlaylistItemType.pliMusic
                Case 3
                    pi.Type = If(CStr(dt.GetData(row, DTChannelInfo.cIndex.channel_type, "")) = "tuner", PlaylistItem.PlaylistItemType.pliChannelTuner, PlaylistItem.PlaylistItemType.pliChannelStream)
                    pi.channelData = dt.GetData(row, DTChannelInfo.cIndex.channel_data, "")
                Case 4
                    pi.Type = PlaylistItem.PlaylistItemType.pliChannelBrowser
                    pi.channelData = dt.GetData(row, DTWebsiteInfo.cIndex.website_address, "")
            End Select
            ' Videos and music play to their end; the others show for the chosen time.
            If cbSource.SelectedIndex <> 0 AndAlso cbSource.SelectedIndex <> 2 Then pi.Duration = CInt(nudDuration.Value)
            mlSource.AddItem(MakeTile(pi))
        Next
    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
        For Each t As ucMediaItem In mlSource.ClonedSelectedItems
            mlPlaylist.AddItem(t)
        Next
    End Sub

    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemove.Click
        For Each t As ucMediaItem In mlPlaylist.SelectedItems
            mlPlaylist.RemoveItem(t)
        Next
    End Sub

    Private Sub btnSetDuration_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetDuration.Click
        For Each t As ucMediaItem In mlPlaylist.SelectedItems
            ' Tiles cloned from the same source share an item, so each gets its own copy here.
            Dim pi As PlaylistItem = CType(t.Tag, PlaylistItem).Copy
            pi.Duration = CInt(nudDuration.Value)
            t.SetMediaItemData(pi.FileName, pi.ToString, String.Format("Duration: {0} s", pi.Duration), t.PictureBox1.Image, pi)
        Next
    End Sub

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        Dim plo As New PlayListObj
        plo.PlayListName = tbName.Text.Trim()
        For Each t As ucMediaItem In mlPlaylist.Items
            plo.PlayList.Add(CType(t.Tag, PlaylistItem).Copy)
        Next
        If Not SaveEditorRow(Me, mDM.DataTablePlaylistInfo, mRow, {tbName.Text, tbDescription.Text, plo.Serialize()}, "playlist") Then Return
        UpdatePlaylistPreview(mDM, tbName.Text.Trim())
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
