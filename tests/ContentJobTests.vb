Imports System.Drawing
Imports System.IO.Compression
Imports System.Reflection
Imports System.Windows.Forms
Imports CalviTo
Imports CCMServerLib

''' <summary>
''' The content panels of the running program, each opened by its toolbar
''' button, driven through the panel's buttons and the grid's row buttons to Main's actions and the
''' editor dialogs, checked in the program's table and in its database file. Each test makes its
''' content under names of its own and removes what is left of it.
''' </summary>
<Collection("Program")>
Public Class ContentJobTests
    Implements IDisposable

    ''' <summary>
    ''' Each instance gets its own temporary folder under a fresh GUID. The media test writes its
    ''' generated files here, and Dispose deletes the folder recursively once the program's rows are
    ''' gone.
    ''' </summary>
    Private ReadOnly mDir As String = Path.Combine(Path.GetTempPath(), "contentjobs_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Eight hex characters of a fresh GUID are appended to every name a test creates. Its rows
    ''' therefore cannot match rows already in the program's tables, and the cleanup in Dispose
    ''' matches on exactly these names.
    ''' </summary>
    Private ReadOnly mTag As String = Guid.NewGuid().ToString("N").Substring(0, 8)
    ''' <summary>
    ''' The form returned by Program.Start. Every live table is reached through its DataManager, and
    ''' every toolbar button through its fields.
    ''' </summary>
    Private ReadOnly mMain As Main
    ' Rows a test made, removed again at its end: (table, name).
    Private ReadOnly mMade As New List(Of Tuple(Of Func(Of DataManagerQS, CCMDataTable), String))

    ''' <summary>
    ''' xUnit builds one instance per test, so each test gets its own folder, tag and Program.Start
    ''' call.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(mDir)
        mMain = Program.Start()
    End Sub

    ''' <summary>
    ''' Runs after each test, including failed ones. Forms and tables are cleaned inside a single
    ''' Program.Ui call, and the temporary folder is removed last.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Program.Ui(Sub()
                       ' A window a failing step left open is closed first.
                       For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x IsNot mMain AndAlso x.Visible).ToList()
                           f.Close()
                       Next
                       ' Names registered in mMade that never became rows, such as a copy the test
                       ' did not reach, match no row and are passed over.
                       For Each m In mMade
                           ' The selector is applied to the live DataManager, so cleanup acts on
                           ' the program's own table, not on a stored copy.
                           Dim t As CCMDataTable = m.Item1(mMain.DataManager)
                           ' Deleted rows are skipped because their column 0 can no longer be
                           ' read. ToList snapshots the matches because Delete on a newly added
                           ' row removes it from Rows.
                           For Each r As DataRow In t.Table.Rows.Cast(Of DataRow).Where(Function(x) x.RowState <> DataRowState.Deleted AndAlso CStr(x(0)) = m.Item2).ToList()
                               ' With a layout or project its design file goes too.
                               For Each f As String In r.ItemArray.OfType(Of String).Where(Function(v) v.StartsWith(Path.GetDirectoryName(Application.UserAppDataPath)) AndAlso IO.File.Exists(v))
                                   IO.File.Delete(f)
                               Next
                               r.Delete()
                           Next
                           ' Writes the deletions for this entry to the database. The result is
                           ' not checked, so one failed write does not stop cleanup of the
                           ' remaining entries.
                           t.ApplyChangesToDB("")
                       Next
                   End Sub)
        Directory.Delete(mDir, True)
    End Sub

    ''' <summary>
    ''' Selectors are stored instead of tables so the same one can pick the matching table from the
    ''' live DataManager and from Program.Stored(). Row relies on this to compare the two.
    ''' </summary>
    Private Shared ReadOnly Websites As Func(Of DataManagerQS, CCMDataTable) = Function(dm) dm.DataTableWebsiteInfo
    Private Shared ReadOnly Streams As Func(Of DataManagerQS, CCMDataTable) = Function(dm) dm.DataTableChannelInfo
    Private Shared ReadOnly Playlists As Func(Of DataManagerQS, CCMDataTable) = Function(dm) dm.DataTablePlaylistInfo
    Private Shared ReadOnly Layouts As Func(Of DataManagerQS, CCMDataTable) = Function(dm) dm.DataTableTemplateInfo
    Private Shared ReadOnly Schedules As Func(Of DataManagerQS, CCMDataTable) = Function(dm) dm.DataTableScheduleInfo2
    Private Shared ReadOnly Kiosk As Func(Of DataManagerQS, CCMDataTable) = Function(dm) dm.DataTableKioskProjectInfo
    Private Shared ReadOnly Videos As Func(Of DataManagerQS, CCMDataTable) = Function(dm) dm.DataTableMedia
    Private Shared ReadOnly Images As Func(Of DataManagerQS, CCMDataTable) = Function(dm) dm.DataTableImages
    Private Shared ReadOnly Music As Func(Of DataManagerQS, CCMDataTable) = Function(dm) dm.DataTableMusic

    ''' <summary>The names (column 0) of the table's rows.</summary>
    Private Shared Function Names(ByVal t As CCMDataTable) As List(Of String)
        ' Sorting lets ShowPanel compare the table with the grid no matter how the grid orders its
        ' rows. A name present twice stays twice, so duplicates also have to agree.
        Return t.Table.Rows.Cast(Of DataRow).Where(Function(r) r.RowState <> DataRowState.Deleted).Select(Function(r) CStr(r(0))).OrderBy(Function(n) n).ToList()
    End Function

    ''' <summary>
    ''' Clicks the toolbar button and returns the panel it shows, after checking that the panel's
    ''' grid lists the rows of its table.
    ''' </summary>
    Private Function ShowPanel(Of P As UserControl)(ByVal button As ToolStripButton, ByVal table As Func(Of DataManagerQS, CCMDataTable)) As P
        ' Runs entirely on the UI thread, so the panel and grid are read right after the click has
        ' been handled.
        Return Program.Ui(Function()
                              button.PerformClick()
                              ' Single fails unless exactly one panel of type P in MainPanel is
                              ' visible. The click therefore has to show this panel and leave no
                              ' other panel of the same type visible.
                              Dim panel As P = mMain.MainPanel.Controls.OfType(Of P).Single(Function(c) c.Visible)
                              ' Find searches all descendants of the panel; the first control
                              ' named DataGridView1 is taken as the grid.
                              Dim grid As DataGridView = CType(panel.Controls.Find("DataGridView1", True)(0), DataGridView)
                              ' Compares the sorted column-0 values, so the grid must list every
                              ' live row of the table once and nothing else.
                              Assert.Equal(Names(table(mMain.DataManager)), grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)).OrderBy(Function(n) n).ToList())
                              Return panel
                          End Function)
    End Function

    ''' <summary>
    ''' The values of the row named name in the program's table, after checking that the database
    ''' holds the same; Nothing when neither has the row.
    ''' </summary>
    Private Function Row(ByVal table As Func(Of DataManagerQS, CCMDataTable), ByVal name As String) As String()
        ' Takes the first non-deleted row whose column 0 equals name and turns every cell into
        ' text with Convert.ToString. A DBNull cell becomes "", which is why expected rows such as
        ' {name, "", address} hold empty strings.
        Dim values As Func(Of DataManagerQS, String()) =
            Function(dm) table(dm).Table.Rows.Cast(Of DataRow).Where(Function(r) r.RowState <> DataRowState.Deleted AndAlso CStr(r(0)) = name).
                         Select(Function(r) r.ItemArray.Select(Function(v) Convert.ToString(v)).ToArray()).FirstOrDefault()
        ' Reads the row from the live program on the UI thread.
        Dim mine As String() = Program.Ui(Function() values(mMain.DataManager))
        ' Reads the same row through Program.Stored(). Assert.Equal also passes when both arrays
        ' are Nothing, so Nothing is returned only when the program and the store both lack the
        ' row.
        Assert.Equal(mine, values(Program.Stored()))
        Return mine
    End Function

    ''' <summary>Waits until cond holds; fails with the program's unhandled error, if any.</summary>
    Private Shared Sub Until(ByVal cond As Func(Of Boolean))
        ' WaitUntil returns False when cond never holds. The failure message is then the program's
        ' unhandled error if one was recorded, otherwise "timed out".
        Assert.True(Program.WaitUntil(cond), If(Program.UiError?.ToString(), "timed out"))
    End Sub

    ''' <summary>Clicks the button of the panel (Post: it may open a dialog).</summary>
    Private Shared Sub Press(ByVal button As Button)
        ' Post is used instead of Ui so the test can go on to WaitFor or answer a dialog that the
        ' click opens.
        Program.Post(Sub() button.PerformClick())
    End Sub

    ''' <summary>Clicks OK (or Cancel) of the dialog and waits until it has closed.</summary>
    Private Shared Sub Finish(ByVal d As Form, ByVal ok As Button)
        ' Only used where the dialog is expected to close. A dialog that refuses OK stays visible,
        ' and Until then fails; the refusal case in the website test uses Press instead.
        Program.Post(Sub() ok.PerformClick())
        Until(Function() Not d.Visible)
    End Sub

    ''' <summary>Drops the files on the panel's grid, as from a file manager.</summary>
    Private Shared Sub Drop(ByVal panel As UCVideoPanel, ByVal ParamArray files() As String)
        ' Builds a FileDrop data object holding the given paths, with Copy as both allowed and
        ' current effect, at position 0,0 with no keys held.
        Dim e As New DragEventArgs(New DataObject(DataFormats.FileDrop, files), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)
        ' OnDragDrop is protected on Control, so it is fetched by reflection. Invoking it raises
        ' the grid's DragDrop event as a real drop would, without any OLE drag.
        Dim onDrop As MethodInfo = GetType(Control).GetMethod("OnDragDrop", BindingFlags.NonPublic Or BindingFlags.Instance)
        ' Runs synchronously on the UI thread. The tests read the dropped rows immediately
        ' afterwards without waiting.
        Program.Ui(Sub() onDrop.Invoke(panel.DataGridView1, {e}))
    End Sub

    ''' <summary>Ticks the Select box of the media grid's row named name.</summary>
    Private Shared Sub Tick(ByVal panel As UCVideoPanel, ByVal name As String)
        ' Sets the Select cell directly rather than clicking it. Single fails unless exactly one
        ' grid row carries the name.
        Program.Ui(Sub() panel.DataGridView1.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(0).Value) = name).Cells("Select").Value = True)
    End Sub

    ''' <summary>Selects the grid's row named name, as a click on it does.</summary>
    Private Shared Sub SelectRow(ByVal grid As DataGridView, ByVal name As String)
        Program.Ui(Sub()
                       ' Cleared first so the named row is the only selected one for actions that
                       ' read the selection, such as the clear-selected and export buttons.
                       grid.ClearSelection()
                       grid.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(0).Value) = name).Selected = True
                   End Sub)
    End Sub

    ''' <summary>
    ''' Clicks the row's delete button and asserts the confirmation text while answering Yes. It
    ''' then waits for the name to leave the live table and uses Row to check that the database lost
    ''' it as well.
    ''' </summary>
    Private Sub DeleteByRowButton(ByVal grid As DataGridView, ByVal table As Func(Of DataManagerQS, CCMDataTable), ByVal name As String)
        ' ClickCell presses the button cell in the "deletebtn" column of the row whose first cell
        ' is name.
        Program.ClickCell(grid, name, "deletebtn")
        Assert.Equal("Are you sure you want to delete the selected item(s)?", Program.AnswerMessageBox(DialogResult.Yes))
        Until(Function() Not Names(table(mMain.DataManager)).Contains(name))
        Assert.Null(Row(table, name))
    End Sub

    ''' <summary>
    ''' The FFmpeg path is set before any media is added, since durations (column 12) and video
    ''' previews are asserted afterwards.
    ''' </summary>
    <Fact>
    Public Sub Media_AddFilesWithSizePreviewAndDuration_ClearSelected_ClearAll()
        ' The FFmpeg path is set in Setup, as a user does.
        Program.Post(Sub() mMain.ToolStripMenuItem5.PerformClick())
        ' WaitFor returns the Setup dialog once the posted menu click has shown it.
        Dim setup As DialogSetup = Program.WaitFor(Of DialogSetup)()
        Program.Ui(Sub() setup.tbFFmpeg.Text = "/usr/bin/ffmpeg")
        Finish(setup, setup.OK_Button)

        Dim v1 As String = Program.MakeMedia(mDir, "a" & mTag & ".mp4", "-f lavfi -i testsrc=duration=3:size=160x120:rate=10 -pix_fmt yuv420p")
        Dim v2 As String = Program.MakeMedia(mDir, "b" & mTag & ".mp4", "-f lavfi -i testsrc=duration=2:size=160x120:rate=10 -pix_fmt yuv420p")
        Dim img As String = Path.Combine(mDir, "c" & mTag & ".png")
        ' A blank 64x48 PNG. The Using block disposes the bitmap once it is saved.
        Using b As New Bitmap(64, 48)
            b.Save(img, Imaging.ImageFormat.Png)
        End Using
        ' Two seconds of a 440 Hz tone, so the music row's duration is expected to read "2".
        Dim mp3 As String = Program.MakeMedia(mDir, "d" & mTag & ".mp3", "-f lavfi -i sine=frequency=440:duration=2")
        ' Compares by reference with NoPreviewImage, so True means a real preview is held for the
        ' id from column 11.
        Dim hasPreview As Func(Of String, Boolean) = Function(id) Program.Ui(Function() PreviewManager.Instance.GetPreview(id) IsNot PreviewManager.Instance.NoPreviewImage)

        ' Videos: one through Add Files and the file dialog, one dropped on the grid.
        Dim panel As UCVideoPanel = ShowPanel(Of UCVideoPanel)(mMain.ToolStripBtnVideo, Videos)
        Press(panel.btnAddFiles)
        Program.AnswerFileDialog(v1)
        ' The row appears only after the file dialog has returned, so the test waits for it.
        Until(Function() Names(mMain.DataManager.DataTableMedia).Contains(Path.GetFileName(v1)))
        Drop(panel, v2, img)
        Dim r1 As String() = Row(Videos, Path.GetFileName(v1))
        ' Columns 0 and 1 hold the file name and the full path.
        Assert.Equal({Path.GetFileName(v1), v1}, r1.Take(2))
        ' Column 5 holds the byte length as plain text. Column 9 holds the same length formatted
        ' by Utilities.FormatBigNumber.
        Assert.Equal(New FileInfo(v1).Length.ToString(), r1(5))
        Assert.Equal(Utilities.FormatBigNumber(New FileInfo(v1).Length), r1(9))
        Assert.True(hasPreview(r1(11)))
        Assert.Equal("3", r1(12))
        Assert.Equal("2", Row(Videos, Path.GetFileName(v2))(12))
        Assert.Null(Row(Videos, Path.GetFileName(img)))

        ' Clear selected takes the ticked video and its preview; clear all the rest.
        Tick(panel, Path.GetFileName(v1))
        Press(panel.btnClearSelected)
        Program.AnswerMessageBox(DialogResult.Yes)
        Until(Function() Not Names(mMain.DataManager.DataTableMedia).Contains(Path.GetFileName(v1)))
        Assert.Null(Row(Videos, Path.GetFileName(v1)))
        ' r1(11) was captured before the clear, so this checks that the removed video's preview
        ' was dropped as well.
        Assert.False(hasPreview(r1(11)))
        Assert.NotNull(Row(Videos, Path.GetFileName(v2)))
        Press(panel.btnClearAll)
        Program.AnswerMessageBox(DialogResult.Yes)
        ' Waits on the live table's row count; the stored table is checked right after.
        Until(Function() mMain.DataManager.DataTableMedia.Table.Rows.Count = 0)
        Assert.Empty(Names(Program.Stored().DataTableMedia))

        ' Images: a preview of the picture; music: its duration.
        panel = ShowPanel(Of UCVideoPanel)(mMain.ToolStripBtnImages, Images)
        ' The PNG and MP3 are dropped onto the images grid; only the PNG's row is checked.
        Drop(panel, img, mp3)
        Dim ri As String() = Row(Images, Path.GetFileName(img))
        Assert.Equal(New FileInfo(img).Length.ToString(), ri(5))
        Assert.True(hasPreview(ri(11)))
        Tick(panel, Path.GetFileName(img))
        Press(panel.btnClearSelected)
        Program.AnswerMessageBox(DialogResult.Yes)
        Until(Function() Not Names(mMain.DataManager.DataTableImages).Contains(Path.GetFileName(img)))
        Assert.Null(Row(Images, Path.GetFileName(img)))

        panel = ShowPanel(Of UCVideoPanel)(mMain.ToolStripBtnMusic, Music)
        Drop(panel, mp3)
        Dim rm As String() = Row(Music, Path.GetFileName(mp3))
        Assert.Equal(New FileInfo(mp3).Length.ToString(), rm(5))
        ' The music row gets its duration in column 12, like the videos.
        Assert.Equal("2", rm(12))
        Press(panel.btnClearAll)
        Program.AnswerMessageBox(DialogResult.Yes)
        Until(Function() mMain.DataManager.DataTableMusic.Table.Rows.Count = 0)
        Assert.Empty(Names(Program.Stored().DataTableMusic))
    End Sub

    <Fact>
    Public Sub Websites_New_RefusesATakenName_Edit_Delete()
        ' Registered in mMade before the row exists, so Dispose removes it even if the test fails
        ' partway.
        Dim name As String = "Site " & mTag
        mMade.Add(Tuple.Create(Websites, name))
        Dim panel As UCWebsites = ShowPanel(Of UCWebsites)(mMain.ToolStripBtnWebsites, Websites)
        Press(panel.btnNewWebsite)
        Dim d As DialogWebsiteEditor = Program.WaitFor(Of DialogWebsiteEditor)()
        Program.Ui(Sub()
                       d.tbName.Text = name
                       d.tbAddress.Text = "http://127.0.0.1/menu"
                   End Sub)
        Finish(d, d.OK_Button)
        ' The description column reads "" because the new website was given none.
        Assert.Equal({name, "", "http://127.0.0.1/menu"}, Row(Websites, name))

        ' A second website of the same name is refused; the editor stays open until cancelled.
        Press(panel.btnNewWebsite)
        d = Program.WaitFor(Of DialogWebsiteEditor)()
        Program.Ui(Sub()
                       d.tbName.Text = name
                       d.tbAddress.Text = "http://127.0.0.1/other"
                   End Sub)
        ' Press rather than Finish, because the editor has to stay open after refusing the name.
        ' AnswerMessageBox returns the text of the box it closes.
        Press(d.OK_Button)
        Assert.Equal("A website named """ & name & """ already exists.", Program.AnswerMessageBox())
        Assert.True(Program.Ui(Function() d.Visible))
        Finish(d, d.Cancel_Button)
        ' The refused second entry left the first row unchanged, address included.
        Assert.Equal({name, "", "http://127.0.0.1/menu"}, Row(Websites, name))

        Program.ClickCell(panel.DataGridView1, name, "editbtn")
        d = Program.WaitFor(Of DialogWebsiteEditor)()
        Program.Ui(Sub() d.tbDescription.Text = "today's menu")
        Finish(d, d.OK_Button)
        ' Editing changed only the description; the name and address are unchanged.
        Assert.Equal({name, "today's menu", "http://127.0.0.1/menu"}, Row(Websites, name))

        DeleteByRowButton(panel.DataGridView1, Websites, name)
    End Sub

    <Fact>
    Public Sub Streams_New_Edit_ClearSelected()
        Dim name As String = "News " & mTag
        mMade.Add(Tuple.Create(Streams, name))
        Dim panel As UCChannel = ShowPanel(Of UCChannel)(mMain.ToolStripBtnChannels, Streams)
        Press(panel.btnNewChannel)
        Dim d As DialogStreamEditor = Program.WaitFor(Of DialogStreamEditor)()
        Program.Ui(Sub()
                       d.tbName.Text = name
                       ' The stream row's columns are name, type, an empty third column and the
                       ' data text.
                       d.cbType.SelectedItem = "stream"
                       d.tbData.Text = "udp://127.0.0.1:5000"
                   End Sub)
        Finish(d, d.OK_Button)
        Assert.Equal({name, "stream", "", "udp://127.0.0.1:5000"}, Row(Streams, name))

        Program.ClickCell(panel.DataGridView1, name, "editbtn")
        d = Program.WaitFor(Of DialogStreamEditor)()
        Program.Ui(Sub()
                       ' Switching type and data on edit replaces both values in the same row,
                       ' keyed by name.
                       d.cbType.SelectedItem = "tuner"
                       d.tbData.Text = "12"
                   End Sub)
        Finish(d, d.OK_Button)
        Assert.Equal({name, "tuner", "", "12"}, Row(Streams, name))

        ' The stream panel's clear-selected works from the grid's selected rows, not from a tick
        ' box as on the media panel.
        SelectRow(panel.DataGridView1, name)
        Press(panel.btnClearSelected)
        Program.AnswerMessageBox(DialogResult.Yes)
        Until(Function() Not Names(mMain.DataManager.DataTableChannelInfo).Contains(name))
        Assert.Null(Row(Streams, name))
    End Sub

    <Fact>
    Public Sub Playlists_New_Edit_Copy_Delete()
        Dim site As String = "PL site " & mTag
        Dim name As String = "Lobby " & mTag
        mMade.Add(Tuple.Create(Websites, site))
        mMade.Add(Tuple.Create(Playlists, name))
        ' The copy is made by the copy button and not deleted by the test, so its name is
        ' registered for cleanup too.
        mMade.Add(Tuple.Create(Playlists, "Copy of " & name))
        Program.Ui(Sub()
                       ' The website is written directly to the table and database, without the
                       ' UI, so the playlist editor can offer it as a source.
                       mMain.DataManager.DataTableWebsiteInfo.Table.Rows.Add(site, "", "http://127.0.0.1/pl")
                       Assert.True(mMain.DataManager.DataTableWebsiteInfo.ApplyChangesToDB(""))
                   End Sub)
        ' Deserializes column 2 of the named playlist and joins each item as FileName=channelData,
        ' comma-separated. For this test that gives the site name, "=", and its address.
        Dim items As Func(Of String, String) = Function(n) String.Join(",", PlayListObj.DeSerialize(Row(Playlists, n)(2)).PlayList.Select(Function(i) i.FileName & "=" & i.channelData))

        Dim panel As UCPlaylistPanel = ShowPanel(Of UCPlaylistPanel)(mMain.ToolStripBtnPlaylists, Playlists)
        Press(panel.btnNewPlaylist)
        Dim d As DialogPlayListEditor2 = Program.WaitFor(Of DialogPlayListEditor2)()
        Program.Ui(Sub()
                       d.tbName.Text = name
                       d.tbDescription.Text = "first"
                       ' After this source index is chosen, mlSource must hold exactly one item
                       ' whose PlaylistItem tag has the site as FileName, or Single fails.
                       d.cbSource.SelectedIndex = 4
                       d.mlSource.SelectOne(d.mlSource.Items.Cast(Of ucMediaItem).Single(Function(t) CType(t.Tag, PlaylistItem).FileName = site))
                       ' Adds the selected source item to the playlist being edited.
                       d.btnAdd.PerformClick()
                   End Sub)
        Finish(d, d.OK_Button)
        Assert.Equal("first", Row(Playlists, name)(1))
        Assert.Equal(site & "=http://127.0.0.1/pl", items(name))

        Program.ClickCell(panel.DataGridView1, name, "editbtn")
        d = Program.WaitFor(Of DialogPlayListEditor2)()
        Program.Ui(Sub() d.tbDescription.Text = "second")
        Finish(d, d.OK_Button)
        Assert.Equal("second", Row(Playlists, name)(1))

        Program.ClickCell(panel.DataGridView1, name, "copybtn")
        d = Program.WaitFor(Of DialogPlayListEditor2)()
        ' The copy button opens the editor with the name already prefilled as "Copy of " plus the
        ' original name.
        Assert.Equal("Copy of " & name, Program.Ui(Function() d.tbName.Text))
        Finish(d, d.OK_Button)
        Assert.Equal("second", Row(Playlists, "Copy of " & name)(1))
        ' The copy carries the same items as the original as well as its description.
        Assert.Equal(items(name), items("Copy of " & name))

        DeleteByRowButton(panel.DataGridView1, Playlists, name)
        ' Deleting the original leaves the copy in place.
        Assert.NotNull(Row(Playlists, "Copy of " & name))
    End Sub

    <Fact>
    Public Sub Layouts_New_Edit_Copy_ExportToAZip_Delete()
        ' Names taken before the click, so the generated layout name can be found by set
        ' difference.
        Dim before As List(Of String) = Program.Ui(Function() Names(mMain.DataManager.DataTableTemplateInfo))
        Dim panel As UCTemplatePanel = ShowPanel(Of UCTemplatePanel)(mMain.ToolStripBtnTemplates, Layouts)
        ' New: the designer (its stand-in saves at once) gives the lowest free "Layout N".
        Program.Ui(Sub() panel.btnNewLayout.PerformClick())
        ' Except(before).Single() fails unless the click added exactly one layout.
        Dim name As String = Program.Ui(Function() Names(mMain.DataManager.DataTableTemplateInfo)).Except(before).Single()
        mMade.Add(Tuple.Create(Layouts, name))
        ' Layout copies use the prefix "Copy 1 of ", unlike the "Copy of " of playlists and
        ' schedules.
        mMade.Add(Tuple.Create(Layouts, "Copy 1 of " & name))
        Assert.Matches("^Layout \d+$", name)
        ' Column 3 holds the path of the layout's design file.
        Dim file As String = Row(Layouts, name)(3)
        Assert.True(IO.File.Exists(file))

        ' Edit saves the design to a new file and drops the old one.
        Program.ClickCell(panel.DataGridView1, name, "editbtn")
        ' Rows.Find looks the row up by its key, the name. Editing is taken as done once column 3
        ' holds a path other than the original one.
        Until(Function() CStr(mMain.DataManager.DataTableTemplateInfo.Table.Rows.Find(name)(3)) <> file)
        Dim edited As String = Row(Layouts, name)(3)
        Assert.True(IO.File.Exists(edited))
        Assert.False(IO.File.Exists(file))

        Program.ClickCell(panel.DataGridView1, name, "copybtn")
        Until(Function() Names(mMain.DataManager.DataTableTemplateInfo).Contains("Copy 1 of " & name))
        Dim copy As String = Row(Layouts, "Copy 1 of " & name)(3)
        Assert.NotEqual(edited, copy)
        ' Each file is compared with its own name removed. The copy must equal the edited design
        ' apart from the embedded name.
        Assert.Equal(IO.File.ReadAllText(edited).Replace(name, ""), IO.File.ReadAllText(copy).Replace("Copy 1 of " & name, ""))

        ' Export: the dialog offers the layout selected in the grid and writes the zip chosen.
        Dim zip As String = Path.Combine(mDir, "export.zip")
        SelectRow(panel.DataGridView1, name)
        Press(panel.btnExportLayout)
        Dim x As DialogExportLayout = Program.WaitFor(Of DialogExportLayout)()
        Assert.Equal(name, Program.Ui(Function() x.cboxLayout.Text))
        Press(x.btnExport)
        Program.AnswerFileDialog(zip)
        ' Waits up to 60 seconds for the success box, giving the export time to write the zip.
        Assert.Equal("Export Succeeded!", Program.AnswerMessageBox(seconds:=60))
        Using z As ZipArchive = ZipFile.OpenRead(zip)
            ' The written zip must open as an archive and hold at least one entry.
            Assert.NotEmpty(z.Entries)
        End Using

        DeleteByRowButton(panel.DataGridView1, Layouts, name)
        ' Deleting the layout also removes its current design file, while the copy's row remains.
        Assert.False(IO.File.Exists(edited))
        Assert.NotNull(Row(Layouts, "Copy 1 of " & name))
    End Sub

    <Fact>
    Public Sub Schedules_New_Edit_Copy_Delete()
        Dim name As String = "Week " & mTag
        mMade.Add(Tuple.Create(Schedules, name))
        mMade.Add(Tuple.Create(Schedules, "Copy of " & name))
        Dim panel As UCSchedulePanel2 = ShowPanel(Of UCSchedulePanel2)(mMain.ToolStripBtnSchedules2, Schedules)
        Press(panel.btnNewSchedule)
        Dim d As DialogScheduleEditor2 = Program.WaitFor(Of DialogScheduleEditor2)()
        Program.Ui(Sub()
                       d.tbName.Text = name
                       d.tbDescription.Text = "weekdays"
                       ' Adds one schedule entry, then sets the start of that entry through
                       ' UcScheduleDates1.
                       d.btnAddSchedule.PerformClick()
                       d.UcScheduleDates1.Value = New DateTime(2030, 5, 6, 7, 15, 0)
                   End Sub)
        Finish(d, d.OK_Button)
        Dim r As String() = Row(Schedules, name)
        Assert.Equal("weekdays", r(1))
        ' Column 2 holds the serialized project; it must contain exactly one schedule, starting at
        ' the value set above.
        Assert.Equal(New DateTime(2030, 5, 6, 7, 15, 0), WebLoaderProject2.DeSerialize(r(2)).schedules.Single().start_time)

        Program.ClickCell(panel.DataGridView1, name, "editbtn")
        d = Program.WaitFor(Of DialogScheduleEditor2)()
        Program.Ui(Sub() d.tbDescription.Text = "every day")
        Finish(d, d.OK_Button)
        ' Editing only the description leaves the serialized column 2 identical, character for
        ' character.
        Assert.Equal({name, "every day", r(2)}, Row(Schedules, name))

        Program.ClickCell(panel.DataGridView1, name, "copybtn")
        d = Program.WaitFor(Of DialogScheduleEditor2)()
        ' The copy is saved with the editor's prefilled values and no changes.
        Finish(d, d.OK_Button)
        Assert.Equal({"Copy of " & name, "every day", r(2)}, Row(Schedules, "Copy of " & name))

        DeleteByRowButton(panel.DataGridView1, Schedules, name)
        Assert.NotNull(Row(Schedules, "Copy of " & name))
    End Sub

    ''' <summary>Enters the maintenance password (Ctrl+Alt+M).</summary>
    <Fact>
    Public Sub KioskProjects_AfterThePassword_New_Edit_Copy_Delete()
        ' The kiosk toolbar button becomes available only after the maintenance code is entered,
        ' so the test waits for it.
        Program.EnterMaintenanceCode("interact25")
        Until(Function() mMain.ToolStripBtnKioskProjects.Available)
        Try
            Dim before As List(Of String) = Program.Ui(Function() Names(mMain.DataManager.DataTableKioskProjectInfo))
            Dim panel As UCKioskProjects = ShowPanel(Of UCKioskProjects)(mMain.ToolStripBtnKioskProjects, Kiosk)
            Program.Ui(Sub() panel.btnNewProject.PerformClick())
            Dim name As String = Program.Ui(Function() Names(mMain.DataManager.DataTableKioskProjectInfo)).Except(before).Single()
            mMade.Add(Tuple.Create(Kiosk, name))
            mMade.Add(Tuple.Create(Kiosk, "Copy 1 of " & name))
            Assert.Matches("^Kiosk Project \d+$", name)
            ' For kiosk projects the project file path is in column 2, not column 3 as for
            ' layouts.
            Dim file As String = Row(Kiosk, name)(2)
            Assert.True(IO.File.Exists(file))

            Program.ClickCell(panel.DataGridView1, name, "editbtn")
            Until(Function() CStr(mMain.DataManager.DataTableKioskProjectInfo.Table.Rows.Find(name)(2)) <> file)
            Dim edited As String = Row(Kiosk, name)(2)
            Assert.True(IO.File.Exists(edited))
            Assert.False(IO.File.Exists(file))

            Program.ClickCell(panel.DataGridView1, name, "copybtn")
            Until(Function() Names(mMain.DataManager.DataTableKioskProjectInfo).Contains("Copy 1 of " & name))
            Dim copy As String = Row(Kiosk, "Copy 1 of " & name)(2)
            ' Unlike a layout copy, a kiosk copy's file must match the original's content exactly.
            Assert.Equal(IO.File.ReadAllText(edited), IO.File.ReadAllText(copy))

            DeleteByRowButton(panel.DataGridView1, Kiosk, name)
            Assert.False(IO.File.Exists(edited))
            ' Deleting the original removes only its own file; the copy's file stays.
            Assert.True(IO.File.Exists(copy))
        Finally
            Program.EnterMaintenanceCode("interact26")
        End Try
        Until(Function() Not mMain.ToolStripBtnKioskProjects.Available)
    End Sub

End Class
