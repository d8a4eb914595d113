Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports CalviTo
Imports CCMServerLib

''' <summary>
''' Issue 8 through the running program (collection "Program"): each content panel's New button and
''' its grid's row buttons open the playlist, stream, website and schedule editors, whose changes
''' reach the program's table and its database; the pickers, the media list, the script tool's
''' progress dialog and the rules the schedules rest on. Rows are named with a tag of the test's own
''' and removed again.
''' </summary>
<Collection("Program")>
Public Class EditorsTests
    Implements IDisposable

    Private ReadOnly mDir As String = Path.Combine(Path.GetTempPath(), "editorstests_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly mTag As String = "ed" & Guid.NewGuid().ToString("N").Substring(0, 8)
    Private ReadOnly mMain As Main
    Private ReadOnly mDM As DataManagerQS
    Private Shared ReadOnly CellClick As MethodInfo = GetType(DataGridView).GetMethod("OnCellClick", BindingFlags.NonPublic Or BindingFlags.Instance)

    Public Sub New()
        Directory.CreateDirectory(mDir)
        mMain = Program.Start()
        mDM = Program.Ui(Function() mMain.DataManager)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Program.Ui(Sub()
                       ' A window a failing step left open is closed first.
                       For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x IsNot mMain AndAlso x.Visible).ToList()
                           f.Close()
                       Next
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
        Dim dm As New DataManagerQS(New DBILocal("Data Source=" & Path.Combine(Path.GetDirectoryName(Application.UserAppDataPath), "qsMP80.vdb3")))
        Dim err As String = ""
        Assert.True(dm.FillDataTables(err), err)
        Return table(dm).Table.Rows.Find(name)
    End Function

    ''' <summary>The row as the program's table holds it.</summary>
    Private Function Row(ByVal table As CCMDataTable, ByVal name As String) As DataRow
        Return Program.Ui(Function() table.Table.Rows.Find(name))
    End Function

    ''' <summary>Shows a panel through its toolbar button, as the user does, and returns it.</summary>
    Private Function Panel(Of T)(ByVal field As String, ByVal toolbarButton As ToolStripButton) As T
        Program.Ui(Sub() toolbarButton.PerformClick())
        Return CType(GetType(Main).GetField(field, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(mMain), T)
    End Function

    ''' <summary>Clicks a row button (copybtn, editbtn, deletebtn) of a panel grid on the row named name.</summary>
    Private Shared Sub ClickRow(ByVal grid As CCMDataGridView, ByVal name As String, ByVal button As String)
        Program.Post(Sub()
                         Dim r As DataGridViewRow = grid.DGV.Rows.Cast(Of DataGridViewRow).First(Function(x) CStr(CType(x.DataBoundItem, DataRowView).Row(0)) = name)
                         CellClick.Invoke(grid.DGV, {New DataGridViewCellEventArgs(grid.DGV.Columns(button).Index, r.Index)})
                     End Sub)
    End Sub

    ''' <summary>
    ''' Fills the editor the program opened (on the program's thread), presses its OK button and
    ''' waits until it has closed.
    ''' </summary>
    Private Shared Sub Answer(Of T As Form)(ByVal fill As Action(Of T))
        Dim d As T = Program.WaitFor(Of T)()
        Program.Ui(Sub() fill(d))
        Dim ok As Button = CType(GetType(T).GetProperty("OK_Button", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(d), Button)
        Program.Post(Sub() ok.PerformClick())
        Assert.True(Program.WaitUntil(Function() Not d.Visible))
    End Sub

    ''' <summary>Deletes the row through its grid's delete button, answering Yes.</summary>
    Private Shared Sub DeleteRow(ByVal grid As CCMDataGridView, ByVal name As String)
        ClickRow(grid, name, "deletebtn")
        Assert.Contains("Are you sure", Program.AnswerMessageBox(DialogResult.Yes))
        Assert.True(Program.WaitUntil(Function() grid.CCMDT.Table.Rows.Find(name) Is Nothing))
    End Sub

    <Fact>
    Public Sub Playlists_NewEditCopyDelete_ThroughThePanel()
        Dim imgName As String = mTag & ".png", site As String = mTag & " site", pl As String = mTag & " list"
        Dim img As String = Path.Combine(mDir, imgName)
        Using b As New Bitmap(40, 30)
            b.Save(img, Imaging.ImageFormat.Png)
        End Using
        Program.Ui(Sub()
                       Dim r As DataRow = mDM.DataTableImages.Table.NewRow()
                       r(0) = imgName
                       r(1) = img
                       r(11) = PreviewManager.Instance.GenerateImagePreview(img)
                       mDM.DataTableImages.Table.Rows.Add(r)
                       mDM.DataTableWebsiteInfo.Table.Rows.Add(site, "", "http://127.0.0.1/")
                       Assert.True(mDM.DataTableImages.ApplyChangesToDB(""))
                       Assert.True(mDM.DataTableWebsiteInfo.ApplyChangesToDB(""))
                   End Sub)
        Dim pick As Action(Of ucMediaList, String) = Sub(l, n) l.SelectOne(l.Items.First(Function(i) CType(i.Tag, PlaylistItem).FileName = n))

        ' New: the image set to 7 seconds, then the website, which takes the 7 seconds chosen.
        Dim pnl As UCPlaylistPanel = Panel(Of UCPlaylistPanel)("m_UCPlaylistPanel", mMain.ToolStripBtnPlaylists)
        Program.Post(Sub() pnl.btnNewPlaylist.PerformClick())
        Answer(Of DialogPlayListEditor2)(Sub(d)
                                             d.tbName.Text = pl
                                             d.tbDescription.Text = "first"
                                             d.cbSource.SelectedIndex = 1
                                             pick(d.mlSource, imgName)
                                             d.btnAdd.PerformClick()
                                             d.nudDuration.Value = 7
                                             d.mlPlaylist.SelectOne(d.mlPlaylist.Items(0))
                                             d.btnSetDuration.PerformClick()
                                             d.cbSource.SelectedIndex = 4
                                             pick(d.mlSource, site)
                                             d.btnAdd.PerformClick()
                                         End Sub)
        Assert.NotNull(Row(mDM.DataTablePlaylistInfo, pl))
        Dim saved As DataRow = DBRow(Function(dm) dm.DataTablePlaylistInfo, pl)
        Assert.Equal("first", saved(1))
        Dim plo As PlayListObj = PlayListObj.DeSerialize(CStr(saved(2)))
        Assert.Equal({imgName & " 7 pliImage", site & " 7 pliChannelBrowser"}, plo.PlayList.Select(Function(p) p.FileName & " " & p.Duration & " " & p.Type.ToString))
        Assert.Equal("http://127.0.0.1/", plo.PlayList(1).channelData)
        Dim preview As String = CStr(saved(4))
        Assert.NotSame(PreviewManager.Instance.NoPreviewImage, Program.Ui(Function() PreviewManager.Instance.GetPreview(preview)))

        ' Edit: the website goes, the description changes.
        ClickRow(mMain.DGVPlaylists, pl, "editbtn")
        Answer(Of DialogPlayListEditor2)(Sub(d)
                                             Assert.False(d.tbName.Enabled)
                                             d.tbDescription.Text = "second"
                                             d.mlPlaylist.SelectOne(d.mlPlaylist.Items(1))
                                             d.btnRemove.PerformClick()
                                         End Sub)
        saved = DBRow(Function(dm) dm.DataTablePlaylistInfo, pl)
        Assert.Equal("second", saved(1))
        Assert.Equal({imgName}, PlayListObj.DeSerialize(CStr(saved(2))).PlayList.Select(Function(p) p.FileName))

        ' Copy: saved beside the original under the name offered.
        ClickRow(mMain.DGVPlaylists, pl, "copybtn")
        Answer(Of DialogPlayListEditor2)(Sub(d) Assert.Equal("Copy of " & pl, d.tbName.Text))
        Dim copy As DataRow = DBRow(Function(dm) dm.DataTablePlaylistInfo, "Copy of " & pl)
        Assert.Equal("second", copy(1))
        Assert.Equal({imgName & " 7"}, PlayListObj.DeSerialize(CStr(copy(2))).PlayList.Select(Function(p) p.FileName & " " & p.Duration))

        ' Delete: the row and its preview go; the copy stays.
        preview = CStr(Row(mDM.DataTablePlaylistInfo, pl)(4))
        DeleteRow(mMain.DGVPlaylists, pl)
        Assert.Null(DBRow(Function(dm) dm.DataTablePlaylistInfo, pl))
        Assert.NotNull(DBRow(Function(dm) dm.DataTablePlaylistInfo, "Copy of " & pl))
        Assert.Same(PreviewManager.Instance.NoPreviewImage, Program.Ui(Function() PreviewManager.Instance.GetPreview(preview)))
    End Sub

    <Fact>
    Public Sub Streams_NewEditDelete_ThroughThePanel()
        Dim name As String = mTag & " news"
        Dim pnl As UCChannel = Panel(Of UCChannel)("m_UCChannelPanel", mMain.ToolStripBtnChannels)
        Program.Post(Sub() pnl.btnNewChannel.PerformClick())
        Answer(Of DialogStreamEditor)(Sub(d)
                                          d.tbName.Text = name
                                          d.cbType.SelectedItem = "tuner"
                                          d.tbData.Text = "12"
                                      End Sub)
        Assert.NotNull(Row(mDM.DataTableChannelInfo, name))
        Assert.Equal(New Object() {name, "tuner", "", "12"}, DBRow(Function(dm) dm.DataTableChannelInfo, name).ItemArray)

        ClickRow(mMain.DGVChannels, name, "editbtn")
        Answer(Of DialogStreamEditor)(Sub(d)
                                          Assert.Equal("12", d.tbData.Text)
                                          d.cbType.SelectedItem = "stream"
                                          d.tbData.Text = "udp://127.0.0.1:5000"
                                      End Sub)
        Assert.Equal(New Object() {name, "stream", "", "udp://127.0.0.1:5000"}, DBRow(Function(dm) dm.DataTableChannelInfo, name).ItemArray)

        DeleteRow(mMain.DGVChannels, name)
        Assert.Null(DBRow(Function(dm) dm.DataTableChannelInfo, name))
    End Sub

    <Fact>
    Public Sub Websites_NewEditDelete_ThroughThePanel()
        Dim name As String = mTag & " menu"
        Dim pnl As UCWebsites = Panel(Of UCWebsites)("m_UCWebsitePanel", mMain.ToolStripBtnWebsites)
        Program.Post(Sub() pnl.btnNewWebsite.PerformClick())
        Answer(Of DialogWebsiteEditor)(Sub(d)
                                           d.tbName.Text = " " & name & " "
                                           d.tbAddress.Text = "http://127.0.0.1/menu"
                                       End Sub)
        Assert.NotNull(Row(mDM.DataTableWebsiteInfo, name))
        Assert.Equal(New Object() {name, "", "http://127.0.0.1/menu"}, DBRow(Function(dm) dm.DataTableWebsiteInfo, name).ItemArray)

        ClickRow(mMain.DGVWesbites, name, "editbtn")
        Answer(Of DialogWebsiteEditor)(Sub(d) d.tbDescription.Text = "today")
        Assert.Equal("today", DBRow(Function(dm) dm.DataTableWebsiteInfo, name)(1))

        DeleteRow(mMain.DGVWesbites, name)
        Assert.Null(DBRow(Function(dm) dm.DataTableWebsiteInfo, name))
    End Sub

    <Fact>
    Public Sub Schedules_NewEditCopyDelete_ThroughThePanel()
        Dim pl As String = mTag & " morning", name As String = mTag & " week"
        Program.Ui(Sub()
                       mDM.DataTablePlaylistInfo.Table.Rows.Add(pl, "")
                       Assert.True(mDM.DataTablePlaylistInfo.ApplyChangesToDB(""))
                   End Sub)

        ' New: one daily entry; on Monday the playlist from 08:30, the default again from 18:00.
        Dim pnl As UCSchedulePanel2 = Panel(Of UCSchedulePanel2)("m_UCSchedulePanel2", mMain.ToolStripBtnSchedules2)
        Program.Post(Sub() pnl.btnNewSchedule.PerformClick())
        Answer(Of DialogScheduleEditor2)(Sub(d)
                                             d.tbName.Text = name
                                             d.cbDefaultPL.SelectedItem = pl
                                             d.btnAddSchedule.PerformClick()
                                             d.UcScheduleDates1.Value = New DateTime(2030, 5, 6, 7, 15, 0)
                                             d.chkDaily.Checked = True
                                             d.dgvDaily.Rows.Add("Monday", "18:00", "<default>", "<none>")
                                             d.dgvDaily.Rows.Add("Monday", "8:30", pl, "<none>")
                                         End Sub)
        Assert.NotNull(Row(mDM.DataTableScheduleInfo2, name))
        Dim wlp As WebLoaderProject2 = WebLoaderProject2.DeSerialize(CStr(DBRow(Function(dm) dm.DataTableScheduleInfo2, name)(2)))
        Assert.Equal(pl, wlp.default_pl)
        Dim s As WLPSchedule2 = Assert.Single(wlp.schedules)
        Assert.Equal(New DateTime(2030, 5, 6, 7, 15, 0), s.start_time)
        Assert.True(s.daily_enabled)
        Assert.Equal({"08:30 " & pl, "18:00 <default>"}, s.monday_items.Select(Function(i) i.start_time.ToString("HH:mm") & " " & i.playlist_name))
        Assert.Empty(s.sunday_items)

        ' Edit: the evening item moves to Tuesday, the description changes.
        ClickRow(mMain.DGVSchedules2, name, "editbtn")
        Answer(Of DialogScheduleEditor2)(Sub(d)
                                             d.tbDescription.Text = "workdays"
                                             d.dgvDaily.Rows(1).Cells(0).Value = "Tuesday"
                                         End Sub)
        Dim saved As DataRow = DBRow(Function(dm) dm.DataTableScheduleInfo2, name)
        Assert.Equal("workdays", saved(1))
        s = WebLoaderProject2.DeSerialize(CStr(saved(2))).schedules(0)
        Assert.Equal({pl}, s.monday_items.Select(Function(i) i.playlist_name))
        Assert.Equal({"<default>"}, s.tuesday_items.Select(Function(i) i.playlist_name))

        ClickRow(mMain.DGVSchedules2, name, "copybtn")
        Answer(Of DialogScheduleEditor2)(Sub(d) Assert.Equal("Copy of " & name, d.tbName.Text))
        Assert.Equal(CStr(saved(2)), CStr(DBRow(Function(dm) dm.DataTableScheduleInfo2, "Copy of " & name)(2)))

        DeleteRow(mMain.DGVSchedules2, name)
        Assert.Null(DBRow(Function(dm) dm.DataTableScheduleInfo2, name))
        Assert.NotNull(DBRow(Function(dm) dm.DataTableScheduleInfo2, "Copy of " & name))
    End Sub

    <Fact>
    Public Sub Editor_RefusesAnEmptyAndATakenName_AndStaysOpen()
        Dim name As String = mTag & " menu"
        Program.Ui(Sub()
                       mDM.DataTableWebsiteInfo.Table.Rows.Add(name, "old", "http://127.0.0.1/")
                       Assert.True(mDM.DataTableWebsiteInfo.ApplyChangesToDB(""))
                   End Sub)
        Dim pnl As UCWebsites = Panel(Of UCWebsites)("m_UCWebsitePanel", mMain.ToolStripBtnWebsites)
        Program.Post(Sub() pnl.btnNewWebsite.PerformClick())
        Dim d As DialogWebsiteEditor = Program.WaitFor(Of DialogWebsiteEditor)()
        Program.Ui(Sub() d.tbName.Text = "  ")
        Program.Post(Sub() d.OK_Button.PerformClick())
        Assert.Contains("Please enter a name", Program.AnswerMessageBox())
        Program.Ui(Sub()
                       Assert.True(d.Visible)
                       d.tbName.Text = name.ToUpper()
                       d.tbAddress.Text = "http://127.0.0.1/new"
                   End Sub)
        Program.Post(Sub() d.OK_Button.PerformClick())
        Assert.Contains("already exists", Program.AnswerMessageBox())
        Assert.True(Program.Ui(Function() d.Visible))
        Program.Ui(Sub() d.Cancel_Button.PerformClick())

        Assert.Equal(New Object() {name, "old", "http://127.0.0.1/"}, DBRow(Function(dm) dm.DataTableWebsiteInfo, name).ItemArray)
        Assert.Null(DBRow(Function(dm) dm.DataTableWebsiteInfo, name.ToUpper() & "x"))
        Assert.Equal(1, Program.Ui(Function() mDM.DataTableWebsiteInfo.Table.Rows.Cast(Of DataRow).Count(Function(r) CStr(r(0)).ToLower() = name.ToLower())))
    End Sub

    ''' <summary>
    ''' The player screen's Pick button opens the picker on the playlist chosen, listing the playlists;
    ''' the one picked becomes the screen's playlist.
    ''' </summary>
    <Fact>
    Public Sub PlaylistPicker_StartsOnTheCurrentPlaylist_AndPicksAnother()
        Dim a As String = mTag & " a", b As String = mTag & " b"
        Dim screen As UCPlayerMain = Panel(Of UCPlayerMain)("m_UCPlayerMain", mMain.ToolStripBtnPlayers)
        Dim fi = GetType(Main).GetField("m_UCPlayerMain", BindingFlags.NonPublic Or BindingFlags.Instance)
        Program.Ui(Sub()
                       mDM.DataTablePlaylistInfo.Table.Rows.Add(a, "first", New PlayListObj().Serialize())
                       mDM.DataTablePlaylistInfo.Table.Rows.Add(b, "", New PlayListObj().Serialize())
                       Assert.True(mDM.DataTablePlaylistInfo.ApplyChangesToDB(""))
                       screen.PlaylistInfoTableChanged()
                       screen.cboxPlaylist.SelectedItem = a & " - first"
                   End Sub)
        Program.Post(Sub() screen.btnPickPlaylist.PerformClick())
        Dim picker As DialogPickLayout = Program.WaitFor(Of DialogPickLayout)()
        Program.Ui(Sub()
                       Dim items As List(Of ListViewItem) = picker.lvItems.Items.Cast(Of ListViewItem).Where(Function(i) i.Name.StartsWith(mTag)).ToList()
                       Assert.Equal({a & " - first", b}, items.Select(Function(i) i.Text))
                       Assert.True(items(0).Selected)
                       Assert.True(picker.ImageList1.Images.ContainsKey(b))
                       items(0).Selected = False
                       items(1).Selected = True
                   End Sub)
        Program.Post(Sub() picker.OK_Button.PerformClick())
        Assert.True(Program.WaitUntil(Function() Not picker.Visible))
        Assert.Equal(b, Program.Ui(Function() screen.cboxPlaylist.Text))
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
        Assert.Equal("already there", DBRow(Function(dm) dm.DataTableScheduleInfo2, taken)(1))
        Assert.NotNull(DBRow(Function(dm) dm.DataTableScheduleInfo, taken))
        Dim converted As DataRow = DBRow(Function(dm) dm.DataTableScheduleInfo2, free)
        Assert.Equal("old " & free, converted(1))
        Assert.Equal("pl", WebLoaderProject2.DeSerialize(CStr(converted(2))).default_pl)
        Assert.Null(DBRow(Function(dm) dm.DataTableScheduleInfo, free))
    End Sub

    ''' <summary>Drops data onto the list at a screen point, as a mouse drop does.</summary>
    Private Shared Sub DropOn(ByVal list As ucMediaList, ByVal source As ucMediaList, ByVal items As List(Of ucMediaItem), ByVal pt As Point)
        Dim dd As New ucMediaList.DragDropData With {.sourceFLP = source.flp, .items = items}
        Dim e As New DragEventArgs(New DataObject(dd), 0, pt.X, pt.Y, DragDropEffects.All, DragDropEffects.Copy)
        GetType(Control).GetMethod("OnDragDrop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(list.flp, {e})
    End Sub

    <Fact>
    Public Sub MediaList_DropsInsertAtTheTile_CopyFromASourceList_MoveWithin_RemoveOnTheSource()
        Program.Ui(Sub()
                       Using f As New Form With {.Width = 800, .Height = 600}
                           Dim source As New ucMediaList With {.CopyOnly = True, .Left = 0}
                           Dim pl As New ucMediaList With {.Left = 350}
                           f.Controls.AddRange({source, pl})
                           For Each n As String In {"A", "B", "C", "D"}
                               Dim t As New ucMediaItem
                               t.SetMediaItemData(n, "", "", Nothing, n)
                               If n < "C" Then source.AddItem(t) Else pl.AddItem(t)
                           Next
                           f.Show()
                           Dim names As Func(Of ucMediaList, String) = Function(l) String.Concat(l.Items.Select(Function(i) CStr(i.Tag)))
                           Dim at As Func(Of ucMediaItem, Point) = Function(i) i.PointToScreen(New Point(5, 5))

                           source.SelectOne(source.Items(1))
                           source.ShiftDownSelect(source.Items(0))
                           DropOn(pl, source, source.ClonedSelectedItems, at(pl.Items(1)))
                           Assert.Equal("CABD", names(pl))
                           Assert.Equal("AB", names(source))

                           DropOn(pl, pl, New List(Of ucMediaItem) From {pl.Items(3)}, at(pl.Items(0)))
                           Assert.Equal("DCAB", names(pl))
                           DropOn(pl, pl, New List(Of ucMediaItem) From {pl.Items(0)}, at(pl.Items(2)))
                           Assert.Equal("CDAB", names(pl))

                           DropOn(source, pl, New List(Of ucMediaItem) From {pl.Items(0)}, at(source.Items(0)))
                           Assert.Equal("DAB", names(pl))
                           Assert.Equal("AB", names(source))
                       End Using
                   End Sub)
    End Sub

    <Fact>
    Public Sub ScriptToolProgress_ShowsTheTextAFailedJobLeftInItsResult()
        Dim res As DialogResult = DialogResult.None
        Program.Post(Sub() res = DialogScriptToolProgress.RunDialog("job",
                                     Sub(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
                                         CType(sender, System.ComponentModel.BackgroundWorker).ReportProgress(50)
                                         e.Result = "ERROR: " & CStr(e.Argument)
                                         Throw New Exception("Errors occurred")
                                     End Sub, "disk full"))
        Dim d As DialogScriptToolProgress = Program.WaitFor(Of DialogScriptToolProgress)()
        Assert.True(Program.WaitUntil(Function() d.btnCancel.Text = "Close"))
        Assert.Equal("ERROR: disk full", Program.Ui(Function() d.tbStatus.Text))
        Assert.True(Program.Ui(Function() d.Visible))
        Program.Post(Sub() d.btnCancel.PerformClick())
        Assert.True(Program.WaitUntil(Function() res = DialogResult.Abort))
    End Sub

    <Fact>
    Public Sub SortDailyItemList_OrdersByTimeOfDayWhateverTheDate()
        Dim items As New List(Of DailyItem)
        For Each t As DateTime In {New DateTime(2001, 1, 1, 18, 0, 0), New DateTime(1999, 1, 1, 9, 0, 0), New DateTime(2000, 6, 1, 12, 0, 0)}
            items.Add(New DailyItem With {.start_time = t, .playlist_name = t.Hour.ToString()})
        Next
        WLPSchedule2.SortDailyItemList(items, True)
        Assert.Equal({"9", "12", "18"}, items.Select(Function(i) i.playlist_name))
        WLPSchedule2.SortDailyItemList(items, False)
        Assert.Equal({"18", "12", "9"}, items.Select(Function(i) i.playlist_name))
    End Sub

    <Fact>
    Public Sub ConvertFromObsoleteWebLoaderProject_TurnsDailyOnAndOffTimesIntoDailyItems()
        Dim old As New WLPSchedule With {.playlist_name = "pl", .layout_name = "lo", .start_time = New DateTime(2030, 1, 1, 6, 0, 0),
                                         .daily_enabled = True, .daily_on_seconds = 8 * 3600 + 30 * 60, .daily_off_seconds = 17 * 3600}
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
            Assert.Equal({"pl", "<default>"}, day.Select(Function(i) i.playlist_name))
            Assert.Equal({"lo", "<default>"}, day.Select(Function(i) i.layout_name))
            Assert.Equal({"08:30", "17:00"}, day.Select(Function(i) i.start_time.ToString("HH:mm")))
        Next
        Assert.Empty(s.sunday_items.Concat(s.tuesday_items).Concat(s.wednesday_items).Concat(s.thursday_items).Concat(s.saturday_items))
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
        Assert.Equal(p.Serialize(), back.Serialize())
        Dim s2 As WLPSchedule2 = Assert.Single(back.schedules)
        Assert.Equal(s.start_time, s2.start_time)
        Assert.Equal("a", s2.saturday_items.Single().playlist_name)
        Assert.Equal(New TimeSpan(23, 59, 0), s2.saturday_items.Single().start_time.TimeOfDay)
        Assert.Equal("c", s2.sunday_items.Single().playlist_name)
        Assert.Null(WebLoaderProject2.DeSerialize("<WebLoaderProject>"))
    End Sub

End Class
