' Grid view over the template table that shows each layout's name, a preview thumbnail, its
' description and three clickable icon columns for copy, edit and delete. Both constructors end in
' _New, which loads the icon bitmaps from the Img folder beside the executable, defines the
' columns and hooks two grid events. Cell formatting fills the Preview column at display time from
' the row's hidden preview_id. A click on an icon column hands the bound DataRow to the layout
' designer, or passes its grid row to the main form's delete routine.
Imports CCMServerLib
Imports System.Windows.Forms
Imports CalviTo.DTTemplateInfo

Public Class DGVTemplates
    Inherits CCMDataGridView
    Private deleteImage As Bitmap
    Private editImage As Bitmap
    Private infoImage As Bitmap
    Private copyImage As Bitmap
    Private noPreviewImage As Bitmap

    Public Sub New(ByVal baseTable As CCMDataTable)
        MyBase.New(baseTable)
        _New()
    End Sub

    Public Sub New(ByVal dgview As Windows.Forms.DataGridView, ByVal baseTable As CCMDataTable)
        MyBase.New(dgview, baseTable)
        _New()
    End Sub

    ''' <summary>
    ''' Shared setup for both constructors. Each image file must exist under
    ''' Application.StartupPath\Img, because the Bitmap constructor throws when a file can't be
    ''' loaded. The three button icons go through Util.ScaleImage with 0.7, while the placeholder
    ''' keeps its own size.
    ''' </summary>
    Public Sub _New()
        Dim table_name As String = "tbl_template"
        Dim path = Application.StartupPath
        Dim imgPath = path + "/Img/delete_icon.png"
        Dim editImgPath = path + "/Img/edit_icon.png"
        Dim copyImgPath = path + "/Img/copy_icon.png"
        deleteImage = Util.ScaleImage(0.7F, New Bitmap(imgPath))
        editImage = Util.ScaleImage(0.7F, New Bitmap(editImgPath))
        copyImage = Util.ScaleImage(0.7F, New Bitmap(copyImgPath))

        Dim noPreviewPath = path + "/Img/nopreview.gif"
        noPreviewImage = New Bitmap(noPreviewPath)

        ' The names given here ("previews", "copybtn", "editbtn", "deletebtn" and the preview_id
        ' enum name) are the keys the two handlers look up, so renaming one here breaks the
        ' matching handler.
        AddDBColumn(cIndex.template_name.ToString, table_name, "Layout Name", 100)
        AddImageColumn("previews", "Preview", True, 100)
        AddHiddenDBColumn(cIndex.preview_id.ToString, table_name, "preview_id", 100)
        AddDBColumn(cIndex.description.ToString, table_name, "Description", 180)
        AddFixedImageColumn("copybtn", "Copy", copyImage, True, 40)
        AddFixedImageColumn("editbtn", "Edit", editImage, True, 40)
        AddFixedImageColumn("deletebtn", "Delete", deleteImage, True, 40)

        DGV.RowTemplate.Height = 75
        InitDGV()
        AddHandler DGV.CellFormatting, AddressOf DGV_CellFormatting
        AddHandler DGV.CellClick, AddressOf dgv_CellClick

    End Sub

    Private Sub DGV_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs)
        Dim grid As Windows.Forms.DataGridView = DirectCast(sender, Windows.Forms.DataGridView)
        If grid.Columns(e.ColumnIndex).Name.Equals("previews") Then
            ' change the null previews to the no previews image. must set here because datatables dont like pictures
            ' this should only happen when a new layout is created or loaded before a new thumbnail cna be generated
            Dim preview_id As String = TryCast(grid.Rows(e.RowIndex).Cells(cIndex.preview_id.ToString).Value, String)
            If preview_id Is Nothing Then
                e.Value = noPreviewImage
            Else
                Dim previewImage = PreviewManager.Instance().GetPreview(preview_id)
                e.Value = previewImage
            End If
        End If
    End Sub


    Private Sub dgv_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim grid As DataGridView = CType(sender, DataGridView)

        ' Header clicks arrive with RowIndex -1 and fall through to Exit Sub; the DataRowView cast
        ' relies on the grid being bound to a DataTable or DataView.
        If e.RowIndex >= 0 Then
            Dim row As DataRow = CType(grid.Rows(e.RowIndex).DataBoundItem, DataRowView).Row

            If e.ColumnIndex = DGV.Columns("editbtn").Index Then
                LayoutDesignerManager.Instance.EditLayout(row)

            ElseIf e.ColumnIndex = DGV.Columns("deletebtn").Index Then
                ' Delete reuses the list-based routine on the main form by wrapping the single
                ' clicked row in a one-item list.
                Dim dlist As List(Of DataGridViewRow) = New List(Of DataGridViewRow)
                dlist.Add(grid.Rows(e.RowIndex))
                Main.TemplateDeleteRows(Me, dlist)
            ElseIf e.ColumnIndex = DGV.Columns("copybtn").Index Then
                LayoutDesignerManager.Instance.CopyLayout(row)
            Else
                Exit Sub
            End If
        Else
            Exit Sub
        End If
    End Sub
End Class
