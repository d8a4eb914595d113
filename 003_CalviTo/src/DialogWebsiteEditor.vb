''' <summary>
''' Creates or edits a website row (name, description, address) in tbl_website_info.
''' </summary>
Public Class DialogWebsiteEditor
    Private mDM As DataManagerQS
    ' The row being edited; Nothing for a new website.
    Private mRow As DataRow

    Public Sub New(ByVal dm As DataManagerQS)
        InitializeComponent()
        mDM = dm
    End Sub

    ''' <summary>
    ''' Loads an existing row for editing; the name box is disabled, so the name cannot be changed
    ''' here.
    ''' </summary>
    Public Sub New(ByVal dm As DataManagerQS, ByVal row As DataRow)
        Me.New(dm)
        mRow = row
        tbName.Text = dm.DataTableWebsiteInfo.GetData(row, DTWebsiteInfo.cIndex.website_name, "")
        tbName.Enabled = False
        tbDescription.Text = dm.DataTableWebsiteInfo.GetData(row, DTWebsiteInfo.cIndex.description, "")
        tbAddress.Text = dm.DataTableWebsiteInfo.GetData(row, DTWebsiteInfo.cIndex.website_address, "")
    End Sub

    ''' <summary>
    ''' Deletion is left to the shared DeleteEditorRows, and its result is passed back.
    ''' </summary>
    Public Function DeleteWebsiteRows(ByVal dgv As DGVWebsites, ByVal rows As List(Of DataGridViewRow)) As Boolean
        Return DeleteEditorRows(dgv, rows)
    End Function

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        ' Values are passed in column order (name, description, address), with the address
        ' trimmed. When SaveEditorRow returns False the dialog stays open.
        If Not SaveEditorRow(Me, mDM.DataTableWebsiteInfo, mRow, {tbName.Text, tbDescription.Text, tbAddress.Text.Trim()}, "website") Then Return
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
