''' <summary>
''' Creates or edits a stream row in tbl_channel_info: a name, a type ("stream" for a URL, "tuner"
''' for a channel number), a description and the URL or channel.
''' </summary>
Public Class DialogStreamEditor
    Private mDM As DataManagerQS
    ' The row being edited; Nothing for a new stream.
    Private mRow As DataRow

    Public Sub New(ByVal dm As DataManagerQS)
        InitializeComponent()
        mDM = dm
        cbType.SelectedIndex = 0
    End Sub

    Public Sub New(ByVal dm As DataManagerQS, ByVal row As DataRow)
        Me.New(dm)
        mRow = row
        tbName.Text = dm.DataTableChannelInfo.GetData(row, DTChannelInfo.cIndex.channel_name, "")
        tbName.Enabled = False
        cbType.SelectedItem = dm.DataTableChannelInfo.GetData(row, DTChannelInfo.cIndex.channel_type, "stream")
        tbDescription.Text = dm.DataTableChannelInfo.GetData(row, DTChannelInfo.cIndex.description, "")
        tbData.Text = dm.DataTableChannelInfo.GetData(row, DTChannelInfo.cIndex.channel_data, "")
    End Sub

    Public Function DeleteChannelRows(ByVal dgv As DGVChannels, ByVal rows As List(Of DataGridViewRow)) As Boolean
        Return DeleteEditorRows(dgv, rows)
    End Function

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        If Not SaveEditorRow(Me, mDM.DataTableChannelInfo, mRow, {tbName.Text, cbType.Text, tbDescription.Text, tbData.Text.Trim()}, "stream") Then Return
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
