Imports System.Reflection
Imports System.Windows.Forms
Imports CalviTo
Imports StubPlayer

''' <summary>
''' Loading, publishing and the player tools, each through the running program
''' as a user drives it (the player screen's buttons, Main's menus, the dialogs they open) to the
''' stand-in player Lobby or into a folder. Each test makes its own content under names of its own
''' and removes it again.
''' </summary>
<Collection("Program")>
Public Class PublishJobTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh folder for each test, because xUnit builds a new instance of the class for every
    ''' test; it holds the media files and publish destinations, and Dispose deletes it with
    ''' everything in it.
    ''' </summary>
    Private ReadOnly mDir As String = Path.Combine(Path.GetTempPath(), "publishjobs_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly mTag As String = Guid.NewGuid().ToString("N").Substring(0, 8)
    Private ReadOnly mMain As Main
    Private ReadOnly mLobby As StandInPlayer
    Private ReadOnly mScreen As UCPlayerMain
    ''' <summary>
    ''' Each row this test added, as its table and the key in its first column. Entries are inserted
    ''' at index 0, so Dispose deletes them newest first, in the reverse of the order they were
    ''' added.
    ''' </summary>
    Private ReadOnly mRows As New List(Of Tuple(Of CCMServerLib.CCMDataTable, String))
    ''' <summary>
    ''' Names without folders, set only by MakePlaylist; they stay Nothing in tests that never call
    ''' it.
    ''' </summary>
    Private mVideo, mImage, mPlaylist As String

    Public Sub New()
        Directory.CreateDirectory(mDir)
        mLobby = Program.Players()(0)
        ' Start returns the running program if there is one, after closing dialogs an earlier test
        ' left open; otherwise it launches the program and answers the start-up search.
        mMain = Program.Start()
        ' The player screen is held only in a non-public field of Main, so it is read through
        ' reflection.
        mScreen = CType(GetType(Main).GetField("m_UCPlayerMain", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(mMain), UCPlayerMain)
        Program.Ui(Sub()
                       ' SKIP_IF_EXISTING lets every test's constructor run this again without
                       ' adding Lobby twice. Selecting its tree node makes Lobby the player that
                       ' the screen's buttons and the File Uploader act on.
                       PlayerDataObj.Instance().AddPlayer(mLobby.Serial, mLobby.IP, mLobby.Name, PlayerDataObj.AddPlayerOpt.SKIP_IF_EXISTING, "")
                       mMain.PopulateTreeView()
                       mMain.SelectTreeNode(mLobby.Serial)
                   End Sub)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closes any dialog a failed assertion left open before the cleanup below runs on the UI
        ' thread.
        Program.CloseDialogs()
        Program.Ui(Sub()
                       ' Rows.Find looks the key up by the table's primary key. A row that is
                       ' missing, for example a button set whose save never happened, is skipped.
                       For Each r In mRows
                           Dim row As DataRow = r.Item1.Table.Rows.Find(r.Item2)
                           If row IsNot Nothing Then row.Delete()
                           ' The result is not checked here, so cleanup goes on through every
                           ' recorded row even if one commit fails.
                           r.Item1.ApplyChangesToDB("")
                       Next
                   End Sub)
        Directory.Delete(mDir, True)
    End Sub

    ''' <summary>
    ''' A one-second video made with ffmpeg and an image in the media tables, and a playlist of
    ''' both (the image for 5 s), picked in the player screen's playlist list.
    ''' </summary>
    Private Sub MakePlaylist()
        ' For example, tag 0f3c9a21 gives pj0f3c9a21.mp4, pj0f3c9a21.png and the playlist name
        ' pj0f3c9a21.
        mVideo = "pj" & mTag & ".mp4" : mImage = "pj" & mTag & ".png" : mPlaylist = "pj" & mTag
        Dim video As String = Path.Combine(mDir, mVideo), image As String = Path.Combine(mDir, mImage)
        ' ffmpeg's lavfi source makes one second of solid blue at 64x36 in yuv420p. -y overwrites
        ' the file, and -v error keeps the output short because nothing reads it.
        Using p As Process = Process.Start(New ProcessStartInfo("/usr/bin/ffmpeg", "-v error -f lavfi -i color=c=blue:s=64x36:d=1 -pix_fmt yuv420p -y " & video) With {.UseShellExecute = False})
            p.WaitForExit()
        End Using
        ' A blank 40x30 bitmap is enough, because the tests only check that the file arrives where
        ' it is sent.
        Using b As New Drawing.Bitmap(40, 30)
            b.Save(image, Drawing.Imaging.ImageFormat.Png)
        End Using
        Dim plo As New PlayListObj With {.PlayListName = mPlaylist}
        plo.PlayList.Add(New PlaylistItem With {.FileName = mVideo, .Type = PlaylistItem.PlaylistItemType.pliVideo})
        plo.PlayList.Add(New PlaylistItem With {.FileName = mImage, .Type = PlaylistItem.PlaylistItemType.pliImage, .Duration = 5})
        ' The data manager and its tables belong to the UI thread, so even reading the reference
        ' goes through Program.Ui.
        Dim dm As DataManagerQS = Program.Ui(Function() mMain.DataManager)
        ' The values follow each table's column order, and the first one is the key that Dispose
        ' later looks up.
        AddRow(dm.DataTableMedia, mVideo, video)
        AddRow(dm.DataTableImages, mImage, image)
        ' The playlist row stores the playlist itself as the text from plo.Serialize().
        AddRow(dm.DataTablePlaylistInfo, mPlaylist, "", plo.Serialize())
        Program.Ui(Sub()
                       ' Refreshes cboxPlaylist from the table, so the new name is among its
                       ' items; setting SelectedItem to a value not in the list would select
                       ' nothing.
                       mScreen.PlaylistInfoTableChanged()
                       mScreen.cboxPlaylist.SelectedItem = mPlaylist
                   End Sub)
    End Sub

    ''' <summary>Adds a row through the program's table and commits it; Dispose deletes it.</summary>
    Private Sub AddRow(ByVal t As CCMServerLib.CCMDataTable, ByVal ParamArray values As Object())
        ' Recorded before the row is added, so Dispose still tries to remove it if the commit
        ' below fails.
        mRows.Insert(0, Tuple.Create(t, CStr(values(0))))
        Program.Ui(Sub()
                       ' The ParamArray is passed on as one Object array, which
                       ' DataRowCollection.Add maps to columns by position.
                       t.Table.Rows.Add(values)
                       Dim err As String = ""
                       Assert.True(t.ApplyChangesToDB(err), err)
                   End Sub)
    End Sub

    ''' <summary>A new layout from the designer stand-in (Layouts, New), picked in the player screen.</summary>
    Private Function MakeLayout() As String
        Dim t As DTTemplateInfo = Program.Ui(Function() mMain.DataManager.DataTableTemplateInfo)
        ' Snapshot of the layout names, used to find the one that NewLayout adds.
        Dim before As List(Of String) = Program.Ui(Function() t.Table.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToList())
        Program.Ui(Sub() LayoutDesignerManager.Instance.NewLayout())
        ' Single throws unless exactly one name is new, so a NewLayout that adds nothing or
        ' several rows fails here.
        Dim name As String = Program.Ui(Function() t.Table.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).Single(Function(n) Not before.Contains(n)))
        mRows.Insert(0, Tuple.Create(CType(t, CCMServerLib.CCMDataTable), name))
        Program.Ui(Sub()
                       ' A template item shows either the bare name or the name followed by " - "
                       ' and more text, so both are matched. The loop selects the last item that
                       ' matches.
                       For i As Integer = 0 To mScreen.cboxTemplate.Items.Count - 1
                           Dim text As String = mScreen.cboxTemplate.Items(i).ToString()
                           If text = name OrElse text.StartsWith(name & " - ") Then mScreen.cboxTemplate.SelectedIndex = i
                       Next
                   End Sub)
        Return name
    End Function

    ''' <summary>
    ''' Clicks a button of the player screen as the user does: with the screen (Players) and the
    ''' tabs the button is on shown, once it is enabled.
    ''' </summary>
    Private Function Click(ByVal btn As Button) As IAsyncResult
        Program.Ui(Sub()
                       ' Shows the player screen first. The loop then walks up from the button and
                       ' selects each TabPage it sits on inside its TabControl, so nested tabs are
                       ' all brought to the front.
                       mMain.ToolStripBtnPlayers.PerformClick()
                       Dim p As Control = btn
                       While p.Parent IsNot Nothing
                           If TypeOf p Is TabPage Then CType(p.Parent, TabControl).SelectedTab = CType(p, TabPage)
                           p = p.Parent
                       End While
                   End Sub)
        ' Polls Enabled on the UI thread for up to 30 s; the assertion message names the button
        ' that never became usable.
        Assert.True(Program.WaitUntil(Function() btn.Enabled), btn.Name & " stays disabled")
        ' Posted rather than run through Ui, because the click may open a modal dialog. The
        ' returned IAsyncResult is signalled when the click handler returns.
        Return Program.Post(Sub() btn.PerformClick())
    End Function

    ''' <summary>
    ''' Clicks a button that runs a loader job in the status window, waits for the job's end and
    ''' closes the window with OK; returns the window's messages.
    ''' </summary>
    Private Function RunWithStatus(ByVal btn As Button) As String
        Dim done As IAsyncResult = Click(btn)
        Dim status As DialogStatus = Program.WaitFor(Of DialogStatus)()
        ' Waits up to 60 s for the job to end. The failure message is evaluated after WaitUntil
        ' returns, so it shows the messages as they stood when the wait gave up.
        Assert.True(Program.WaitUntil(Function() status.OK_Button.Enabled, 60), Program.Ui(Function() status.tbMessages.Text))
        Dim messages As String = Program.Ui(Function() status.tbMessages.Text)
        Program.Ui(Sub() status.OK_Button.PerformClick())
        ' Waits until the status window is hidden before waiting on the click itself.
        Assert.True(Program.WaitUntil(Function() Not status.Visible))
        ' The status window is shown again by the next job only once this click has returned.
        Assert.True(Program.Returned(done))
        Return messages
    End Function

    ''' <summary>Answers the folder dialog the program opened with folder.</summary>
    Private Shared Sub AnswerFolderDialog(ByVal folder As String)
        ' Program.AnswerCommonDialog runs the lambda on the UI thread with the dialog object, then
        ' closes the dialog with OK.
        Program.AnswerCommonDialog(Sub(d) CType(d, FolderBrowserDialog).SelectedPath = folder)
    End Sub

    ''' <summary>Waits for the program's message (DialogQuickMessage), answers it with OK and returns it.</summary>
    Private Shared Function AnswerMessage() As String
        ' Waits up to 60 s, because the message comes only after the publish work has finished.
        Dim f As DialogQuickMessage = Program.WaitFor(Of DialogQuickMessage)(60)
        Dim text As String = Program.Ui(Function() f.tbMessage.Text)
        Program.Ui(Sub() f.btnOK.PerformClick())
        Assert.True(Program.WaitUntil(Function() Not f.Visible))
        Return text
    End Function

    ''' <summary>The commands the player received since count commands.</summary>
    Private Shared Function Received(ByVal sp As StandInPlayer, ByVal count As Integer) As List(Of String)
        Do
            Try
                Return sp.Log.Skip(count).Where(Function(c) c <> "STATUS").ToList()
            Catch ex As InvalidOperationException
                ' The idle loop's STATUS poll added one meanwhile.
            End Try
        Loop
    End Function

    Private Function PlayerFile(ByVal type As String, ByVal name As String) As String
        ' For example, PlayerFile("video", "pj0f3c9a21.mp4") gives Lobby's
        ' folder\video\pj0f3c9a21.mp4.
        Return Path.Combine(mLobby.Folder, type, name)
    End Function

    ''' <summary>Load/Play a playlist to the player, then with a layout; Stop.</summary>
    <Fact>
    Public Sub LoadPlay_WithAndWithoutLayout_ThenStop()
        MakePlaylist()
        Dim n As Integer = mLobby.Log.Count
        ' Index 0 is the template choice that the first half of this test loads with, before any
        ' layout is made.
        Program.Ui(Sub() mScreen.cboxTemplate.SelectedIndex = 0)
        Dim messages As String = RunWithStatus(mScreen.btnLoadPlayer)
        Assert.True(File.Exists(PlayerFile("video", mVideo)), messages)
        Assert.True(File.Exists(PlayerFile("picture", mImage)), messages)
        Dim play As String = Received(mLobby, n).First(Function(c) c.StartsWith("PLAY_QS_PLAYLIST("))
        ' Substring(17) skips the 17 characters of "PLAY_QS_PLAYLIST(", and TrimEnd drops the
        ' closing parenthesis. So PLAY_QS_PLAYLIST(pj0f3c9a21.pl) gives pj0f3c9a21.pl, which is
        ' read from the player's playlist folder.
        Assert.Contains(mVideo, File.ReadAllText(PlayerFile("playlist", play.Substring(17).TrimEnd(")"c))))

        ' MakeLayout also selects the new layout in cboxTemplate, so the next load carries it.
        Dim layout As String = MakeLayout()
        n = mLobby.Log.Count
        messages = RunWithStatus(mScreen.btnLoadPlayer)
        ' The layout's web-safe name plus "_config.json" is the file the player is told to play
        ' and to start with.
        Dim config As String = LayoutLib.WebsiteUtil.WebSafeName(layout) & "_config.json"
        Assert.True(File.Exists(PlayerFile("html", LayoutLib.WebsiteUtil.WebSafeName(layout) & ".html")), messages)
        Assert.Contains("PLAY_QS_LAYOUT(" & config & ")", Received(mLobby, n))
        Assert.Contains("SET_STARTUP_ITEM(0," & config & ")", Received(mLobby, n))

        n = mLobby.Log.Count
        RunWithStatus(mScreen.btnStop)
        Assert.Contains("STOP_ALL", Received(mLobby, n))
    End Sub

    ''' <summary>The player screen's File Manager lists the player's files and deletes the checked one.</summary>
    <Fact>
    Public Sub FileManager_ListsAndDeletesFilesOnThePlayer()
        Dim keep As String = "keep" & mTag & ".png", gone As String = "gone" & mTag & ".mp4"
        File.WriteAllText(PlayerFile("picture", keep), "image")
        File.WriteAllText(PlayerFile("video", gone), "video")
        Try
            ' The returned IAsyncResult is not awaited, because the file manager stays open;
            ' Dispose's CloseDialogs closes it.
            Click(mScreen.btnPlayerStatus)
            Dim dlg As DialogFileManager = Program.WaitFor(Of DialogFileManager)()
            ' Enabled delete together with the listed file means the listing from the player has
            ' finished.
            Assert.True(Program.WaitUntil(Function() dlg.btnDelete.Enabled AndAlso dlg.lvFiles.Items.Cast(Of ListViewItem).Any(Function(i) i.Text = gone)))
            Assert.Contains(keep, Program.Ui(Function() dlg.lvFiles.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToList()))
            Program.Ui(Sub()
                           ' Only the file meant for deletion is checked; the other must survive
                           ' the delete.
                           For Each item As ListViewItem In dlg.lvFiles.Items
                               item.Checked = (item.Text = gone)
                           Next
                           dlg.btnDelete.PerformClick()
                       End Sub)
            Assert.True(Program.WaitUntil(Function() dlg.btnDelete.Enabled AndAlso Not dlg.lvFiles.Items.Cast(Of ListViewItem).Any(Function(i) i.Text = gone)))
            Assert.False(File.Exists(PlayerFile("video", gone)))
            Assert.True(File.Exists(PlayerFile("picture", keep)))
        Finally
            ' The deleted file is gone already, so only the kept one needs removing.
            File.Delete(PlayerFile("picture", keep))
        End Try
    End Sub

    ''' <summary>
    ''' A schedule whose default playlist is ours: Load/Play Schedule sends it to the player, which
    ''' is told to play it; Publish writes it into a folder.
    ''' </summary>
    Private Function MakeSchedule() As String
        MakePlaylist()
        ' The schedule's single entry uses "<default>", so it plays default_pl, which is this
        ' test's playlist.
        Dim wlp As New WebLoaderProject2 With {.default_pl = mPlaylist, .default_layout = "<none>"}
        wlp.schedules.Add(New WLPSchedule2 With {.playlist_name = "<default>", .layout_name = "<none>"})
        Dim name As String = "pj" & mTag & " schedule"
        AddRow(Program.Ui(Function() mMain.DataManager.DataTableScheduleInfo2), name, "", wlp.Serialize())
        Program.Ui(Sub()
                       mScreen.ScheduleInfoTableChanged()
                       ' ScheduleInfoTableChanged reloads cbSchedules with CBoxItem entries; First
                       ' throws if the new schedule is not among them.
                       mScreen.cbSchedules.SelectedItem = mScreen.cbSchedules.Items.Cast(Of CBoxItem).First(Function(i) i.Name = name)
                   End Sub)
        Return name
    End Function

    ''' <summary>Load a schedule to the player; publish a schedule to a folder.</summary>
    <Fact>
    Public Sub Schedule_LoadsToThePlayer_AndPublishesToAFolder()
        MakeSchedule()
        Dim n As Integer = mLobby.Log.Count
        Dim messages As String = RunWithStatus(mScreen.btnLoadedSchedule)
        Assert.Contains("PLAY_QS_SCHEDULE(SchedulerContent.xml)", Received(mLobby, n))
        ' The schedule file must name the playlist, and the video must have been copied with it.
        Assert.Contains(mPlaylist, File.ReadAllText(PlayerFile("config", "SchedulerContent.xml")))
        Assert.True(File.Exists(PlayerFile("video", mVideo)), messages)

        Dim dest As String = Path.Combine(mDir, "schedule")
        Directory.CreateDirectory(dest)
        Click(mScreen.btnPublish)
        Dim dlg As DialogSchedulePublish = Program.WaitFor(Of DialogSchedulePublish)()
        ' Posted because the click opens a folder dialog modally; AnswerFolderDialog answers it
        ' from this thread.
        Program.Post(Sub() dlg.btnCopyToFlashDrive.PerformClick())
        AnswerFolderDialog(dest)
        ' A re-enabled button together with "Publish complete" marks the end; on failure the
        ' dialog's messages are shown.
        Assert.True(Program.WaitUntil(Function() dlg.btnCopyToFlashDrive.Enabled AndAlso dlg.tbMessages.Text.Contains("Publish complete")), Program.Ui(Function() dlg.tbMessages.Text))
        Program.Ui(Sub() dlg.Close())
        ' Compared exactly, including the casing and the LF ending this publish path writes.
        Assert.Equal("StartUpItem,Schedule,SchedulerContent.xml" & vbLf, File.ReadAllText(Path.Combine(dest, "Config", "startup.txt")))
        Assert.True(File.Exists(Path.Combine(dest, "Video", mVideo)))
        Assert.True(File.Exists(Path.Combine(dest, "Image", mImage)))
    End Sub

    ''' <summary>
    ''' Publish writes the playlist and the layout into an empty folder; publishing into it
    ''' again, without the layout, first warns that it holds files, then adds the start file.
    ''' </summary>
    <Fact>
    Public Sub Publish_PlaylistAndLayoutToAFolder_AsksBeforeWritingIntoFiles()
        MakePlaylist()
        Dim layout As String = MakeLayout()
        Dim dest As String = Path.Combine(mDir, "publish")
        Directory.CreateDirectory(dest)
        ' The click is not awaited, because the publish dialog stays open through both publishes
        ' below.
        Click(mScreen.btnPublishPLandLayout)
        Dim dlg As DialogPublish = Program.WaitFor(Of DialogPublish)()
        Program.Post(Sub() dlg.btnCopyToFlashDrive.PerformClick())
        AnswerFolderDialog(dest)
        Assert.Equal("Publish successful!", AnswerMessage())
        Assert.True(File.Exists(Path.Combine(dest, "Video", mVideo)))
        Assert.True(File.Exists(Path.Combine(dest, "Image", mImage)))
        Assert.Contains(mVideo, File.ReadAllText(Path.Combine(dest, "Playlist", mPlaylist & ".pl")))
        Assert.True(File.Exists(Path.Combine(dest, "Html", LayoutLib.WebsiteUtil.WebSafeName(layout) & ".html")))
        ' The first publish is asserted to write no file into Config.
        Assert.Empty(Directory.GetFiles(Path.Combine(dest, "Config")))

        ' Template index 0 is what the second publish, described as without the layout, is made
        ' with.
        Program.Ui(Sub() dlg.cboxTemplate.SelectedIndex = 0)
        Program.Post(Sub() dlg.btnCopyToFlashDrive.PerformClick())
        AnswerFolderDialog(dest)
        ' The folder now holds the first publish's files. AnswerMessageBox answers the warning
        ' with its default OK, and the publish goes on.
        Assert.Contains("Destination contains files", Program.AnswerMessageBox())
        Assert.Equal("Publish successful!", AnswerMessage())
        Program.Ui(Sub() dlg.Close())
        ' Here the start file reads StartupItem with a CRLF ending, each publish path being
        ' asserted with its own exact text.
        Assert.Equal("StartupItem,Playlist," & mPlaylist & ".pl" & vbCrLf, File.ReadAllText(Path.Combine(dest, "Config", "startup.txt")))
    End Sub

    ''' <summary>A kiosk project (interactivity on) publishes to a folder and loads and plays on the player.</summary>
    <Fact>
    Public Sub KioskProject_PublishesToAFolder_AndPlaysOnThePlayer()
        ' No message box is expected for this code. The Finally always enters the second code,
        ' even when an assertion fails.
        Program.EnterMaintenanceCode("interact25")
        Try
            Dim t As DTKioskProjectInfo = Program.Ui(Function() mMain.DataManager.DataTableKioskProjectInfo)
            Dim before As List(Of String) = Program.Ui(Function() t.Table.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToList())
            ' Finds the kiosk control on the tab headed "Player Kiosk Project".
            Dim kiosk As UCKioskProjectControl = Program.Ui(Function() mScreen.TabControl1.TabPages.Cast(Of TabPage).First(Function(p) p.Text = "Player Kiosk Project").Controls.OfType(Of UCKioskProjectControl).First())
            ' With no project yet, Publish opens on an empty list.
            Assert.Empty(before)
            ' Cleared so the check below sees only errors from opening Publish with no project;
            ' Post stores whatever the click throws in UiError.
            Program.UiError = Nothing
            Click(kiosk.btnPublishKioskProject)
            Dim empty As DialogProjectPublish = Program.WaitFor(Of DialogProjectPublish)()
            Assert.Null(Program.UiError)
            Assert.Equal(0, Program.Ui(Function() empty.cboxProjects.Items.Count))
            Program.Ui(Sub() empty.Close())

            Program.Ui(Sub() LayoutDesignerManager.Instance.NewProject())
            ' Single fails unless NewProject added exactly one row.
            Dim name As String = Program.Ui(Function() t.Table.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).Single(Function(x) Not before.Contains(x)))
            mRows.Insert(0, Tuple.Create(CType(t, CCMServerLib.CCMDataTable), name))
            Program.Ui(Sub()
                           For i As Integer = 0 To kiosk.cbKioskProjects.Items.Count - 1
                               ' Items begin with the project name; the last item that matches
                               ' stays selected.
                               If kiosk.cbKioskProjects.Items(i).ToString().StartsWith(name) Then kiosk.cbKioskProjects.SelectedIndex = i
                           Next
                       End Sub)

            Dim dest As String = Path.Combine(mDir, "kiosk")
            Directory.CreateDirectory(dest)
            Click(kiosk.btnPublishKioskProject)
            Dim dlg As DialogProjectPublish = Program.WaitFor(Of DialogProjectPublish)()
            Program.Post(Sub() dlg.btnPublish.PerformClick())
            AnswerFolderDialog(dest)
            Assert.Equal("Publish successful!", AnswerMessage())
            Program.Ui(Sub() dlg.Close())
            Dim site As String = LayoutLib.WebsiteUtil.WebSafeName(name)
            Assert.True(File.Exists(Path.Combine(dest, "Html", site & "_config.json")))
            ' Besides its config, the published site must hold at least one HTML page named after
            ' it.
            Assert.NotEmpty(Directory.GetFiles(Path.Combine(dest, "Html"), site & "_*.html"))

            Dim n As Integer = mLobby.Log.Count
            Dim messages As String = RunWithStatus(kiosk.btnLoadPlayKioskProject)
            Assert.True(File.Exists(PlayerFile("html", site & "_config.json")), messages)
            Assert.Contains(Received(mLobby, n), Function(c) c.StartsWith("PLAY_QS_LAYOUT(") AndAlso c.Contains(site & "_config.json"))
        Finally
            Program.EnterMaintenanceCode("interact26")
        End Try
    End Sub

    ''' <summary>
    ''' Button Setup: a button set to our playlist is saved, opened again unchanged, written
    ''' to a folder and loaded to the player, which starts it as its kiosk configuration.
    ''' </summary>
    <Fact>
    Public Sub ButtonSetup_SaveOpenWriteToAFolder_AndLoadToThePlayer()
        MakePlaylist()
        Dim name As String = "pj" & mTag & " buttons"
        ' Recorded before the row exists, because the program creates it when saving. If saving
        ' fails, Dispose finds no row and skips it.
        mRows.Insert(0, Tuple.Create(CType(Program.Ui(Function() mMain.DataManager.DataTableButtonConfig), CCMServerLib.CCMDataTable), name))
        Program.Post(Sub() mMain.ButtonSetupToolStripMenuItem.PerformClick())
        Dim setup As Dialog6ButtonCfg2 = Program.WaitFor(Of Dialog6ButtonCfg2)()
        ' A snapshot of every grid row as columns 0, 2 and 3, such as
        ' "True,playlist,pj0f3c9a21|…", used to compare the grid before saving and after opening.
        Dim cells As Func(Of String) = Function() String.Join("|", setup.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join(",", r.Cells(0).Value, r.Cells(2).Value, r.Cells(3).Value)))
        Program.Ui(Sub()
                       Dim row As DataGridViewRow = setup.DataGridView1.Rows(0)
                       row.Cells(0).Value = True
                       row.Cells(2).Value = "playlist"
                       row.Cells(3).Value = mPlaylist
                   End Sub)
        Dim edited As String = Program.Ui(cells)
        ' Save opens a modal name dialog, so the click is posted and then waited on once that
        ' dialog's OK has run.
        Dim saved As IAsyncResult = Program.Post(Sub() setup.btnSave.PerformClick())
        Dim saveDlg As DialogSaveButtonConfig = Program.WaitFor(Of DialogSaveButtonConfig)()
        Program.Ui(Sub()
                       saveDlg.tbName.Text = name
                       saveDlg.OK_Button.PerformClick()
                   End Sub)
        Assert.True(Program.Returned(saved))
        Assert.NotNull(Program.Ui(Function() mMain.DataManager.DataTableButtonConfig.Table.Rows.Find(name)))
        ' Changes the grid, so that only a real reload by Open can bring back the saved snapshot.
        Program.Ui(Sub() setup.DataGridView1.Rows(0).Cells(3).Value = "<not set>")
        Dim opened As IAsyncResult = Program.Post(Sub() setup.btnOpen.PerformClick())
        Dim openDlg As DialogOpenButtonConfig = Program.WaitFor(Of DialogOpenButtonConfig)()
        Program.Ui(Sub()
                       openDlg.lbConfigs.SelectedItem = name
                       openDlg.OK_Button.PerformClick()
                   End Sub)
        Assert.True(Program.Returned(opened))
        Assert.Equal(edited, Program.Ui(cells))

        Dim dest As String = Path.Combine(mDir, "buttons")
        Directory.CreateDirectory(dest)
        Program.Post(Sub() setup.btnUSBFlashDriveLoader.PerformClick())
        Dim usb As DialogButtonUSBLoader = Program.WaitFor(Of DialogButtonUSBLoader)()
        ' Browse opens the folder dialog modally, so it is posted; tbFolder showing dest confirms
        ' the answer was taken.
        Program.Post(Sub() usb.btnBrowse.PerformClick())
        AnswerFolderDialog(dest)
        Assert.True(Program.WaitUntil(Function() usb.tbFolder.Text = dest))
        ' Run through Ui rather than Post, and the messages are read at once, which the test
        ' relies on because Write opens no dialog.
        Program.Ui(Sub() usb.btnWrite.PerformClick())
        Assert.Contains("Button configuration written", Program.Ui(Function() usb.tbMessages.Text))
        Program.Ui(Sub() usb.Close())
        Assert.Contains(mPlaylist & ".pl", File.ReadAllText(Path.Combine(dest, "Config", "kioskcfg.json")))
        Assert.Contains(mVideo, File.ReadAllText(Path.Combine(dest, "Playlist", mPlaylist & ".pl")))
        Assert.True(File.Exists(Path.Combine(dest, "Video", mVideo)))

        Dim n As Integer = mLobby.Log.Count
        Dim messages As String = RunWithStatus(setup.btnSetVideos)
        Program.Ui(Sub() setup.Close())
        ' The player must receive the same kiosk configuration that was written to the folder.
        Assert.Equal(File.ReadAllText(Path.Combine(dest, "Config", "kioskcfg.json")), File.ReadAllText(PlayerFile("config", "kioskcfg.json")))
        Assert.True(File.Exists(PlayerFile("playlist", mPlaylist & ".pl")), messages)
        Assert.Contains("PLAY_QS_KIOSK(kioskcfg.json)", Received(mLobby, n))
        ' The start-up slot here is 5, where a layout load used 0.
        Assert.Contains("SET_STARTUP_ITEM(5,kioskcfg.json)", Received(mLobby, n))
    End Sub

    ''' <summary>
    ''' Tools, File Uploader, shown only once special functions are on, sends a chosen file to
    ''' the active player.
    ''' </summary>
    <Fact>
    Public Sub FileUploader_SendsAFileToThePlayer()
        Dim src As String = Path.Combine(mDir, "up" & mTag & ".txt")
        File.WriteAllText(src, "uploaded")
        ' Available is false until the maintenance code below turns special functions on.
        Assert.False(Program.Ui(Function() mMain.FileUploaderToolStripMenuItem.Available))
        ' With answered True, EnterMaintenanceCode returns the text of the message box the program
        ' shows.
        Assert.Equal("Special Functions Enabled!", Program.EnterMaintenanceCode("dorsatia1", True))
        Try
            Assert.True(Program.Ui(Function() mMain.FileUploaderToolStripMenuItem.Available))
            Program.Post(Sub() mMain.FileUploaderToolStripMenuItem.PerformClick())
            Dim dlg As DialogFileUploader = Program.WaitFor(Of DialogFileUploader)()
            ' The dialog is pre-filled with the active player's address, which is Lobby, selected
            ' in the constructor.
            Assert.Equal(mLobby.IP, Program.Ui(Function() dlg.tbIP.Text))
            Program.Ui(Sub()
                           dlg.lbFiles.Items.Add(src)
                           ' Sent as html, so the file lands in the player's html folder, where
                           ' the end of the test reads it.
                           dlg.cboxType.SelectedItem = XmSendFile.SendFileTypes.html
                           dlg.btnSend.PerformClick()
                       End Sub)
            Assert.True(Program.WaitUntil(Function() dlg.btnSend.Enabled AndAlso dlg.tbMessages.Text.Contains("Upload complete")), Program.Ui(Function() dlg.tbMessages.Text))
            Program.Ui(Sub() dlg.Close())
        Finally
            ' The Finally always enters "off", which also expects a message box, before the file
            ' on the player is checked.
            Program.EnterMaintenanceCode("off", True)
        End Try
        Assert.Equal("uploaded", File.ReadAllText(PlayerFile("html", Path.GetFileName(src))))
        File.Delete(PlayerFile("html", Path.GetFileName(src)))
    End Sub
End Class
