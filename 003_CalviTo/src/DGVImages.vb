Imports CCMServerLib
''' <summary>
''' Grid over tbl_images rows showing file, path, a preview image, a sortable size and a select
''' checkbox; the image table uses the media table's column names.
''' </summary>
Public Class DGVImages
    Inherits CCMDataGridView

    Dim noPreviewImage As Bitmap

    Public Sub New(ByVal dgview As DataGridView, ByVal baseTable As CCMDataTable)
        MyBase.New(dgview, baseTable)
        _New()
    End Sub

    Private Sub _New()
        Dim tableName As String = "tbl_images"

        ' The first argument is the column name, taken from the DTMedia enum. The preview
        ' formatter and the sort handler find columns by these names.
        MyBase.AddDBColumn(DTMedia.cIndex.file_name.ToString, tableName, "File", 100)
        MyBase.AddDBColumn(DTMedia.cIndex.file_path.ToString, tableName, "Path", 200)
        MyBase.AddImageColumn("previews", "Preview", True, 100)
        MyBase.AddHiddenDBColumn(DTMedia.cIndex.preview_path.ToString, tableName, "media_preview_src", 100)
        MyBase.AddHiddenDBColumn(DTMedia.cIndex.preview_id.ToString, tableName, DTMedia.cIndex.preview_id.ToString, 100)
        ' This hidden column holds the byte count, which DTMedia types as Long. It is the real
        ' sort key behind the visible Size text.
        MyBase.AddHiddenDBColumn(DTMedia.cIndex.media_size.ToString, tableName, "Size hidden", 100)
        MyBase.AddDBColumn(DTMedia.cIndex.media_hr_size.ToString, tableName, "Size", 100)
        ' The select checkbox is not a database column, so it is added without a table name.
        MyBase.AddCheckBoxColumn("Select", True, 60)

        MyBase.InitDGV()
        ' Programmatic mode stops the grid from sorting the size text on its own, where a string
        ' compare would put "9" after "10". The header click handler sorts by the hidden byte
        ' count instead.
        MyBase.DGV.Columns(DTMedia.cIndex.media_hr_size.ToString()).SortMode = DataGridViewColumnSortMode.Programmatic

        ' This image is not scaled. The formatter shows it for any row without a usable preview
        ' id.
        noPreviewImage = New Bitmap(Application.StartupPath + "/Img/nopreview.gif")

        AddHandler DGV.CellFormatting, AddressOf DGV_CellFormatting
        ' A row height of 75 gives the preview image room in each row.
        DGV.RowTemplate.Height = 75
        AddHandler DGV.ColumnHeaderMouseClick, AddressOf dgv_ColumnHeaderMouseClick
    End Sub

    ''' <summary>
    ''' The Size column sorts by the hidden byte count, as in DGVVideos.
    ''' </summary>
    Private Sub dgv_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs)
        ' Each click on Size flips the order: Ascending becomes Descending, and Descending or None
        ' becomes Ascending, so the first click sorts smallest first. The glyph is set on the
        ' visible Size header, because the hidden column that is sorted cannot show one.
        If (DGV.Columns(e.ColumnIndex).Name.Equals(DTMedia.cIndex.media_hr_size.ToString)) Then
            Dim sortColumn As DataGridViewColumn = DGV.Columns(DTMedia.cIndex.media_hr_size.ToString)
            Dim sortByColumn As DataGridViewColumn = DGV.Columns(DTMedia.cIndex.media_size.ToString)
            Select Case sortColumn.HeaderCell.SortGlyphDirection
                Case SortOrder.Ascending
                    DGV.Sort(sortByColumn, System.ComponentModel.ListSortDirection.Descending)
                    sortColumn.HeaderCell.SortGlyphDirection = SortOrder.Descending
                Case SortOrder.Descending, SortOrder.None
                    DGV.Sort(sortByColumn, System.ComponentModel.ListSortDirection.Ascending)
                    sortColumn.HeaderCell.SortGlyphDirection = SortOrder.Ascending
            End Select
        End If
    End Sub

    ''' <summary>
    ''' This runs each time a cell is formatted for display. Only the Preview column's value is
    ''' replaced, so the other cells keep their bound text.
    ''' </summary>
    Private Sub DGV_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs)
        Dim grid As DataGridView = DirectCast(sender, DataGridView)
        If (grid.Columns(e.ColumnIndex).Name.Equals("previews")) Then
            ' TryCast gives Nothing for DBNull or any value that is not a string, so those rows
            ' fall back to noPreviewImage.
            Dim previewId As String = TryCast(grid.Rows(e.RowIndex).Cells(DTMedia.cIndex.preview_id.ToString()).Value, String)
            If previewId Is Nothing Then
                e.Value = noPreviewImage
            Else
                e.Value = PreviewManager.Instance.GetPreview(previewId)
            End If
        End If
    End Sub

End Class
