Imports CCMServerLib


''' <summary>
''' Grid of website entries with Edit and Delete image buttons on each row.
''' </summary>
Public Class DGVWebsites
    Inherits CCMDataGridView

    Dim deleteImage As Bitmap
    Dim editImage As Bitmap
    Dim infoImage As Bitmap


    Public Sub New(baseTable As CCMDataTable)
        MyBase.New(baseTable)
        _New()
    End Sub

    Public Sub New(dgview As DataGridView, baseTable As CCMDataTable)
        MyBase.New(dgview, baseTable)
        _New()
    End Sub

    Public Sub _New()
        Dim tableName = "tbl_website_info"
        Dim startupPath = Application.StartupPath
        Dim deleteLoc = startupPath + "/Img/delete_icon.png"
        Dim editLoc = startupPath + "/Img/edit_icon.png"
        ' Icons are loaded from Img under the startup folder and scaled to 70%. New Bitmap throws
        ' if a file is absent, so construction fails.
        deleteImage = Util.ScaleImage(0.7, New Bitmap(deleteLoc))
        editImage = Util.ScaleImage(0.7, New Bitmap(editLoc))

        ' these columns are defined explicitly here and cannot be changed
        ' (defined by QSEncrypt)

        'with settings
        AddDBColumn(DTWebsiteInfo.cIndex.website_name.ToString(), tableName, "Wesbite Name", 90)
        AddDBColumn(DTWebsiteInfo.cIndex.description.ToString(), tableName, "Description", 130)
        AddDBColumn(DTWebsiteInfo.cIndex.website_address.ToString(), tableName, "Website Address", 120)

        ' this column is calculated based on the value of other columns (the current state of the row)
        ' do not instantiate. The updating of this column is done automatically by the datamanager
        AddFixedImageColumn("editbtn", "Edit", editImage, True, 40)
        AddFixedImageColumn("deletebtn", "Delete", deleteImage, True, 40)

        'call the base function to initialize the datagrid
        InitDGV()
        ' Clicks on the button columns are routed to Main's edit and delete actions.
        AddHandler DGV.CellClick, AddressOf dgv_CellClick
    End Sub

    Private Sub dgv_CellClick(sender As Object, e As DataGridViewCellEventArgs)
        Dim senderGrid As DataGridView = DirectCast(sender, DataGridView)
        'Validity Check:

        If e.RowIndex >= 0 Then
            Dim sRowObj = senderGrid.Rows(e.RowIndex).DataBoundItem
            ' Rows must be bound through a DataRowView. Any other bound item makes DirectCast
            ' throw.
            Dim sTRow As DataRow = DirectCast(sRowObj, DataRowView).Row

            ' Columns are looked up by the names given in _New. Renaming them there requires the
            ' same change here.
            If (e.ColumnIndex = DGV.Columns("editbtn").Index) Then
                Main.WebsiteEditRow(sTRow)
            ElseIf (e.ColumnIndex = DGV.Columns("deletebtn").Index) Then
                ' A single row is passed as a one-item list to the delete call that takes a list
                ' of rows.
                Dim rowsToDelete As New List(Of DataGridViewRow)
                rowsToDelete.Add(senderGrid.Rows(e.RowIndex))
                Main.WebsiteDeleteRows(Me, rowsToDelete)
            End If
        End If
    End Sub
End Class
