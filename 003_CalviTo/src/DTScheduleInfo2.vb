''' <summary>
''' Gives tbl_schedules2 three string columns in cIndex order, so each cIndex value doubles as its
''' column index, with schedule_name (column 0) as the primary key for lookups by name.
''' </summary>
Public Class DTScheduleInfo2
    Inherits CCMServerLib.CCMDataTable
    Public Enum cIndex
        schedule_name
        description
        schedule_data
    End Enum
    Public Sub New(ByVal DBI As CCMServerLib.IDBI)
        MyBase.New(DBI)
        mDT.TableName = "tbl_schedules2"
        mDT.Columns.Add(cIndex.schedule_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.description.ToString, GetType(String))
        mDT.Columns.Add(cIndex.schedule_data.ToString, GetType(String))
        Dim pk(0) As DataColumn
        pk(0) = mDT.Columns(0)
        mDT.PrimaryKey = pk
    End Sub
End Class
