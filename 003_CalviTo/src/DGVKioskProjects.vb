Imports CCMServerLib
Imports CalviTo.DTKioskProjectInfo

''' <summary>
''' A grid of tbl_kiosk_project rows, each with a preview image and Copy, Edit and Delete buttons.
''' Edit and copy go to LayoutDesignerManager; delete goes to Main.
''' </summary>
Public Class DGVKioskProjects
    Inherits CCMDataGridView
    ''' <summary>
    ''' The three button icons are scaled to 0.7; noPreviewImage is kept at full size.
    ''' </summary>
    Private deleteImage As Bitmap
    Private editImage As Bitmap
    Private copyImage As Bitmap
    Private noPreviewImage As Bitmap

    Public Sub New(ByVal dgview As Windows.Forms.DataGridView, ByVal baseTable As CCMDataTable)
        MyBase.New(dgview, baseTable)
        _New()
    End Sub

    Private Sub _New()
        Dim table_name As String = "tbl_kiosk_project"
        Dim path = Application.StartupPath
        deleteImage = Util.ScaleImage(0.7F, New Bitmap(path + "/Img/delete_icon.png"))
        editImage = Util.ScaleImage(0.7F, New Bitmap(path + "/Img/edit_icon.png"))
        copyImage = Util.ScaleImage(0.7F, New Bitmap(path + "/Img/copy_icon.png"))
        noPreviewImage = New Bitmap(path + "/Img/nopreview.gif")

        AddDBColumn(cIndex.project_name.ToString, table_name, "Project Name", 100)
        AddImageColumn("previews", "Preview", True, 100)
        ' The preview formatter reads this hidden column to pick each row's image.
        AddHiddenDBColumn(cIndex.preview_id.ToString, table_name, "preview_id", 100)
        AddDBColumn(cIndex.description.ToString, table_name, "Description", 180)
        AddFixedImageColumn("copybtn", "Copy", copyImage, True, 40)
        AddFixedImageColumn("editbtn", "Edit", editImage, True, 40)
        AddFixedImageColumn("deletebtn", "Delete", deleteImage, True, 40)

        ' A row height of 75 leaves room for the preview image.
        DGV.RowTemplate.Height = 75
        InitDGV()
        AddHandler DGV.CellFormatting, AddressOf DGV_CellFormatting
        AddHandler DGV.CellClick, AddressOf dgv_CellClick
    End Sub

    Private Sub DGV_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs)
        Dim grid As Windows.Forms.DataGridView = DirectCast(sender, Windows.Forms.DataGridView)
        If grid.Columns(e.ColumnIndex).Name.Equals("previews") Then
            ' A null or DBNull preview_id is not a String, so TryCast gives Nothing and the row
            ' shows noPreviewImage.
            Dim preview_id As String = TryCast(grid.Rows(e.RowIndex).Cells(cIndex.preview_id.ToString).Value, String)
            If preview_id Is Nothing Then
                e.Value = noPreviewImage
            Else
                e.Value = PreviewManager.Instance().GetPreview(preview_id)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Header clicks (RowIndex -1) are ignored. For a data row, edit and copy receive the bound
    ''' DataRow, while delete receives this grid and the grid row in a one-item list.
    ''' </summary>
    Private Sub dgv_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim grid As DataGridView = CType(sender, DataGridView)
        If e.RowIndex >= 0 Then
            Dim row As DataRow = CType(grid.Rows(e.RowIndex).DataBoundItem, DataRowView).Row
            If e.ColumnIndex = DGV.Columns("editbtn").Index Then
                LayoutDesignerManager.Instance.EditProject(row)
            ElseIf e.ColumnIndex = DGV.Columns("deletebtn").Index Then
                Dim dlist As List(Of DataGridViewRow) = New List(Of DataGridViewRow)
                dlist.Add(grid.Rows(e.RowIndex))
                Main.KioskProjectsDeleteRows(Me, dlist)
            ElseIf e.ColumnIndex = DGV.Columns("copybtn").Index Then
                LayoutDesignerManager.Instance.CopyProject(row)
            End If
        End If
    End Sub
End Class
