''' <summary>
''' Defines tbl_group_info with two string columns. group_name is the primary key, so each group
''' name is unique.
''' </summary>
Public Class DTGroupInfo
    Inherits CCMServerLib.CCMDataTable
    Public Enum cIndex
        group_name
        description
    End Enum
    Public Sub New(ByVal DBI As CCMServerLib.IDBI)
        MyBase.New(DBI)
        mDT.TableName = "tbl_group_info"
        mDT.Columns.Add(cIndex.group_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.description.ToString, GetType(String))
        Dim pk(0) As DataColumn
        pk(0) = mDT.Columns(0)
        mDT.PrimaryKey = pk
    End Sub
End Class
