''' <summary>
''' Table tbl_music, laid out as tbl_media.
''' </summary>
Public Class DTMusic
    Inherits DTMedia
    Public Sub New(ByVal DBI As CCMServerLib.IDBI)
        MyBase.New(DBI)
        mDT.TableName = "tbl_music"
    End Sub
End Class
