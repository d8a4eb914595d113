''' <summary>
''' Defines tbl_channel_info with four string columns added in enum order. channel_name is the
''' primary key, so each channel name appears once, and cIndex values equal the column ordinals.
''' </summary>
Public Class DTChannelInfo
    Inherits CCMServerLib.CCMDataTable
    Public Enum cIndex
        channel_name
        channel_type
        description
        channel_data
    End Enum
    Public Sub New(ByVal DBI As CCMServerLib.IDBI)
        MyBase.New(DBI)
        mDT.TableName = "tbl_channel_info"
        mDT.Columns.Add(cIndex.channel_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.channel_type.ToString, GetType(String))
        mDT.Columns.Add(cIndex.description.ToString, GetType(String))
        mDT.Columns.Add(cIndex.channel_data.ToString, GetType(String))
        Dim pk(0) As DataColumn
        pk(0) = mDT.Columns(0)
        mDT.PrimaryKey = pk
    End Sub
End Class
