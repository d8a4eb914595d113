''' <summary>
''' Creates or edits a schedule in tbl_schedules2: a name, a description and a WebLoaderProject2
''' (column 2) with a default playlist and layout and a list of WLPSchedule2 entries. Each entry
''' starts at a date and time and plays one playlist and layout, or, when daily, the daily items
''' of each weekday from their time of day on.
''' </summary>
Public Class DialogScheduleEditor2
    Private mDM As DataManagerQS
    ' The row being edited; Nothing for a new schedule or a copy.
    Private mRow As DataRow
    Private mWLP As New WebLoaderProject2
    ' The entry shown in grpSchedule.
    Private mCurrent As WLPSchedule2

    Public Sub New(ByVal dm As DataManagerQS)
        InitializeComponent()
        mDM = dm
        Dim playlists As Object() = dm.DataTablePlaylistInfo.Table.Rows.Cast(Of DataRow).Select(Function(r) r(0)).ToArray()
        Dim layouts As Object() = dm.DataTableTemplateInfo.Table.Rows.Cast(Of DataRow).Select(Function(r) r(0)).ToArray()
        cbDefaultPL.Items.Add("<none>")
        cbDefaultPL.Items.AddRange(playlists)
        cbDefaultLayout.Items.Add("<none>")
        cbDefaultLayout.Items.AddRange(layouts)
        For Each items As IList In {cbPlaylist.Items, colPlaylist.Items, cbLayout.Items, colLayout.Items}
            items.Add("<default>")
            items.Add("<none>")
        Next
        cbPlaylist.Items.AddRange(playlists)
        colPlaylist.Items.AddRange(playlists)
        cbLayout.Items.AddRange(layouts)
        colLayout.Items.AddRange(layouts)
        For d As Integer = 1 To 7
            colDay.Items.Add(WeekdayName(d, False, FirstDayOfWeek.Sunday))
        Next
        ShowProject()
    End Sub

    Public Sub New(ByVal dm As DataManagerQS, ByVal row As DataRow)
        Me.New(dm)
        mRow = row
        tbName.Text = dm.DataTableScheduleInfo2.GetData(row, 0, "")
        tbName.Enabled = False
        tbDescription.Text = dm.DataTableScheduleInfo2.GetData(row, 1, "")
        Dim wlp As WebLoaderProject2 = WebLoaderProject2.DeSerialize(dm.DataTableScheduleInfo2.GetData(row, 2, ""))
        If wlp IsNot Nothing Then mWLP = wlp
        ShowProject()
    End Sub

    ''' <summary>
    ''' Opens the editor on a copy of the row, to be saved under a new name.
    ''' </summary>
    Public Shared Function ShowMakeCopy(ByVal dm As DataManagerQS, ByVal row As DataRow) As DialogResult
        Dim d As New DialogScheduleEditor2(dm, row)
        d.mRow = Nothing
        d.tbName.Enabled = True
        d.tbName.Text = "Copy of " & d.tbName.Text
        Return d.ShowDialog()
    End Function

    Public Function DeleteSchedRows(ByVal dgv As DGVSchedules2, ByVal rows As List(Of DataGridViewRow)) As Boolean
        Return DeleteEditorRows(dgv, rows)
    End Function

    ''' <summary>
    ''' Selects value in the list, adding it when it is missing (a playlist or layout since
    ''' deleted), so that saving again keeps it.
    ''' </summary>
    Private Shared Sub AddChoice(ByVal items As IList, ByVal value As String)
        If Not items.Contains(value) Then items.Add(value)
    End Sub

    Private Sub SelectChoice(ByVal cb As ComboBox, ByVal value As String, ByVal empty As String)
        If value.Length = 0 Then value = empty
        AddChoice(cb.Items, value)
        cb.SelectedItem = value
    End Sub

    Private Sub ShowProject()
        SelectChoice(cbDefaultPL, mWLP.default_pl, "<none>")
        SelectChoice(cbDefaultLayout, mWLP.default_layout, "<none>")
        mCurrent = Nothing
        lbSchedules.Items.Clear()
        For i As Integer = 1 To mWLP.schedules.Count
            lbSchedules.Items.Add("Schedule " & i)
        Next
        If lbSchedules.Items.Count <> 0 Then lbSchedules.SelectedIndex = 0
    End Sub

    Private Sub lbSchedules_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lbSchedules.SelectedIndexChanged
        StoreCurrent()
        mCurrent = If(lbSchedules.SelectedIndex < 0, Nothing, mWLP.schedules(lbSchedules.SelectedIndex))
        grpSchedule.Enabled = mCurrent IsNot Nothing
        dgvDaily.Rows.Clear()
        If mCurrent Is Nothing Then Return
        UcScheduleDates1.Value = mCurrent.start_time
        SelectChoice(cbPlaylist, mCurrent.playlist_name, "<none>")
        SelectChoice(cbLayout, mCurrent.layout_name, "<none>")
        chkDaily.Checked = mCurrent.daily_enabled
        For d As Integer = 0 To 6
            For Each di As DailyItem In mCurrent.DayItems(d)
                AddChoice(colPlaylist.Items, di.playlist_name)
                AddChoice(colLayout.Items, di.layout_name)
                dgvDaily.Rows.Add(colDay.Items(d), di.start_time.ToString("HH:mm"), di.playlist_name, di.layout_name)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Writes the controls back into the entry shown; daily items come back sorted by time. False
    ''' when a daily row lacks a day or a time of day (hh:mm); that row is left out.
    ''' </summary>
    Private Function StoreCurrent() As Boolean
        If mCurrent Is Nothing Then Return True
        Dim allValid As Boolean = True
        mCurrent.start_time = UcScheduleDates1.Value
        mCurrent.playlist_name = cbPlaylist.Text
        mCurrent.layout_name = cbLayout.Text
        mCurrent.daily_enabled = chkDaily.Checked
        For d As Integer = 0 To 6
            mCurrent.DayItems(d).Clear()
        Next
        For Each r As DataGridViewRow In dgvDaily.Rows
            If r.IsNewRow Then Continue For
            Dim day As Integer = colDay.Items.IndexOf(r.Cells(0).Value)
            Dim t As TimeSpan
            If day < 0 OrElse Not TimeSpan.TryParse(CStr(r.Cells(1).Value), t) OrElse t < TimeSpan.Zero OrElse t.TotalDays >= 1 Then
                allValid = False
                Continue For
            End If
            Dim di As New DailyItem
            di.start_time = di.start_time.Add(t)
            di.playlist_name = If(CStr(r.Cells(2).Value), "<default>")
            di.layout_name = If(CStr(r.Cells(3).Value), "<default>")
            mCurrent.DayItems(day).Add(di)
        Next
        For d As Integer = 0 To 6
            WLPSchedule2.SortDailyItemList(mCurrent.DayItems(d), True)
        Next
        Return allValid
    End Function

    Private Sub btnAddSchedule_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddSchedule.Click
        Dim s As New WLPSchedule2
        s.start_time = Now.Date
        s.playlist_name = "<default>"
        s.layout_name = "<default>"
        mWLP.schedules.Add(s)
        lbSchedules.Items.Add("Schedule " & mWLP.schedules.Count)
        lbSchedules.SelectedIndex = lbSchedules.Items.Count - 1
    End Sub

    Private Sub btnRemoveSchedule_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemoveSchedule.Click
        If lbSchedules.SelectedIndex < 0 Then Return
        StoreCurrent()
        mWLP.schedules.RemoveAt(lbSchedules.SelectedIndex)
        ShowProject()
    End Sub

    Private Sub dgvDaily_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles dgvDaily.DataError
        e.ThrowException = False
    End Sub

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        If Not StoreCurrent() Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please give each daily item a day and a time of day (hh:mm).", "")
            Return
        End If
        mWLP.default_pl = cbDefaultPL.Text
        mWLP.default_layout = cbDefaultLayout.Text
        If Not SaveEditorRow(Me, mDM.DataTableScheduleInfo2, mRow, {tbName.Text, tbDescription.Text, mWLP.Serialize()}, "schedule") Then Return
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
