''' <summary>
''' Defines tbl_web_loader_schedules with seven columns added in cIndex order, so each enum value
''' equals its column position. start_date and stop_date are DateTime values, and both constructors
''' share this setup.
''' </summary>
Public Class DTWebLoaderSchedule
    Inherits CCMServerLib.CCMDataTable
    Public Enum cIndex
        schedule_id
        playlist_name
        layout_name
        start_date
        stop_date
        days
        schedule_data
    End Enum
    Public Sub New(ByVal DBI As CCMServerLib.IDBI)
        MyBase.New(DBI)
        _new()
    End Sub
    Public Sub New()
        MyBase.New()
        _new()
    End Sub
    Private Sub _new()
        mDT.TableName = "tbl_web_loader_schedules"
        ' When a row is added, the DataTable fills schedule_id with its next counter value. No
        ' primary key is declared for this table.
        mDT.Columns.Add(cIndex.schedule_id.ToString, GetType(Integer)).AutoIncrement = True
        mDT.Columns.Add(cIndex.playlist_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.layout_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.start_date.ToString, GetType(DateTime))
        mDT.Columns.Add(cIndex.stop_date.ToString, GetType(DateTime))
        mDT.Columns.Add(cIndex.days.ToString, GetType(String))
        mDT.Columns.Add(cIndex.schedule_data.ToString, GetType(String))
    End Sub
End Class
