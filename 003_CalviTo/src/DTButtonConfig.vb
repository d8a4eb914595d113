''' <summary>
''' Defines tbl_button_configs with three string columns: config_name, which is the primary key so
''' names are unique, description, and config_data.
''' </summary>
Public Class DTButtonConfig
    Inherits CCMServerLib.CCMDataTable
    Public Enum cIndex
        config_name
        description
        config_data
    End Enum
    Public Sub New(ByVal DBI As CCMServerLib.IDBI)
        MyBase.New(DBI)
        mDT.TableName = "tbl_button_configs"
        mDT.Columns.Add(cIndex.config_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.description.ToString, GetType(String))
        mDT.Columns.Add(cIndex.config_data.ToString, GetType(String))
        Dim pk(0) As DataColumn
        pk(0) = mDT.Columns(0)
        mDT.PrimaryKey = pk
    End Sub
End Class
