Imports CCMServerLib

''' <summary>
''' Grid of channel (stream) entries with Edit and Delete image buttons on each row.
''' </summary>
Public Class DGVChannels
    Inherits CCMDataGridView

    ''' <summary>
    ''' Both icons are scaled to 0.7 of their file size once, here, and handed to the fixed image
    ''' columns below, so each row shows the same two bitmaps.
    ''' </summary>
    Dim deleteImage As Bitmap
    Dim editImage As Bitmap

    Public Sub New(dgview As DataGridView, baseTable As CCMDataTable)
        MyBase.New(dgview, baseTable)
        _New()
    End Sub

    ''' <summary>
    ''' The click handler finds the button columns by the names "editbtn" and "deletebtn" given
    ''' here, so renaming either one breaks that lookup.
    ''' </summary>
    Private Sub _New()
        Dim tableName = "tbl_channel_info"
        Dim startupPath = Application.StartupPath
        ' The icon paths are relative to the executable's folder. If a file is missing, the Bitmap
        ' constructor throws and the grid is not built.
        deleteImage = Util.ScaleImage(0.7, New Bitmap(startupPath + "/Img/delete_icon.png"))
        editImage = Util.ScaleImage(0.7, New Bitmap(startupPath + "/Img/edit_icon.png"))

        AddDBColumn(DTChannelInfo.cIndex.channel_name.ToString(), tableName, "Channel Name", 90)
        AddDBColumn(DTChannelInfo.cIndex.channel_type.ToString(), tableName, "Type", 70)
        AddDBColumn(DTChannelInfo.cIndex.description.ToString(), tableName, "Description", 180)
        AddFixedImageColumn("editbtn", "Edit", editImage, True, 40)
        AddFixedImageColumn("deletebtn", "Delete", deleteImage, True, 40)

        InitDGV()
        AddHandler DGV.CellClick, AddressOf dgv_CellClick
    End Sub

    Private Sub dgv_CellClick(sender As Object, e As DataGridViewCellEventArgs)
        Dim senderGrid As DataGridView = DirectCast(sender, DataGridView)
        ' Clicks on the column header have RowIndex -1 and are ignored, so only data rows act.
        If e.RowIndex >= 0 Then
            ' The cast expects each grid row to be bound to a DataRowView. It yields the
            ' underlying DataRow that the edit call needs.
            Dim sTRow As DataRow = DirectCast(senderGrid.Rows(e.RowIndex).DataBoundItem, DataRowView).Row
            If (e.ColumnIndex = DGV.Columns("editbtn").Index) Then
                Main.ChannelEditRow(sTRow)
            ElseIf (e.ColumnIndex = DGV.Columns("deletebtn").Index) Then
                ' Delete hands Main this grid and the clicked grid row in a one-item list, not the
                ' DataRow.
                Dim rowsToDelete As New List(Of DataGridViewRow)
                rowsToDelete.Add(senderGrid.Rows(e.RowIndex))
                Main.ChannelDeleteRows(Me, rowsToDelete)
            End If
        End If
    End Sub
End Class
