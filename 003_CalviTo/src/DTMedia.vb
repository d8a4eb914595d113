''' <summary>
''' Defines tbl_media with thirteen columns added in cIndex order, so each enum value equals its
''' column ordinal. file_name is the primary key. media_size is Long, duration is Integer, and all
''' other columns are strings. DTImages and DTMusic reuse this layout under their own table names.
''' </summary>
Public Class DTMedia
    Inherits CCMServerLib.CCMDataTable
    Public Enum cIndex
        file_name
        file_path
        use_system_server
        media_server
        media_type
        media_size
        description
        preview_path
        preview_enable
        media_hr_size
        media_account
        preview_id
        duration
    End Enum
    Public Sub New(ByVal DBI As CCMServerLib.IDBI)
        MyBase.New(DBI)
        mDT.TableName = "tbl_media"
        mDT.Columns.Add(cIndex.file_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.file_path.ToString, GetType(String))
        mDT.Columns.Add(cIndex.use_system_server.ToString, GetType(String))
        mDT.Columns.Add(cIndex.media_server.ToString, GetType(String))
        mDT.Columns.Add(cIndex.media_type.ToString, GetType(String))
        ' media_size holds the byte count as a Long so that it sorts numerically. media_hr_size
        ' holds its text form for display.
        mDT.Columns.Add(cIndex.media_size.ToString, GetType(Long))
        mDT.Columns.Add(cIndex.description.ToString, GetType(String))
        mDT.Columns.Add(cIndex.preview_path.ToString, GetType(String))
        mDT.Columns.Add(cIndex.preview_enable.ToString, GetType(String))
        mDT.Columns.Add(cIndex.media_hr_size.ToString, GetType(String))
        mDT.Columns.Add(cIndex.media_account.ToString, GetType(String))
        mDT.Columns.Add(cIndex.preview_id.ToString, GetType(String))
        ' duration is the last column (ordinal 12). DTImages removes it, so the ordinals of the
        ' other columns stay the same there.
        mDT.Columns.Add(cIndex.duration.ToString, GetType(Integer))
        Dim pk(0) As DataColumn
        pk(0) = mDT.Columns(0)
        mDT.PrimaryKey = pk
    End Sub
End Class
