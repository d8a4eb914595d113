' Defines the in-memory shape of the template table: five string columns named after the cIndex
' members and added in enum order, so each member's numeric value equals its column index. Both
' constructors run the same setup.
Imports CCMServerLib
Imports System.Data

Public Class DTTemplateInfo
    Inherits CCMDataTable
    Public Enum cIndex As Integer
        template_name
        description
        template_data
        template_base
        preview_id
    End Enum

    Public Sub New(ByVal DBI As IDBI)
        MyBase.New(DBI)
        _new()
    End Sub

    Public Sub New()
        _new()
    End Sub

    Private Sub _new()
        mDT.TableName = "tbl_template"

        mDT.Columns.Add(cIndex.template_name.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.description.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.template_data.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.template_base.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.preview_id.ToString, GetType(System.String))

        ' Keying on column 0 makes template_name the unique key; adding a row with a name already
        ' present raises a ConstraintException.
        Dim pkeys(0) As Data.DataColumn
        pkeys(0) = mDT.Columns(0)
        mDT.PrimaryKey = pkeys
    End Sub

End Class
