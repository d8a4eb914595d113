''' <summary>
''' Defines tbl_website_info as three string columns added in cIndex order, so each enum value
''' equals its column position. website_name is the primary key, and both constructors share this
''' setup.
''' </summary>
Public Class DTWebsiteInfo
    Inherits CCMServerLib.CCMDataTable
    Public Enum cIndex
        website_name
        description
        website_address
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
        mDT.TableName = "tbl_website_info"
        mDT.Columns.Add(cIndex.website_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.description.ToString, GetType(String))
        mDT.Columns.Add(cIndex.website_address.ToString, GetType(String))
        Dim pk(0) As DataColumn
        pk(0) = mDT.Columns(0)
        mDT.PrimaryKey = pk
    End Sub
End Class
