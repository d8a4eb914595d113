Imports System.Drawing
Imports System.Windows.Forms
Imports CalviTo
Imports CCMServerLib

Public Class EditorsTests
    Implements IDisposable

    Private ReadOnly mDir As String = Path.Combine(Path.GetTempPath(), "editorstests_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly mDB As String = mDir & "\qsMP80.vdb3"
    Private ReadOnly mDM As DataManagerQS

    Public Sub New()
        Directory.CreateDirectory(mDir)
        Assert.True(DatabaseManager.CreateQSDB(mDB).Success)
        mDM = Open()
        Dim noPreview As String = Path.Combine(mDir, "nopreview.png")
        Using b As New Bitmap(4, 4)
            b.Save(noPreview, Imaging.ImageFormat.Png)
        End Using
        PreviewManager.Instance.Initialize(Path.Combine(mDir, "previews"), noPreview, "")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(mDir, True)
    End Sub

    ''' <summary>A new data manager over the test database, as the program opens it.</summary>
    Private Function Open() As DataManagerQS
        Dim dm As New DataManagerQS(New DBILocal("Data Source=" & mDB))
        Dim err As String = ""
        Assert.True(dm.FillDataTables(err), err)
        Return dm
    End Function

    ''' <summary>
    ''' Runs show; each window it opens (the editor, then any message box) is handed in turn to the
    ''' next step, as a user would answer it.
    ''' </summary>
    Private Shared Function Drive(Of T)(ByVal show As Func(Of T), ByVal ParamArray steps() As Action(Of Form)) As T
        ' Other tests may show windows on their own threads at the same time; only this thread's count.
        Dim mine As Func(Of IEnumerable(Of Form)) = Function() Application.OpenForms.Cast(Of Form).Where(Function(x) Not x.InvokeRequired).ToList()
        Dim seen As New HashSet(Of Form)(mine())
        Dim i As Integer = 0
        Dim tries As Integer = 0
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                tries += 1
                                Dim f As Form = mine().LastOrDefault(Function(x) x.Visible AndAlso Not seen.Contains(x))
                                If f Is Nothing Then
                                    ' A window left open by a failing step is closed so the test ends.
                                    If tries > 200 Then mine().Last().Close()
                                    Return
                                End If
                                seen.Add(f)
                                tries = 0
                                If i < steps.Length Then
                                    Dim s As Action(Of Form) = steps(i)
                                    i += 1
                                    f.BeginInvoke(s, f)
                                Else
                                    f.Close()
                                End If
                            End Sub
        tm.Start()
        Try
            Return show()
        Finally
            tm.Stop()
            tm.Dispose()
        End Try
    End Function

    Private Shared ReadOnly Yes As Action(Of Form) = Sub(f) f.DialogResult = DialogResult.Yes

    ''' <summary>Deletes the row named name through the panel grid, answering Yes.</summary>
    Private Function DeleteThroughGrid(Of G As CCMDataGridView)(ByVal makeGrid As Func(Of DataGridView, G), ByVal name As String, ByVal delete As Func(Of G, List(Of DataGridViewRow), Boolean)) As Boolean
        Using f As New Form
            Dim dgv As New DataGridView
            f.Controls.Add(dgv)
            f.Show()
            Dim grid As G = makeGrid(dgv)
            Dim rows As List(Of DataGridViewRow) = dgv.Rows.Cast(Of DataGridViewRow).Where(Function(r) CStr(r.Cells(0).Value) = name).ToList()
            Assert.Single(rows)
            Return Drive(Function() delete(grid, rows), Yes)
        End Using
    End Function

    Private Function FindRow(ByVal dt As CCMDataTable, ByVal name As String) As DataRow
        Return dt.Table.Rows.Find(name)
    End Function

    <Fact>
    Public Sub Playlists_CreateEditCopyDelete_ThroughTheEditor()
        Dim img As String = Path.Combine(mDir, "a.png")
        Using b As New Bitmap(40, 30)
            b.Save(img, Imaging.ImageFormat.Png)
        End Using
        mDM.DataTableImages.Table.Rows.Add("a.png", img)
        mDM.DataTableImages.Table.Rows(0)(11) = PreviewManager.Instance.GenerateImagePreview(img)
        mDM.DataTableWebsiteInfo.Table.Rows.Add("site", "", "http://127.0.0.1/")
        Dim err As String = ""
        Assert.True(mDM.DataTableImages.ApplyChangesToDB(err), err)
        Assert.True(mDM.DataTableWebsiteInfo.ApplyChangesToDB(err), err)

        ' New: an image for 7 seconds, then a website.
        Dim res As DialogResult = Drive(Function() New DialogPlayListEditor2(mDM).ShowDialog(),
            Sub(f)
                Dim d As DialogPlayListEditor2 = f
                d.tbName.Text = "Lobby"
                d.tbDescription.Text = "first"
                d.cbSource.SelectedIndex = 1
                d.mlSource.SelectOne(d.mlSource.Items(0))
                d.btnAdd.PerformClick()
                d.nudDuration.Value = 7
                d.mlPlaylist.SelectOne(d.mlPlaylist.Items(0))
                d.btnSetDuration.PerformClick()
                d.cbSource.SelectedIndex = 4
                d.mlSource.SelectOne(d.mlSource.Items(0))
                d.btnAdd.PerformClick()
                d.OK_Button.PerformClick()
            End Sub)
        Assert.Equal(DialogResult.OK, res)
        Dim row As DataRow = FindRow(Open().DataTablePlaylistInfo, "Lobby")
        Assert.Equal("first", row(1))
        Dim plo As PlayListObj = PlayListObj.DeSerialize(CStr(row(2)))
        Assert.Equal({"a.png", "site"}, plo.PlayList.Select(Function(p) p.FileName))
        Assert.Equal(PlaylistItem.PlaylistItemType.pliImage, plo.PlayList(0).Type)
        Assert.Equal(7, plo.PlayList(0).Duration)
        Assert.Equal(PlaylistItem.PlaylistItemType.pliChannelBrowser, plo.PlayList(1).Type)
        Assert.Equal("http://127.0.0.1/", plo.PlayList(1).channelData)
        Dim preview As String = CStr(row(4))
        Assert.NotSame(PreviewManager.Instance.NoPreviewImage, PreviewManager.Instance.GetPreview(preview))

        ' Edit: the website goes, the description changes.
        res = Drive(Function() New DialogPlayListEditor2(mDM, FindRow(mDM.DataTablePlaylistInfo, "Lobby")).ShowDialog(),
            Sub(f)
                Dim d As DialogPlayListEditor2 = f
                Assert.False(d.tbName.Enabled)
                d.tbDescription.Text = "second"
                d.mlPlaylist.SelectOne(d.mlPlaylist.Items(1))
                d.btnRemove.PerformClick()
                d.OK_Button.PerformClick()
            End Sub)
        Assert.Equal(DialogResult.OK, res)
        row = FindRow(Open().DataTablePlaylistInfo, "Lobby")
        Assert.Equal("second", row(1))
        Assert.Equal({"a.png"}, PlayListObj.DeSerialize(CStr(row(2))).PlayList.Select(Function(p) p.FileName))

        ' Copy: saved beside the original under the offered name.
        res = Drive(Function() DialogPlayListEditor2.ShowMakeCopy(mDM, FindRow(mDM.DataTablePlaylistInfo, "Lobby")),
                    Sub(f) CType(f, DialogPlayListEditor2).OK_Button.PerformClick())
        Assert.Equal(DialogResult.OK, res)
        Dim dm2 As DataManagerQS = Open()
        Dim copy As PlayListObj = PlayListObj.DeSerialize(CStr(FindRow(dm2.DataTablePlaylistInfo, "Copy of Lobby")(2)))
        Assert.Equal("Copy of Lobby", copy.PlayListName)
        Assert.Equal({"a.png 7"}, copy.PlayList.Select(Function(p) p.FileName & " " & p.Duration))
        Assert.Equal("second", FindRow(dm2.DataTablePlaylistInfo, "Copy of Lobby")(1))

        ' Delete: the row and its preview go.
        preview = CStr(FindRow(mDM.DataTablePlaylistInfo, "Lobby")(4))
        Assert.True(DeleteThroughGrid(Function(g) New DGVPlaylists(g, mDM.DataTablePlaylistInfo), "Lobby",
                                      Function(g, rows) New DialogPlayListEditor2(mDM).DeletePLRows(g, rows)))
        Assert.Null(FindRow(mDM.DataTablePlaylistInfo, "Lobby"))
        Assert.Null(FindRow(Open().DataTablePlaylistInfo, "Lobby"))
        Assert.NotNull(FindRow(Open().DataTablePlaylistInfo, "Copy of Lobby"))
        Assert.Same(PreviewManager.Instance.NoPreviewImage, PreviewManager.Instance.GetPreview(preview))
    End Sub

    <Fact>
    Public Sub Streams_CreateEditDelete_ThroughTheEditor()
        Dim res As DialogResult = Drive(Function() New DialogStreamEditor(mDM).ShowDialog(),
            Sub(f)
                Dim d As DialogStreamEditor = f
                d.tbName.Text = "News"
                d.cbType.SelectedItem = "tuner"
                d.tbData.Text = "12"
                d.OK_Button.PerformClick()
            End Sub)
        Assert.Equal(DialogResult.OK, res)
        Assert.Equal(New Object() {"News", "tuner", "", "12"}, FindRow(Open().DataTableChannelInfo, "News").ItemArray)

        res = Drive(Function() New DialogStreamEditor(mDM, FindRow(mDM.DataTableChannelInfo, "News")).ShowDialog(),
            Sub(f)
                Dim d As DialogStreamEditor = f
                Assert.Equal("12", d.tbData.Text)
                d.cbType.SelectedItem = "stream"
                d.tbData.Text = "udp://127.0.0.1:5000"
                d.OK_Button.PerformClick()
            End Sub)
        Assert.Equal(DialogResult.OK, res)
        Assert.Equal(New Object() {"News", "stream", "", "udp://127.0.0.1:5000"}, FindRow(Open().DataTableChannelInfo, "News").ItemArray)

        Assert.True(DeleteThroughGrid(Function(g) New DGVChannels(g, mDM.DataTableChannelInfo), "News",
                                      Function(g, rows) New DialogStreamEditor(mDM).DeleteChannelRows(g, rows)))
        Assert.Null(FindRow(Open().DataTableChannelInfo, "News"))
    End Sub

    <Fact>
    Public Sub Websites_CreateEditDelete_ThroughTheEditor()
        Dim res As DialogResult = Drive(Function() New DialogWebsiteEditor(mDM).ShowDialog(),
            Sub(f)
                Dim d As DialogWebsiteEditor = f
                d.tbName.Text = " Menu "
                d.tbAddress.Text = "http://127.0.0.1/menu"
                d.OK_Button.PerformClick()
            End Sub)
        Assert.Equal(DialogResult.OK, res)
        Assert.Equal(New Object() {"Menu", "", "http://127.0.0.1/menu"}, FindRow(Open().DataTableWebsiteInfo, "Menu").ItemArray)

        res = Drive(Function() New DialogWebsiteEditor(mDM, FindRow(mDM.DataTableWebsiteInfo, "Menu")).ShowDialog(),
            Sub(f)
                Dim d As DialogWebsiteEditor = f
                d.tbDescription.Text = "today"
                d.OK_Button.PerformClick()
            End Sub)
        Assert.Equal(DialogResult.OK, res)
        Assert.Equal("today", FindRow(Open().DataTableWebsiteInfo, "Menu")(1))

        Assert.True(DeleteThroughGrid(Function(g) New DGVWebsites(g, mDM.DataTableWebsiteInfo), "Menu",
                                      Function(g, rows) New DialogWebsiteEditor(mDM).DeleteWebsiteRows(g, rows)))
        Assert.Null(FindRow(Open().DataTableWebsiteInfo, "Menu"))
    End Sub

    <Fact>
    Public Sub Schedules_CreateEditCopyDelete_ThroughTheEditor()
        mDM.DataTablePlaylistInfo.Table.Rows.Add("Morning", "")
        Dim err As String = ""
        Assert.True(mDM.DataTablePlaylistInfo.ApplyChangesToDB(err), err)

        ' New: one daily entry, Monday 18:00 back to the default, Monday 08:30 the morning playlist.
        Dim res As DialogResult = Drive(Function() New DialogScheduleEditor2(mDM).ShowDialog(),
            Sub(f)
                Dim d As DialogScheduleEditor2 = f
                d.tbName.Text = "Week"
                d.cbDefaultPL.SelectedItem = "Morning"
                d.btnAddSchedule.PerformClick()
                d.UcScheduleDates1.Value = New DateTime(2030, 5, 6, 7, 15, 0)
                d.chkDaily.Checked = True
                d.dgvDaily.Rows.Add("Monday", "18:00", "<default>", "<none>")
                d.dgvDaily.Rows.Add("Monday", "8:30", "Morning", "<none>")
                d.OK_Button.PerformClick()
            End Sub)
        Assert.Equal(DialogResult.OK, res)
        Dim wlp As WebLoaderProject2 = WebLoaderProject2.DeSerialize(CStr(FindRow(Open().DataTableScheduleInfo2, "Week")(2)))
        Assert.Equal("Morning", wlp.default_pl)
        Dim s As WLPSchedule2 = Assert.Single(wlp.schedules)
        Assert.Equal(New DateTime(2030, 5, 6, 7, 15, 0), s.start_time)
        Assert.True(s.daily_enabled)
        Assert.Equal({"Morning", "<default>"}, s.monday_items.Select(Function(i) i.playlist_name))
        Assert.Equal({"08:30", "18:00"}, s.monday_items.Select(Function(i) i.start_time.ToString("HH:mm")))
        Assert.Empty(s.sunday_items)

        ' Edit: the evening item moves to Tuesday, the description changes.
        res = Drive(Function() New DialogScheduleEditor2(mDM, FindRow(mDM.DataTableScheduleInfo2, "Week")).ShowDialog(),
            Sub(f)
                Dim d As DialogScheduleEditor2 = f
                Assert.Equal(2, d.dgvDaily.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow))
                d.tbDescription.Text = "workdays"
                d.dgvDaily.Rows(1).Cells(0).Value = "Tuesday"
                d.OK_Button.PerformClick()
            End Sub)
        Assert.Equal(DialogResult.OK, res)
        Dim row As DataRow = FindRow(Open().DataTableScheduleInfo2, "Week")
        Assert.Equal("workdays", row(1))
        s = WebLoaderProject2.DeSerialize(CStr(row(2))).schedules(0)
        Assert.Equal({"Morning"}, s.monday_items.Select(Function(i) i.playlist_name))
        Assert.Equal({"<default>"}, s.tuesday_items.Select(Function(i) i.playlist_name))

        res = Drive(Function() DialogScheduleEditor2.ShowMakeCopy(mDM, FindRow(mDM.DataTableScheduleInfo2, "Week")),
                    Sub(f) CType(f, DialogScheduleEditor2).OK_Button.PerformClick())
        Assert.Equal(DialogResult.OK, res)
        Dim dm2 As DataManagerQS = Open()
        Assert.Equal(CStr(FindRow(dm2.DataTableScheduleInfo2, "Week")(2)), CStr(FindRow(dm2.DataTableScheduleInfo2, "Copy of Week")(2)))

        Assert.True(DeleteThroughGrid(Function(g) New DGVSchedules2(g, mDM.DataTableScheduleInfo2), "Week",
                                      Function(g, rows) New DialogScheduleEditor2(mDM).DeleteSchedRows(g, rows)))
        Assert.Null(FindRow(Open().DataTableScheduleInfo2, "Week"))
        Assert.NotNull(FindRow(Open().DataTableScheduleInfo2, "Copy of Week"))
    End Sub

    <Fact>
    Public Sub Editor_RefusesAnEmptyAndATakenName_AndStaysOpen()
        mDM.DataTableWebsiteInfo.Table.Rows.Add("Menu", "old", "http://127.0.0.1/")
        Dim err As String = ""
        Assert.True(mDM.DataTableWebsiteInfo.ApplyChangesToDB(err), err)
        Dim editor As DialogWebsiteEditor = Nothing
        Dim stillOpen As New List(Of Boolean)
        Dim res As DialogResult = Drive(Function() New DialogWebsiteEditor(mDM).ShowDialog(),
            Sub(f)
                editor = f
                editor.tbName.Text = "  "
                editor.OK_Button.PerformClick()
            End Sub,
            Sub(box)
                box.DialogResult = DialogResult.OK
                editor.BeginInvoke(Sub()
                                       stillOpen.Add(editor.Visible)
                                       editor.tbName.Text = "menu"
                                       editor.tbAddress.Text = "http://127.0.0.1/new"
                                       editor.OK_Button.PerformClick()
                                   End Sub)
            End Sub,
            Sub(box)
                box.DialogResult = DialogResult.OK
                editor.BeginInvoke(Sub()
                                       stillOpen.Add(editor.Visible)
                                       editor.Cancel_Button.PerformClick()
                                   End Sub)
            End Sub)
        Assert.Equal(DialogResult.Cancel, res)
        Assert.Equal({True, True}, stillOpen)
        Dim rows As DataRowCollection = Open().DataTableWebsiteInfo.Table.Rows
        Assert.Equal(1, rows.Count)
        Assert.Equal(New Object() {"Menu", "old", "http://127.0.0.1/"}, rows(0).ItemArray)
    End Sub

    <Fact>
    Public Sub ConvertOldSchedulesToSchedules2_KeepsAnOldScheduleItCouldNotConvert()
        Dim old As New WebLoaderProject With {.default_pl = "pl"}
        For Each name As String In {"Taken", "Free"}
            mDM.DataTableScheduleInfo.Table.Rows.Add(name, "old " & name, old.Serialize())
        Next
        mDM.DataTableScheduleInfo2.Table.Rows.Add("Taken", "already there", New WebLoaderProject2().Serialize())
        Dim err As String = ""
        Assert.True(mDM.DataTableScheduleInfo.ApplyChangesToDB(err), err)
        Assert.True(mDM.DataTableScheduleInfo2.ApplyChangesToDB(err), err)
        ' Only the data manager of the main window takes part in the conversion at start.
        Dim m As Main = Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(Main))
        GC.SuppressFinalize(m)
        Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        GetType(Main).GetField("mDataManager", flags).SetValue(m, mDM)
        GetType(Main).GetMethod("ConvertOldSchedulesToSchedules2", flags).Invoke(m, Nothing)

        Dim dm2 As DataManagerQS = Open()
        Assert.Equal("already there", FindRow(dm2.DataTableScheduleInfo2, "Taken")(1))
        Assert.NotNull(FindRow(dm2.DataTableScheduleInfo, "Taken"))
        Assert.Equal("old Free", FindRow(dm2.DataTableScheduleInfo2, "Free")(1))
        Assert.Equal("pl", WebLoaderProject2.DeSerialize(CStr(FindRow(dm2.DataTableScheduleInfo2, "Free")(2))).default_pl)
        Assert.Null(FindRow(dm2.DataTableScheduleInfo, "Free"))
    End Sub

    ''' <summary>Drops data onto the list at the screen point of a tile, as a mouse drop would.</summary>
    Private Shared Sub DropOn(ByVal list As ucMediaList, ByVal source As ucMediaList, ByVal items As List(Of ucMediaItem), ByVal pt As Point)
        Dim dd As New ucMediaList.DragDropData With {.sourceFLP = source.flp, .items = items}
        Dim e As New DragEventArgs(New DataObject(dd), 0, pt.X, pt.Y, DragDropEffects.All, DragDropEffects.Copy)
        GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(list.flp, {e})
    End Sub

    <Fact>
    Public Sub MediaList_DropsInsertAtTheTile_CopyFromASourceList_MoveWithin_RemoveOnTheSource()
        Using f As New Form With {.Width = 800, .Height = 600}
            Dim source As New ucMediaList With {.CopyOnly = True, .Left = 0}
            Dim pl As New ucMediaList With {.Left = 350}
            f.Controls.AddRange({source, pl})
            For Each n As String In {"A", "B"}
                Dim t As New ucMediaItem
                t.SetMediaItemData(n, "", "", Nothing, n)
                source.AddItem(t)
            Next
            For Each n As String In {"C", "D"}
                Dim t As New ucMediaItem
                t.SetMediaItemData(n, "", "", Nothing, n)
                pl.AddItem(t)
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
    End Sub

    ''' <summary>
    ''' While action runs, the dialogs that read the main window's data manager (the pickers and
    ''' the schedule publish) see the test database.
    ''' </summary>
    Private Sub WithMainDataManager(ByVal action As Action)
        Dim fld As Reflection.FieldInfo = GetType(Main).GetField("mDataManager", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Dim m As Main = CalviTo.My.MyProject.Forms.Main
        Dim saved As Object = fld.GetValue(m)
        fld.SetValue(m, mDM)
        Try
            action()
        Finally
            fld.SetValue(m, saved)
        End Try
    End Sub

    <Fact>
    Public Sub SchedulePublish_WritesTheScheduleAndCopiesItsMedia()
        Dim img As String = Path.Combine(mDir, "a.png")
        Using b As New Bitmap(40, 30)
            b.Save(img, Imaging.ImageFormat.Png)
        End Using
        mDM.DataTableImages.Table.Rows.Add("a.png", img)
        Dim plo As New PlayListObj With {.PlayListName = "Pics"}
        plo.PlayList.Add(New PlaylistItem With {.FileName = "a.png", .Type = PlaylistItem.PlaylistItemType.pliImage, .Duration = 5})
        mDM.DataTablePlaylistInfo.Table.Rows.Add("Pics", "", plo.Serialize())
        Dim wlp As New WebLoaderProject2 With {.default_pl = "Pics", .default_layout = "<none>"}
        wlp.schedules.Add(New WLPSchedule2 With {.playlist_name = "<default>", .layout_name = "<none>"})
        mDM.DataTableScheduleInfo2.Table.Rows.Add("Week", "", wlp.Serialize())
        Dim dest As String = Path.Combine(mDir, "out")
        Directory.CreateDirectory(dest)
        Dim ok As Boolean = False
        Dim messages As String = ""
        WithMainDataManager(Sub()
                                Drive(Function() New DialogSchedulePublish().RunDialog("Week"),
                                      Sub(f)
                                          Dim d As DialogSchedulePublish = f
                                          ok = d.PublishTo(dest)
                                          messages = d.tbMessages.Text
                                          d.Close()
                                      End Sub)
                            End Sub)
        Assert.True(ok, messages)
        Assert.Contains("Publish complete", messages)
        Assert.Equal("StartUpItem,Schedule,SchedulerContent.xml" & vbLf, File.ReadAllText(Path.Combine(dest, "Config", "startup.txt")))
        Assert.Contains("a.png", File.ReadAllText(Path.Combine(dest, "Config", "SchedulerContent.xml")))
        Assert.Equal(File.ReadAllBytes(img), File.ReadAllBytes(Path.Combine(dest, "Image", "a.png")))
    End Sub

    <Fact>
    Public Sub Pickers_ListTheRowsWithPreviews_AndHandBackTheNamePicked()
        mDM.DataTablePlaylistInfo.Table.Rows.Add("Lobby", "first")
        mDM.DataTablePlaylistInfo.Table.Rows.Add("Hall", "")
        Dim picked As String = ""
        Dim shown As New List(Of String)
        Dim res As DialogResult
        WithMainDataManager(Sub()
                                res = Drive(Function() DialogPickLayout.ShowPlaylistPicker("Lobby - first", picked),
                                            Sub(f)
                                                Dim d As DialogPickLayout = f
                                                shown.AddRange(d.lvItems.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & If(i.Selected, "*", "")))
                                                d.OK_Button.PerformClick()
                                            End Sub)
                            End Sub)
        Assert.Equal(DialogResult.OK, res)
        Assert.Equal("Lobby", picked)
        Assert.Equal({"Lobby - first*", "Hall"}, shown)

        Dim list As New List(Of DialogMultiSelect.MediaItem)
        WithMainDataManager(Sub()
                                Drive(Function() DialogMultiSelect.RunDialog(DialogMultiSelect.MediaType.Playlists, list),
                                      Sub(f)
                                          Dim d As DialogMultiSelect = f
                                          d.clbItems.SetItemChecked(d.clbItems.Items.IndexOf("Lobby"), True)
                                          d.OK_Button.PerformClick()
                                      End Sub)
                            End Sub)
        Assert.Equal({"Playlists Lobby"}, list.Select(Function(i) i.type.ToString & " " & i.name))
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

    <Fact>
    Public Sub ScriptToolProgress_ShowsTheTextAFailedJobLeftInItsResult()
        Dim msg As String = Nothing
        Dim res As DialogResult = Drive(Function() DialogScriptToolProgress.RunDialog("job",
            Sub(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
                CType(sender, System.ComponentModel.BackgroundWorker).ReportProgress(50)
                e.Result = "ERROR: " & CStr(e.Argument)
                Throw New Exception("Errors occurred")
            End Sub, "disk full"),
            Sub(f)
                Dim d As DialogScriptToolProgress = f
                Dim tm As New Timer With {.Interval = 50}
                AddHandler tm.Tick, Sub()
                                        If d.btnCancel.Text <> "Close" Then Return
                                        tm.Stop()
                                        msg = d.tbStatus.Text
                                        d.btnCancel.PerformClick()
                                    End Sub
                tm.Start()
            End Sub)
        Assert.Equal(DialogResult.Abort, res)
        Assert.Equal("ERROR: disk full", msg)

        Dim ran As Boolean = False
        Assert.Equal(DialogResult.OK, DialogScriptToolProgress.RunDialog("job", Sub(sender, e) ran = True, Nothing))
        Assert.True(ran)
    End Sub

End Class
