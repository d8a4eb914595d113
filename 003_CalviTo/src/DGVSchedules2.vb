''' <summary>
''' Grid over tbl_schedules2 that shows each schedule's name and description, with copy, edit and
''' delete buttons on every row.
''' </summary>
Public Class DGVSchedules2
    Inherits CCMServerLib.CCMDataGridView

    ''' <summary>
    ''' The base constructor runs first and receives the grid and table; only then does _New add the
    ''' columns.
    ''' </summary>
    Public Sub New(ByVal dgview As DataGridView, ByVal baseTable As CCMServerLib.CCMDataTable)
        MyBase.New(dgview, baseTable)
        _New()
    End Sub 'New

    ''' <summary>
    ''' These fields are declared after the constructor but are assigned in _New, which the
    ''' constructor calls.
    ''' </summary>
    Private deleteImage As Bitmap
    Private editImage As Bitmap
    Private copyImage As Bitmap

    Private Sub _New()
        Dim ScheduleTable = "tbl_schedules2"

        Dim AppPath As String = Application.StartupPath
        ' All three icons are scaled to 0.7 to fit the narrow button columns below.
        deleteImage = Util.ScaleImage(0.7, New Bitmap(AppPath & "/Img/delete_icon.png"))
        editImage = Util.ScaleImage(0.7, New Bitmap(AppPath & "/Img/edit_icon.png"))
        copyImage = Util.ScaleImage(0.7, New Bitmap(AppPath & "/Img/copy_icon.png"))

        AddDBColumn(DTScheduleInfo2.cIndex.schedule_name.ToString, ScheduleTable, "Schedule Name", 100)
        AddDBColumn(DTScheduleInfo2.cIndex.description.ToString, ScheduleTable, "Description", 180)

        ' The button columns are 26 wide. The clicks on them are matched by these names in
        ' dgv_CellClick.
        AddFixedImageColumn("copybtn", "Copy", copyImage, True, 26)
        AddFixedImageColumn("editbtn", "Edit", editImage, True, 26)
        AddFixedImageColumn("deletebtn", "Delete", deleteImage, True, 26)

        InitDGV()

        AddHandler DGV.CellClick, AddressOf dgv_CellClick

        DGV.RowTemplate.Height = 38    ' sets the row height
    End Sub '_New

    Private Sub dgv_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        ' sender is the DataGridView that raised CellClick, so it is assigned without an explicit
        ' cast.
        Dim grid As DataGridView = sender

        If e.RowIndex >= 0 Then
            ' The cast expects each row to be bound to a DataRowView and yields its DataRow.
            Dim r As DataRow = CType(grid.Rows(e.RowIndex).DataBoundItem, DataRowView).Row

            ' Edit and copy pass the DataRow to Main. Delete passes this grid and the clicked grid
            ' row in a one-item list.
            If e.ColumnIndex = DGV.Columns("editbtn").Index Then
                Main.Schedule2EditRow(r)
            ElseIf e.ColumnIndex = DGV.Columns("deletebtn").Index Then
                Dim RemoveRows As New List(Of DataGridViewRow)
                RemoveRows.Add(grid.Rows(e.RowIndex))
                Main.Schedule2DeleteRows(Me, RemoveRows)
            ElseIf e.ColumnIndex = DGV.Columns("copybtn").Index Then
                Main.Schedule2CopyRow(r)
            End If
        End If
    End Sub 'dgv_CellClick

End Class
