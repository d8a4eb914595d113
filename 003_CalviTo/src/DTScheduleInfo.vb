''' <summary>
''' Defines tbl_schedules as three string columns added in cIndex order, so each enum value equals
''' its column position. schedule_name is the primary key, and both constructors share this setup.
''' </summary>
Public Class DTScheduleInfo
    Inherits CCMServerLib.CCMDataTable
    Public Enum cIndex
        schedule_name
        description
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
        mDT.TableName = "tbl_schedules"
        mDT.Columns.Add(cIndex.schedule_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.description.ToString, GetType(String))
        mDT.Columns.Add(cIndex.schedule_data.ToString, GetType(String))
        Dim pk(0) As DataColumn
        pk(0) = mDT.Columns(0)
        mDT.PrimaryKey = pk
    End Sub
End Class
