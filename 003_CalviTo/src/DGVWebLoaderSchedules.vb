Imports CCMServerLib
Imports CalviTo.DTWebLoaderSchedule

''' <summary>
''' Grid of the web loader's schedules with copy, edit and delete buttons on each row. The buttons
''' raise events for the owning dialog instead of acting themselves.
''' </summary>
Public Class DGVWebLoaderSchedules
    Inherits CCMDataGridView

    ''' <summary>
    ''' All three events carry the clicked DataRow. If the owner handles none of them, RaiseEvent
    ''' does nothing and a button click has no effect.
    ''' </summary>
    Public Event EditEvent(ByVal row As DataRow)
    Public Event DeleteEvent(ByVal row As DataRow)
    Public Event CopyEvent(ByVal row As DataRow)

    ''' <summary>
    ''' The table parameter is typed as DTWebLoaderSchedule, so only that table fits. The icons are
    ''' locals, not fields, because only the image columns use them.
    ''' </summary>
    Public Sub New(ByVal dgview As DataGridView, ByVal baseTable As DTWebLoaderSchedule)
        MyBase.New(dgview, baseTable)
        Dim table_name As String = "tbl_web_loader_schedules"
        Dim path = Application.StartupPath
        Dim deleteImage As Bitmap = Util.ScaleImage(0.7F, New Bitmap(path + "/Img/delete_icon.png"))
        Dim editImage As Bitmap = Util.ScaleImage(0.7F, New Bitmap(path + "/Img/edit_icon.png"))
        Dim copyImage As Bitmap = Util.ScaleImage(0.7F, New Bitmap(path + "/Img/copy_icon.png"))

        ' The column names come from the imported DTWebLoaderSchedule.cIndex, and each matches a
        ' column of that table.
        AddDBColumn(cIndex.playlist_name.ToString, table_name, "Playlist", 100)
        AddDBColumn(cIndex.layout_name.ToString, table_name, "Layout", 100)
        AddDBColumn(cIndex.start_date.ToString, table_name, "Start", 110)
        AddDBColumn(cIndex.stop_date.ToString, table_name, "Stop", 110)
        AddDBColumn(cIndex.days.ToString, table_name, "Days", 100)
        AddFixedImageColumn("copybtn", "Copy", copyImage, True, 40)
        AddFixedImageColumn("editbtn", "Edit", editImage, True, 40)
        AddFixedImageColumn("deletebtn", "Delete", deleteImage, True, 40)

        InitDGV()
        AddHandler DGV.CellClick, AddressOf dgv_CellClick
    End Sub

    Private Sub dgv_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim grid As DataGridView = CType(sender, DataGridView)
        ' Header clicks have RowIndex -1 and raise nothing.
        If e.RowIndex >= 0 Then
            ' The cast expects each row to be bound to a DataRowView. The DataRow it yields is
            ' what every event passes on.
            Dim row As DataRow = CType(grid.Rows(e.RowIndex).DataBoundItem, DataRowView).Row
            If e.ColumnIndex = DGV.Columns("editbtn").Index Then
                RaiseEvent EditEvent(row)
            ElseIf e.ColumnIndex = DGV.Columns("deletebtn").Index Then
                ' Delete raises an event with the DataRow. The owner decides whether and how to
                ' remove it.
                RaiseEvent DeleteEvent(row)
            ElseIf e.ColumnIndex = DGV.Columns("copybtn").Index Then
                RaiseEvent CopyEvent(row)
            End If
        End If
    End Sub
End Class
