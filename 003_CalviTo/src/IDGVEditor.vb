' Declares a contract for editing or deleting given, selected or all rows of a CCMDataGridView,
' creating a row, and holding caption texts for create, single-edit and multi-edit.
Imports System.Windows.Forms
Imports CCMServerLib


''' <summary>
''' Each row operation receives the grid it acts on.
''' </summary>
Public Interface IDGVEditor
    Sub EditRows(ByVal CDGV As CCMDataGridView, ByVal RowsToEdit As List(Of DataGridViewRow))
    Sub EditSelectedRows(ByVal CDGV As CCMDataGridView)
    Sub EditAllRows(ByVal CDGV As CCMDataGridView)
    Sub DeleteRows(ByVal CDGV As CCMDataGridView, ByVal RowsToDelete As List(Of DataGridViewRow))
    Sub DeleteSelectedRows(ByVal CDGV As CCMDataGridView)
    Sub DeleteAllRows(ByVal CDGV As CCMDataGridView)
    Sub CreateRow(ByVal CDGV As CCMDataGridView)
    Property CreateRowCaption As String
    Property EditRowCaption As String
    Property EditMultipleRowsCaption As String
End Interface
