' Shows media rows from tbl_media as a grid with visible file, path and size columns, a preview
' image column and a select checkbox, plus hidden columns holding the preview source, the preview
' id and a second size value. Both constructors hand off to _New, which registers the columns,
' initializes the grid, loads a fallback image and wires three event handlers. Cell formatting
' fills each preview cell from PreviewManager by the row's hidden preview id. A click on the Size
' header sorts by the hidden size column instead, and a double-click on a preview opens
' DialogPreviewGenerate.
Imports System.Drawing
Imports System.Windows.Forms
Imports CCMServerLib
Public Class DGVVideos
    Inherits CCMServerLib.CCMDataGridView


    Dim SuperTestCount As Long
    Dim noPreviewImage As Bitmap

    Public Sub New(ByVal baseTable As CCMDataTable)
        MyBase.New(baseTable)
        _New()
    End Sub

    Public Sub New(ByVal dgview As DataGridView, ByVal baseTable As CCMServerLib.CCMDataTable)
        MyBase.New(dgview, baseTable)
        _New()
    End Sub

    Public Sub _New()
        Dim tableName As String = "tbl_media"

        MyBase.AddDBColumn(DTMedia.cIndex.file_name.ToString, tableName, "File", 100)
        MyBase.AddDBColumn(DTMedia.cIndex.file_path.ToString, tableName, "Path", 200)

        MyBase.AddImageColumn("previews", "Preview", True, 100)
        MyBase.AddHiddenDBColumn(DTMedia.cIndex.preview_path.ToString, tableName, "media_preview_src", 100)
        MyBase.AddHiddenDBColumn(DTMedia.cIndex.preview_id.ToString, tableName, DTMedia.cIndex.preview_id.ToString, 100)

        MyBase.AddHiddenDBColumn(DTMedia.cIndex.media_size.ToString, tableName, "Size hidden", 100)
        MyBase.AddDBColumn(DTMedia.cIndex.media_hr_size.ToString, tableName, "Size", 100)
        MyBase.AddCheckBoxColumn("Select", True, 60)

        ' The columns are looked up by their cIndex names right after this, so the sort-mode
        ' change has to follow InitDGV rather than precede it.
        MyBase.InitDGV()
        ' Programmatic mode stops the grid from sorting the displayed Size text itself, so the
        ' header click handler can sort by the hidden size column instead.
        MyBase.DGV.Columns(DTMedia.cIndex.media_hr_size.ToString()).SortMode = DataGridViewColumnSortMode.Programmatic

        ' The path is taken relative to the startup folder, and the Bitmap constructor throws if
        ' the file is missing there, which makes the whole grid construction fail.
        Dim noPreviewImageFileName As String = Application.StartupPath + "/Img/nopreview.gif"
        noPreviewImage = New Bitmap(noPreviewImageFileName)

        AddHandler DGV.CellFormatting, AddressOf DGV_CellFormatting
        ' A taller row template gives room for the preview images.
        DGV.RowTemplate.Height = 75

        ' Counts how many times a preview cell has been formatted.
        SuperTestCount = 0


        AddHandler DGV.CellMouseDoubleClick, AddressOf dgv_CellClick
        AddHandler DGV.ColumnHeaderMouseClick, AddressOf dgv_ColumnHeaderMouseClick
    End Sub

    Private Sub dgv_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs)
        If (DGV.Columns(e.ColumnIndex).Name.Equals(DTMedia.cIndex.media_hr_size.ToString)) Then
            Dim sortColumn As DataGridViewColumn = DGV.Columns(DTMedia.cIndex.media_hr_size.ToString)
            Dim sortByColumn As DataGridViewColumn = DGV.Columns(DTMedia.cIndex.media_size.ToString)

            ' A first click, or a click after a descending sort, sorts ascending; a click after an
            ' ascending sort sorts descending. The glyph is set by hand on the visible column
            ' because the actual sort runs on the hidden one.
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

    Private Sub DGV_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs)
        Dim grid As DataGridView = DirectCast(sender, DataGridView)

        If (grid.Columns(e.ColumnIndex).Name.Equals("previews")) Then
            SuperTestCount += 1

            ' TryCast yields Nothing for any value that is not a String, such as DBNull, so rows
            ' without an id get the stock image.
            Dim previewId As String = TryCast(grid.Rows(e.RowIndex).Cells(DTMedia.cIndex.preview_id.ToString()).Value, String)

            If previewId Is Nothing Then
                'If there is not preview just insert the stock no preview image
                e.Value = noPreviewImage
            Else
                'Just use the preview manager
                Dim bmp As Image
                bmp = PreviewManager.Instance.GetPreview(previewId)

                e.Value = bmp
            End If
        End If
    End Sub

    Private Sub dgv_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        Dim grid As DataGridView = DirectCast(sender, DataGridView)
        ' RowIndex is -1 on the header row, so header double-clicks never open the dialog.
        If e.RowIndex >= 0 AndAlso e.ColumnIndex = DGV.Columns("previews").Index Then
            DialogPreviewGenerate.ShowDialog(Me)
        End If
    End Sub

End Class
