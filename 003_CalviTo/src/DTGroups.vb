''' <summary>
''' Table tbl_groups, one row per player in a group; MacAddress is the player_id column. The key is
''' group name and MAC together, so a player is in a group at most once.
''' </summary>
Public Class DTGroups
    Inherits CCMServerLib.CCMDataTable
    Public Enum cIndex
        group_name
        MacAddress
    End Enum
    Public Sub New(ByVal DBI As CCMServerLib.IDBI)
        MyBase.New(DBI)
        mDT.TableName = "tbl_groups"
        mDT.Columns.Add(cIndex.group_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.MacAddress.ToString, GetType(String))
        Dim pk(1) As DataColumn
        pk(0) = mDT.Columns(0)
        pk(1) = mDT.Columns(1)
        mDT.PrimaryKey = pk
    End Sub
End Class
