''' <summary>
''' Table tbl_kiosk_project; ProjectSettings is the project_file column (the project file's path).
''' </summary>
Public Class DTKioskProjectInfo
    Inherits CCMServerLib.CCMDataTable
    ''' <summary>
    ''' The columns are added in this enum order, so each cIndex value is its column's ordinal; for
    ''' example, preview_id is 3.
    ''' </summary>
    Public Enum cIndex
        project_name
        description
        ProjectSettings
        preview_id
    End Enum
    Public Sub New(ByVal DBI As CCMServerLib.IDBI)
        MyBase.New(DBI)
        mDT.TableName = "tbl_kiosk_project"
        mDT.Columns.Add(cIndex.project_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.description.ToString, GetType(String))
        mDT.Columns.Add(cIndex.ProjectSettings.ToString, GetType(String))
        mDT.Columns.Add(cIndex.preview_id.ToString, GetType(String))
        ' project_name is the primary key, so a project can be looked up by name and two projects
        ' cannot share a name.
        Dim pk(0) As DataColumn
        pk(0) = mDT.Columns(0)
        mDT.PrimaryKey = pk
    End Sub
End Class
