Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports CalviTo
Imports CCMServerLib

''' <summary>
''' The editors through the running program (collection "Program"), beyond ContentJobTests' new, edit,
''' copy and delete in each panel: what the playlist and schedule editors save, the empty name
''' refused, the picker, the media list, the script tool's progress dialog and the rules the
''' schedules rest on. Rows are named with a tag of the test's own and removed again.
''' </summary>
<Collection("Program")>
Public Class EditorsTests
    Implements IDisposable

    Private ReadOnly mDir As String = Path.Combine(Path.GetTempPath(), "editorstests_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' "ed" plus 8 hex characters. Every row a test adds carries this tag in its name, and Dispose
    ''' deletes the rows whose column 0 contains it.
    ''' </summary>
    Private ReadOnly mTag As String = "ed" & Guid.NewGuid().ToString("N").Substring(0, 8)
    Private ReadOnly mMain As Main
    Private ReadOnly mDM As DataManagerQS
    ''' <summary>
    ''' OnCellClick is protected, so it is fetched by reflection once for all instances. Invoking it
    ''' raises the grid's CellClick as a real click would.
    ''' </summary>
    Private Shared ReadOnly CellClick As MethodInfo = GetType(DataGridView).GetMethod("OnCellClick", BindingFlags.NonPublic Or BindingFlags.Instance)

    Public Sub New()
        Directory.CreateDirectory(mDir)
        mMain = Program.Start()
        ' The data manager is read on the UI thread, like every access to the program's objects
        ' here.
        mDM = Program.Ui(Function() mMain.DataManager)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Program.Ui(Sub()
                       ' A window a failing step left open is closed first.
                       For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x IsNot mMain AndAlso x.Visible).ToList()
                           f.Close()
                       Next
                       ' The tagged rows are collected with ToList before Delete, because deleting
                       ' an Added row removes it from the Rows collection being enumerated.
                       ' ApplyChangesToDB then writes the deletions to the database.
                       For Each t As CCMDataTable In {mDM.DataTablePlaylistInfo, mDM.DataTableChannelInfo, mDM.DataTableWebsiteInfo, mDM.DataTableScheduleInfo2, mDM.DataTableScheduleInfo, mDM.DataTableImages}
                           For Each r As DataRow In t.Table.Rows.Cast(Of DataRow).Where(Function(x) CStr(x(0)).Contains(mTag)).ToList()
                               r.Delete()
                           Next
                           t.ApplyChangesToDB("")
                       Next
                   End Sub)
        Directory.Delete(mDir, True)
    End Sub

    ''' <summary>The row as the database holds it, read through a data manager of its own.</summary>
    Private Shared Function DBRow(ByVal table As Func(Of DataManagerQS, CCMDataTable), ByVal name As String) As DataRow
        ' Find looks the row up by primary key and returns Nothing when the database holds no such
        ' row.
        Return table(Program.Stored()).Table.Rows.Find(name)
    End Function

    ''' <summary>Shows a panel through its toolbar button, as the user does, and returns it.</summary>
    Private Function Panel(Of T)(ByVal field As String, ByVal toolbarButton As ToolStripButton) As T
        Program.Ui(Sub() toolbarButton.PerformClick())
        ' The panel is read from Main's private field by that name, so the name has to match the
        ' field in Main.
        Return CType(GetType(Main).GetField(field, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(mMain), T)
    End Function

    ''' <summary>The windows of type T open now.</summary>
    Private Shared Function OpenNow(Of T As Form)() As List(Of T)
        ' The list is a snapshot taken before a step, so WaitForNew can tell which window the step
        ' opened.
        Return Program.Ui(Function() Application.OpenForms.OfType(Of T).ToList())
    End Function

    ''' <summary>Waits for a window of type T that was not open before, one a step just opened.</summary>
    Private Shared Function WaitForNew(Of T As Form)(ByVal before As List(Of T)) As T
        Dim found As T = Nothing
        Assert.True(Program.WaitUntil(Function()
                                          ' The lambda sets found as it polls, so the window seen
                                          ' on the last successful try is the one returned.
                                          found = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(f) f.Visible AndAlso Not before.Contains(f))
                                          Return found IsNot Nothing
                                      End Function), GetType(T).Name & " did not open")
        Return found
    End Function

    ''' <summary>Clicking a row button (copybtn, editbtn, deletebtn) of a panel grid on the row named name.</summary>
    Private Shared Function RowButton(ByVal grid As CCMDataGridView, ByVal name As String, ByVal button As String) As Action
        Return Sub()
                   ' The grid row is matched on column 0 of its bound DataRowView. First throws if
                   ' no row has that name.
                   Dim r As DataGridViewRow = grid.DGV.Rows.Cast(Of DataGridViewRow).First(Function(x) CStr(CType(x.DataBoundItem, DataRowView).Row(0)) = name)
                   CellClick.Invoke(grid.DGV, {New DataGridViewCellEventArgs(grid.DGV.Columns(button).Index, r.Index)})
               End Sub
    End Function

    ''' <summary>
    ''' Does open (on the program's thread), fills the editor it opens, presses the editor's OK
    ''' button and waits until it has closed.
    ''' </summary>
    Private Shared Sub Answer(Of T As Form)(ByVal open As Action, ByVal fill As Action(Of T))
        Dim before As List(Of T) = OpenNow(Of T)()
        ' open usually shows a modal editor, so it is posted, and done completes only once that
        ' call returns.
        Dim done As IAsyncResult = Program.Post(open)
        Dim d As T = WaitForNew(before)
        Program.Ui(Sub() fill(d))
        ' OK_Button is read by reflection as a non-public property, so any editor type with that
        ' member can be answered.
        Dim ok As Button = CType(GetType(T).GetProperty("OK_Button", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(d), Button)
        ' OK is posted because it may close the editor or raise a message box, either of which
        ' would block Ui.
        Program.Post(Sub() ok.PerformClick())
        ' Returned(done) shows that the posted open call finished, which means the editor closed.
        Assert.True(Program.Returned(done))
    End Sub

    ''' <summary>Deletes the row through its grid's delete button, answering Yes.</summary>
    Private Shared Sub DeleteRow(ByVal grid As CCMDataGridView, ByVal name As String)
        ' The delete is posted because it raises a modal confirmation. AnswerMessageBox answers it
        ' with Yes and returns its text.
        Program.Post(RowButton(grid, name, "deletebtn"))
        Assert.Contains("Are you sure", Program.AnswerMessageBox(DialogResult.Yes))
        ' The wait ends only once the row is gone from the grid's own table.
        Assert.True(Program.WaitUntil(Function() grid.CCMDT.Table.Rows.Find(name) Is Nothing))
    End Sub

    ''' <summary>
    ''' Beyond ContentJobTests' new/edit/copy/delete: an image set to 7 seconds and a website, in that
    ''' order, saved with a preview made from the image; deleting the playlist drops the preview.
    ''' </summary>
    <Fact>
    Public Sub PlaylistEditor_SavesOrderDurationsAndAPreview_DeleteDropsThePreview()
        Dim imgName As String = mTag & ".png", site As String = mTag & " site", pl As String = mTag & " list"
        Dim img As String = Path.Combine(mDir, imgName)
        Using b As New Bitmap(40, 30)
            b.Save(img, Imaging.ImageFormat.Png)
        End Using
        Program.Ui(Sub()
                       Dim r As DataRow = mDM.DataTableImages.Table.NewRow()
                       r(0) = imgName
                       r(1) = img
                       ' Column 11 holds the image's generated preview, from which the playlist
                       ' preview is made.
                       r(11) = PreviewManager.Instance.GenerateImagePreview(img)
                       mDM.DataTableImages.Table.Rows.Add(r)
                       ' The website row holds name, empty description and URL, in that column
                       ' order.
                       mDM.DataTableWebsiteInfo.Table.Rows.Add(site, "", "http://127.0.0.1/")
                       Assert.True(mDM.DataTableImages.ApplyChangesToDB(""))
                       Assert.True(mDM.DataTableWebsiteInfo.ApplyChangesToDB(""))
                   End Sub)
        ' Tiles are matched on the FileName of the PlaylistItem kept in their Tag.
        Dim pick As Action(Of ucMediaList, String) = Sub(l, n) l.SelectOne(l.Items.First(Function(i) CType(i.Tag, PlaylistItem).FileName = n))

        ' The image set to 7 seconds, then the website, which takes the 7 seconds chosen.
        Dim pnl As UCPlaylistPanel = Panel(Of UCPlaylistPanel)("m_UCPlaylistPanel", mMain.ToolStripBtnPlaylists)
        Answer(Of DialogPlayListEditor2)(Sub() pnl.btnNewPlaylist.PerformClick(), Sub(d)
                                                                                      d.tbName.Text = pl
                                                                                      ' Source index 1 is the list the image is picked
                                                                                      ' from, and index 4 the one the website is picked
                                                                                      ' from.
                                                                                      d.cbSource.SelectedIndex = 1
                                                                                      pick(d.mlSource, imgName)
                                                                                      d.btnAdd.PerformClick()
                                                                                      d.nudDuration.Value = 7
                                                                                      ' The duration button applies to the selected
                                                                                      ' playlist item, so the one added item is selected
                                                                                      ' first.
                                                                                      d.mlPlaylist.SelectOne(d.mlPlaylist.Items(0))
                                                                                      d.btnSetDuration.PerformClick()
                                                                                      d.cbSource.SelectedIndex = 4
                                                                                      pick(d.mlSource, site)
                                                                                      d.btnAdd.PerformClick()
                                                                                  End Sub)
        Dim saved As DataRow = DBRow(Function(dm) dm.DataTablePlaylistInfo, pl)
        Dim plo As PlayListObj = PlayListObj.DeSerialize(CStr(saved(2)))
        ' Each item reads as name, duration and type, e.g. the image as "<tag>.png 7 pliImage".
        ' The order checks that items are saved as added.
        Assert.Equal({imgName & " 7 pliImage", site & " 7 pliChannelBrowser"}, plo.PlayList.Select(Function(p) p.FileName & " " & p.Duration & " " & p.Type.ToString))
        ' The website item carries its URL in channelData.
        Assert.Equal("http://127.0.0.1/", plo.PlayList(1).channelData)
        ' Column 4 is the preview key, which is still used after the row is deleted.
        Dim preview As String = CStr(saved(4))
        Assert.NotSame(PreviewManager.Instance.NoPreviewImage, Program.Ui(Function() PreviewManager.Instance.GetPreview(preview)))

        DeleteRow(mMain.DGVPlaylists, pl)
        Assert.Null(DBRow(Function(dm) dm.DataTablePlaylistInfo, pl))
        ' After the delete the same key yields the shared NoPreviewImage, showing the preview was
        ' dropped.
        Assert.Same(PreviewManager.Instance.NoPreviewImage, Program.Ui(Function() PreviewManager.Instance.GetPreview(preview)))
    End Sub

    ''' <summary>
    ''' Beyond ContentJobTests' new/edit/copy/delete: daily items are saved per weekday in time
    ''' order, and an item moved to another day in the editor is saved under that day.
    ''' </summary>
    <Fact>
    Public Sub ScheduleEditor_SavesDailyItemsPerDayInTimeOrder()
        Dim pl As String = mTag & " morning", name As String = mTag & " week"
        Program.Ui(Sub()
                       ' The playlist is saved first so the editor's default-playlist box can
                       ' offer it.
                       mDM.DataTablePlaylistInfo.Table.Rows.Add(pl, "")
                       Assert.True(mDM.DataTablePlaylistInfo.ApplyChangesToDB(""))
                   End Sub)

        ' On Monday the playlist from 08:30, the default again from 18:00.
        Dim pnl As UCSchedulePanel2 = Panel(Of UCSchedulePanel2)("m_UCSchedulePanel2", mMain.ToolStripBtnSchedules2)
        Answer(Of DialogScheduleEditor2)(Sub() pnl.btnNewSchedule.PerformClick(), Sub(d)
                                                                                      d.tbName.Text = name
                                                                                      d.cbDefaultPL.SelectedItem = pl
                                                                                      d.btnAddSchedule.PerformClick()
                                                                                      d.chkDaily.Checked = True
                                                                                      ' The rows are entered out of time order, and "8:30"
                                                                                      ' has no leading zero, so the saved order and
                                                                                      ' "08:30" below show that save sorts and parses the
                                                                                      ' times.
                                                                                      d.dgvDaily.Rows.Add("Monday", "18:00", "<default>", "<none>")
                                                                                      d.dgvDaily.Rows.Add("Monday", "8:30", pl, "<none>")
                                                                                  End Sub)
        Dim wlp As WebLoaderProject2 = WebLoaderProject2.DeSerialize(CStr(DBRow(Function(dm) dm.DataTableScheduleInfo2, name)(2)))
        Assert.Equal(pl, wlp.default_pl)
        ' Assert.Single checks the one schedule added by btnAddSchedule and returns it.
        Dim s As WLPSchedule2 = Assert.Single(wlp.schedules)
        Assert.True(s.daily_enabled)
        Assert.Equal({"08:30 " & pl, "18:00 <default>"}, s.monday_items.Select(Function(i) i.start_time.ToString("HH:mm") & " " & i.playlist_name))
        Assert.Empty(s.sunday_items)

        ' Reopened, the Monday rows load in saved order, 08:30 then 18:00, so row 1 is the 18:00
        ' default item moved to Tuesday.
        Answer(Of DialogScheduleEditor2)(RowButton(mMain.DGVSchedules2, name, "editbtn"), Sub(d) d.dgvDaily.Rows(1).Cells(0).Value = "Tuesday")
        s = WebLoaderProject2.DeSerialize(CStr(DBRow(Function(dm) dm.DataTableScheduleInfo2, name)(2))).schedules(0)
        Assert.Equal({pl}, s.monday_items.Select(Function(i) i.playlist_name))
        Assert.Equal({"<default>"}, s.tuesday_items.Select(Function(i) i.playlist_name))
    End Sub

    ''' <summary>An empty name is refused (ContentJobTests shows a taken one refused).</summary>
    <Fact>
    Public Sub Editor_RefusesAnEmptyName_AndStaysOpen()
        Dim pnl As UCChannel = Panel(Of UCChannel)("m_UCChannelPanel", mMain.ToolStripBtnChannels)
        Dim before As List(Of DialogStreamEditor) = OpenNow(Of DialogStreamEditor)()
        Dim count As Integer = Program.Ui(Function() mDM.DataTableChannelInfo.Table.Rows.Count)
        Program.Post(Sub() pnl.btnNewChannel.PerformClick())
        Dim d As DialogStreamEditor = WaitForNew(before)
        Program.Ui(Sub()
                       ' A whitespace-only name counts as empty.
                       d.tbName.Text = "  "
                       d.tbData.Text = "udp://127.0.0.1:5000"
                   End Sub)
        Program.Post(Sub() d.OK_Button.PerformClick())
        ' The message box is answered while the editor waits. The editor staying visible
        ' afterwards shows OK was refused.
        Assert.Equal("Please enter a name for the stream.", Program.AnswerMessageBox())
        Assert.True(Program.Ui(Function() d.Visible))
        Program.Ui(Sub() d.Cancel_Button.PerformClick())
        ' Cancel leaves the row count as it was, so nothing was added.
        Assert.Equal(count, Program.Ui(Function() mDM.DataTableChannelInfo.Table.Rows.Count))
    End Sub

    ''' <summary>
    ''' The playlist picker lists the playlists with their previews, starting on the current one
    ''' (given as the "name - description" text the screens show), and hands back the name picked.
    ''' </summary>
    <Fact>
    Public Sub PlaylistPicker_StartsOnTheCurrentPlaylist_AndPicksAnother()
        Dim a As String = mTag & " a", b As String = mTag & " b"
        Program.Ui(Sub()
                       mDM.DataTablePlaylistInfo.Table.Rows.Add(a, "first", New PlayListObj().Serialize())
                       mDM.DataTablePlaylistInfo.Table.Rows.Add(b, "", New PlayListObj().Serialize())
                       Assert.True(mDM.DataTablePlaylistInfo.ApplyChangesToDB(""))
                       ' Only b gets a preview made here, which the picker's ImageList1 is then
                       ' checked for.
                       DialogPlayListEditor2.UpdatePlaylistPreview(mDM, b)
                   End Sub)
        Dim picked As String = ""
        Dim res As DialogResult = DialogResult.None
        Dim before As List(Of DialogPickLayout) = OpenNow(Of DialogPickLayout)()
        ' The picker is modal, so it is posted. picked and res are set only when it returns.
        Program.Post(Sub() res = DialogPickLayout.ShowPlaylistPicker(a & " - first", picked))
        Dim picker As DialogPickLayout = WaitForNew(before)
        Program.Ui(Sub()
                       ' Items are filtered by the tag so other playlists in the database don't
                       ' disturb the expected list.
                       Dim items As List(Of ListViewItem) = picker.lvItems.Items.Cast(Of ListViewItem).Where(Function(i) i.Name.StartsWith(mTag)).ToList()
                       ' An item with a description shows "name - description" and one without
                       ' shows only its name.
                       Assert.Equal({a & " - first", b}, items.Select(Function(i) i.Text))
                       Assert.True(items(0).Selected)
                       Assert.Equal(b, items(1).ImageKey)
                       Assert.True(picker.ImageList1.Images.ContainsKey(b))
                       items(0).Selected = False
                       items(1).Selected = True
                   End Sub)
        Program.Post(Sub() picker.OK_Button.PerformClick())
        ' picked holds the bare name b, not the displayed text.
        Assert.True(Program.WaitUntil(Function() res = DialogResult.OK))
        Assert.Equal(b, picked)
    End Sub

    <Fact>
    Public Sub ConvertOldSchedulesToSchedules2_KeepsAnOldScheduleItCouldNotConvert()
        Dim taken As String = mTag & " taken", free As String = mTag & " free"
        Dim old As New WebLoaderProject With {.default_pl = "pl"}
        Program.Ui(Sub()
                       For Each n As String In {taken, free}
                           mDM.DataTableScheduleInfo.Table.Rows.Add(n, "old " & n, old.Serialize())
                       Next
                       mDM.DataTableScheduleInfo2.Table.Rows.Add(taken, "already there", New WebLoaderProject2().Serialize())
                       Assert.True(mDM.DataTableScheduleInfo.ApplyChangesToDB(""))
                       Assert.True(mDM.DataTableScheduleInfo2.ApplyChangesToDB(""))
                       ' The conversion the program runs at every start.
                       GetType(Main).GetMethod("ConvertOldSchedulesToSchedules2", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(mMain, Nothing)
                   End Sub)
        ' A name already in the new table is neither overwritten nor removed from the old table.
        Assert.Equal("already there", DBRow(Function(dm) dm.DataTableScheduleInfo2, taken)(1))
        Assert.NotNull(DBRow(Function(dm) dm.DataTableScheduleInfo, taken))
        Dim converted As DataRow = DBRow(Function(dm) dm.DataTableScheduleInfo2, free)
        ' A free name is copied with its description and project and then removed from the old
        ' table.
        Assert.Equal("old " & free, converted(1))
        Assert.Equal("pl", WebLoaderProject2.DeSerialize(CStr(converted(2))).default_pl)
        Assert.Null(DBRow(Function(dm) dm.DataTableScheduleInfo, free))
    End Sub

    ''' <summary>Drops data onto the list at a screen point, as a mouse drop does.</summary>
    Private Shared Sub DropOn(ByVal list As ucMediaList, ByVal source As ucMediaList, ByVal items As List(Of ucMediaItem), ByVal pt As Point)
        Dim dd As New ucMediaList.DragDropData With {.sourceFLP = source.flp, .items = items}
        ' The drop point goes in screen coordinates, with all effects allowed and Copy as the
        ' effect.
        Dim e As New DragEventArgs(New DataObject(dd), 0, pt.X, pt.Y, DragDropEffects.All, DragDropEffects.Copy)
        ' OnDragDrop is protected on Control and is invoked on the list's inner flp, where the
        ' drop is handled.
        GetType(Control).GetMethod("OnDragDrop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(list.flp, {e})
    End Sub

    <Fact>
    Public Sub MediaList_DropsInsertAtTheTile_CopyFromASourceList_MoveWithin_RemoveOnTheSource()
        Program.Ui(Sub()
                       Using f As New Form With {.Width = 800, .Height = 600}
                           ' The source list is CopyOnly; the lists sit 350 pixels apart in an
                           ' 800x600 form.
                           Dim source As New ucMediaList With {.CopyOnly = True, .Left = 0}
                           Dim pl As New ucMediaList With {.Left = 350}
                           f.Controls.AddRange({source, pl})
                           For Each n As String In {"A", "B", "C", "D"}
                               Dim t As New ucMediaItem
                               t.SetMediaItemData(n, "", "", Nothing, n)
                               ' "A" and "B" sort before "C", so the source holds AB and the
                               ' playlist CD. Each tile's Tag is its letter, which names() reads.
                               If n < "C" Then source.AddItem(t) Else pl.AddItem(t)
                           Next
                           ' The form is shown so the tiles have screen positions for
                           ' PointToScreen.
                           f.Show()
                           Dim names As Func(Of ucMediaList, String) = Function(l) String.Concat(l.Items.Select(Function(i) CStr(i.Tag)))
                           Dim at As Func(Of ucMediaItem, Point) = Function(i) i.PointToScreen(New Point(5, 5))

                           ' Selecting B and then shift-selecting A selects A and B.
                           source.SelectOne(source.Items(1))
                           source.ShiftDownSelect(source.Items(0))
                           ' Dropping on tile 1 (D) inserts the copies before it: C + AB + D gives
                           ' CABD, and the source keeps AB.
                           DropOn(pl, source, source.ClonedSelectedItems, at(pl.Items(1)))
                           Assert.Equal("CABD", names(pl))
                           Assert.Equal("AB", names(source))

                           ' D is moved onto tile 0 (C), giving DCAB.
                           DropOn(pl, pl, New List(Of ucMediaItem) From {pl.Items(3)}, at(pl.Items(0)))
                           Assert.Equal("DCAB", names(pl))
                           ' D is moved onto tile 2 (A) and lands before it, giving CDAB.
                           DropOn(pl, pl, New List(Of ucMediaItem) From {pl.Items(0)}, at(pl.Items(2)))
                           Assert.Equal("CDAB", names(pl))

                           ' C dropped on the source leaves pl as DAB, and the CopyOnly source
                           ' still shows AB.
                           DropOn(source, pl, New List(Of ucMediaItem) From {pl.Items(0)}, at(source.Items(0)))
                           Assert.Equal("DAB", names(pl))
                           Assert.Equal("AB", names(source))
                       End Using
                   End Sub)
    End Sub

    <Fact>
    Public Sub ScriptToolProgress_ShowsTheTextAFailedJobLeftInItsResult()
        Dim res As DialogResult = DialogResult.None
        Dim before As List(Of DialogScriptToolProgress) = OpenNow(Of DialogScriptToolProgress)()
        ' The job reports 50%, puts the error text in e.Result and then throws, so the dialog has
        ' to show the result of a job that failed.
        Program.Post(Sub() res = DialogScriptToolProgress.RunDialog("job",
                                     Sub(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
                                         CType(sender, System.ComponentModel.BackgroundWorker).ReportProgress(50)
                                         e.Result = "ERROR: " & CStr(e.Argument)
                                         Throw New Exception("Errors occurred")
                                     End Sub, "disk full"))
        Dim d As DialogScriptToolProgress = WaitForNew(before)
        ' The cancel button reads "Close" once the job has ended.
        Assert.True(Program.WaitUntil(Function() d.btnCancel.Text = "Close"))
        Assert.Equal("ERROR: disk full", Program.Ui(Function() d.tbStatus.Text))
        Assert.True(Program.Ui(Function() d.Visible))
        Program.Post(Sub() d.btnCancel.PerformClick())
        ' Closing after a failed job makes RunDialog return Abort.
        Assert.True(Program.WaitUntil(Function() res = DialogResult.Abort))
    End Sub

    <Fact>
    Public Sub SortDailyItemList_OrdersByTimeOfDayWhateverTheDate()
        Dim items As New List(Of DailyItem)
        ' The dates differ and run against the times, so the order can only come from the time of
        ' day. Each playlist_name holds its hour.
        For Each t As DateTime In {New DateTime(2001, 1, 1, 18, 0, 0), New DateTime(1999, 1, 1, 9, 0, 0), New DateTime(2000, 6, 1, 12, 0, 0)}
            items.Add(New DailyItem With {.start_time = t, .playlist_name = t.Hour.ToString()})
        Next
        ' True sorts ascending and False descending.
        WLPSchedule2.SortDailyItemList(items, True)
        Assert.Equal({"9", "12", "18"}, items.Select(Function(i) i.playlist_name))
        WLPSchedule2.SortDailyItemList(items, False)
        Assert.Equal({"18", "12", "9"}, items.Select(Function(i) i.playlist_name))
    End Sub

    <Fact>
    Public Sub ConvertFromObsoleteWebLoaderProject_TurnsDailyOnAndOffTimesIntoDailyItems()
        Dim old As New WLPSchedule With {.playlist_name = "pl", .layout_name = "lo", .start_time = New DateTime(2030, 1, 1, 6, 0, 0),
                                         .daily_enabled = True, .daily_on_seconds = 8 * 3600 + 30 * 60, .daily_off_seconds = 17 * 3600}
        ' The asserts show indexes 1 and 5 come out as Monday and Friday.
        old.enabled_days(1) = True
        old.enabled_days(5) = True
        Dim plain As New WLPSchedule With {.playlist_name = "other", .layout_name = "<none>"}
        Dim oldProject As New WebLoaderProject With {.default_pl = "d", .ouput_folder = "out"}
        oldProject.schedules.AddRange({old, plain})
        ' The old project comes back from its saved text, as the conversion at start reads it.
        Dim p2 As WebLoaderProject2 = WebLoaderProject2.ConvertFromObsoleteWebLoaderProject(WebLoaderProject.DeSerialize(oldProject.Serialize()))

        Assert.Equal("out", p2.output_folder)
        Dim s As WLPSchedule2 = p2.schedules(0)
        Assert.True(s.daily_enabled)
        Assert.Equal(old.start_time, s.start_time)
        For Each day As List(Of DailyItem) In {s.monday_items, s.friday_items}
            ' Each enabled day gets two items: the on time with the schedule's playlist and
            ' layout, and the off time with "<default>".
            Assert.Equal({"pl", "<default>"}, day.Select(Function(i) i.playlist_name))
            Assert.Equal({"lo", "<default>"}, day.Select(Function(i) i.layout_name))
            Assert.Equal({"08:30", "17:00"}, day.Select(Function(i) i.start_time.ToString("HH:mm")))
        Next
        Assert.Empty(s.sunday_items.Concat(s.tuesday_items).Concat(s.wednesday_items).Concat(s.thursday_items).Concat(s.saturday_items))
        ' A schedule without daily times stays non-daily, keeps its playlist and gets no daily
        ' items.
        Assert.False(p2.schedules(1).daily_enabled)
        Assert.Equal("other", p2.schedules(1).playlist_name)
        Assert.Empty(p2.schedules(1).monday_items)
    End Sub

    <Fact>
    Public Sub WebLoaderProject2_SerializeRoundTrip_KeepsEveryDailyItem()
        Dim s As New WLPSchedule2 With {.playlist_name = "pl", .start_time = New DateTime(2030, 2, 3, 4, 5, 0), .daily_enabled = True}
        s.saturday_items.Add(New DailyItem With {.playlist_name = "a", .layout_name = "b", .start_time = New DateTime(2000, 1, 1, 23, 59, 0)})
        s.sunday_items.Add(New DailyItem With {.playlist_name = "c", .layout_name = "<default>"})
        Dim p As New WebLoaderProject2 With {.default_pl = "d", .default_layout = "e", .output_folder = "f"}
        p.schedules.Add(s)
        Dim back As WebLoaderProject2 = WebLoaderProject2.DeSerialize(p.Serialize())
        ' Equal serialized text shows that nothing is lost or reordered in the round trip.
        Assert.Equal(p.Serialize(), back.Serialize())
        Dim s2 As WLPSchedule2 = Assert.Single(back.schedules)
        Assert.Equal(s.start_time, s2.start_time)
        Assert.Equal("a", s2.saturday_items.Single().playlist_name)
        ' Saturday's item keeps its 23:59 time of day.
        Assert.Equal(New TimeSpan(23, 59, 0), s2.saturday_items.Single().start_time.TimeOfDay)
        Assert.Equal("c", s2.sunday_items.Single().playlist_name)
        ' Text that cannot be read as a WebLoaderProject2 gives Nothing rather than an exception.
        Assert.Null(WebLoaderProject2.DeSerialize("<WebLoaderProject>"))
    End Sub

End Class
