' Sets up a grid over the music table. Both constructors pass the table, and optionally an
' existing grid, to the base class and then call _New, which registers the file, path and size
' columns and a selection check box before InitDGV sets the grid up.
Imports CCMServerLib


Public Class DGVMusic
    Inherits CCMDataGridView


    Dim MusicPreviewImage As Bitmap

    Public Sub New(baseTable As CCMDataTable)
        MyBase.New(baseTable)
        _New()
    End Sub

    Public Sub New(dgview As DataGridView, baseTable As CCMDataTable)
        MyBase.New(dgview, baseTable)
        _New()
    End Sub

    Public Sub _New()
        Dim tableName = "tbl_music"

        ' these columns are defined explicitly here and cannot be changed
        ' (defined by QSEncrypt)

        AddDBColumn(DTMedia.cIndex.file_name.ToString(), tableName, "File", 140)
        AddDBColumn(DTMedia.cIndex.file_path.ToString(), tableName, "Path", 200)
        ' The raw size stays hidden; the readable size is the one shown.
        AddHiddenDBColumn(DTMedia.cIndex.media_size.ToString(), tableName, "Size hidden", 100)
        AddDBColumn(DTMedia.cIndex.media_hr_size.ToString(), tableName, "Size", 60)

        AddCheckBoxColumn("Select", True, 40)

        'call the base function to initialize the datagrid
        InitDGV()

        Dim startupPath = Application.StartupPath
    End Sub

    Private Sub DGV_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs)
        Dim grid As DataGridView = DirectCast(sender, DataGridView)

        ' Only cells in a column named previews have their value replaced by the shared preview
        ' bitmap.
        If grid.Columns(e.ColumnIndex).Name.Equals("previews") Then
            Dim sRow = grid.Rows(e.RowIndex)
            e.Value = MusicPreviewImage
        End If
    End Sub
End Class
