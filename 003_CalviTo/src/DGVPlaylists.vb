''' <summary>
''' Builds a grid of saved playlists over tbl_playlist_info, with name, description, a preview
''' thumbnail and copy, edit and delete icon buttons, and sends clicks on those buttons to Main.
''' _New loads and scales the icons, declares the columns and calls InitDGV. Only after InitDGV does
''' it touch DGV's columns, row template and events, since the "previews" column must exist by then.
''' The CellFormatting handler fills each preview cell while painting, using the hidden preview_id
''' cell of the same row and PreviewManager. It falls back to this grid's own placeholder bitmap.
''' </summary>
Public Class DGVPlaylists
    Inherits CCMServerLib.CCMDataGridView

    Public Sub New(ByVal baseTable As CCMServerLib.CCMDataTable)
        MyBase.New(baseTable)
        _New()
    End Sub 'New

    Public Sub New(ByVal dgview As DataGridView, ByVal baseTable As CCMServerLib.CCMDataTable)
        MyBase.New(dgview, baseTable)
        _New()
    End Sub 'New

    Private deleteImage As Bitmap
    Private editImage As Bitmap
    Private infoImage As Bitmap
    Private copyImage As Bitmap

    ''' <summary>
    ''' Replaces New
    ''' </summary>
    ''' <remarks></remarks>
    Sub _New()
        Dim PlaylistTable = "tbl_playlist_info"

        Dim AppPath As String = Application.StartupPath
        Dim DeleteIconPath As String = AppPath & "/Img/delete_icon.png"
        Dim EditIconPath As String = AppPath & "/Img/edit_icon.png"
        Dim copyIconPath As String = AppPath & "/Img/copy_icon.png"
        ' Each icon is read from the Img folder under the executable's startup path and scaled by
        ' 0.7, so a missing icon file throws here before any column is added.
        deleteImage = Util.ScaleImage(0.7, New Bitmap(DeleteIconPath))
        editImage = Util.ScaleImage(0.7, New Bitmap(EditIconPath))
        copyImage = Util.ScaleImage(0.7, New Bitmap(copyIconPath))

        AddDBColumn(DTPlaylistInfo.cIndex.playlist_name.ToString, PlaylistTable, "Playlist Name", 70)
        AddDBColumn(DTPlaylistInfo.cIndex.description.ToString, PlaylistTable, "Description", 80)
        AddImageColumn("previews", "Preview", True, 100)
        ' The column stays hidden, but the preview formatter reads this cell by the preview_id
        ' name to find each row's thumbnail.
        AddHiddenDBColumn(DTMedia.cIndex.preview_id.ToString, PlaylistTable, "preview_id", 162)

        AddFixedImageColumn("copybtn", "Copy", copyImage, True, 26)
        AddFixedImageColumn("editbtn", "Edit", editImage, True, 26)
        AddFixedImageColumn("deletebtn", "Delete", deleteImage, True, 26)

        InitDGV()
        DGV.Columns("previews").CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleLeft

        AddHandler DGV.CellClick, AddressOf dgv_CellClick


        ' Preview image stuff
        Const NoPreviewPLPath As String = "/Img/noPLpreview.jpg"
        Dim nopreviewpath As String = AppPath & NoPreviewPLPath
        noPreviewImage = New Bitmap(nopreviewpath)


        AddHandler DGV.CellFormatting, AddressOf DGV_CellFormatting


        ' The 38-pixel height applies to rows generated from the template after this point.
        DGV.RowTemplate.Height = 38    ' sets the row height
    End Sub '_New

    Private noPreviewImage As Bitmap

    Private Sub dgv_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        Dim grid As DataGridView = sender

        ' Clicks on the column header arrive with RowIndex -1 and are ignored. The cast below
        ' requires each row to be bound through a DataRowView.
        If e.RowIndex >= 0 Then
            Dim r As DataRow = CType(grid.Rows(e.RowIndex).DataBoundItem, DataRowView).Row

            If e.ColumnIndex = DGV.Columns("editbtn").Index Then
                Main.PlaylistEditRow(r)
            ElseIf e.ColumnIndex = DGV.Columns("deletebtn").Index Then
                Dim RemoveRows As New List(Of DataGridViewRow)
                RemoveRows.Add(grid.Rows(e.RowIndex))
                ' Main receives this grid and a list holding just the clicked row, so one routine
                ' can also handle multi-row deletes.
                Main.PlaylistDeleteRows(Me, RemoveRows)
            ElseIf e.ColumnIndex = DGV.Columns("copybtn").Index Then
                Main.PlaylistCopyRow(r)
            End If   ' end editbtn test
        End If
    End Sub 'dgv_CellClick

    Private Sub DGV_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs)
        Dim grid As DataGridView = sender

        If grid.Columns(e.ColumnIndex).Name.Equals("previews") Then
            ' TryCast yields Nothing for a DBNull or non-string cell, which sends that row to the
            ' placeholder image.
            Dim ID As String = TryCast(grid.Rows(e.RowIndex).Cells(DTPlaylistInfo.cIndex.preview_id.ToString).Value, String)

            If IsNothing(ID) Then
                e.Value = noPreviewImage
            ElseIf ID = PreviewManager.Instance.NoPreviewID Then
                e.Value = noPreviewImage
            Else
                Dim img As Bitmap
                img = PreviewManager.Instance.GetPreview(ID)
                ' Reference equality detects the manager's generic fallback bitmap, so this grid
                ' shows its playlist-specific placeholder instead.
                If Object.ReferenceEquals(img, PreviewManager.Instance.NoPreviewImage) Then
                    e.Value = noPreviewImage
                Else
                    e.Value = img
                End If
            End If
        End If
    End Sub 'DGV_CellFormatting

End Class
