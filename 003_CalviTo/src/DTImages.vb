''' <summary>
''' Table tbl_images, laid out as tbl_media without the duration column.
''' </summary>
Public Class DTImages
    Inherits DTMedia
    Public Sub New(ByVal DBI As CCMServerLib.IDBI)
        MyBase.New(DBI)
        mDT.TableName = "tbl_images"
        mDT.Columns.Remove(cIndex.duration.ToString)
    End Sub
End Class
