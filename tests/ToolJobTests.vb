Imports System.Drawing
Imports System.Net
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports CalviTo
Imports StubPlayer

''' <summary>
''' The tools through the running program: Main's menu item, the dialog it
''' opens, its controls, and what the stand-in player (Program.Players) and the program keep.
''' </summary>
<Collection("Program")>
Public Class ToolJobTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own folder under the temp path, since the "N" format writes the
    ''' Guid as 32 hex digits with no hyphens; two instances never write into the same place.
    ''' </summary>
    Private ReadOnly mDir As String = Path.Combine(Path.GetTempPath(), "tooljobtests_" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' xUnit builds a new instance of the class for every test, so this constructor and Dispose
    ''' bracket each test: the folder exists before the test body runs and is gone afterwards.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(mDir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The recursive delete removes everything a test wrote here, such as images, shell scripts
        ' and the project tree; it throws if a file in the folder is still held open.
        Directory.Delete(mDir, True)
    End Sub

    ''' <summary>The stand-in players in the program's player list, Lobby (the first) selected alone.</summary>
    Private Shared Function SelectLobby(main As Main) As StandInPlayer
        ' The first entry of Program.Players is the one returned and selected, while the loop
        ' below still adds every player so the tree and the tool dialogs list all of them.
        Dim sp As StandInPlayer = Program.Players()(0)
        Program.Ui(Sub()
                       For Each p As StandInPlayer In Program.Players()
                           ' Every test calls this after Program.Start, so a player may already be
                           ' in the list from an earlier test; SKIP_IF_EXISTING is passed for that
                           ' case.
                           PlayerDataObj.Instance().AddPlayer(p.Serial, p.IP, p.Name, PlayerDataObj.AddPlayerOpt.SKIP_IF_EXISTING, "")
                       Next
                       ' The tree is rebuilt after the additions, so a node for the serial exists
                       ' before SelectTreeNode looks it up by that serial.
                       main.PopulateTreeView()
                       main.SelectTreeNode(sp.Serial)
                   End Sub)
        Return sp
    End Function

    ''' <summary>Presses keys on the main window, as the user does (Main has KeyPreview).</summary>
    Private Shared Sub PressKeys(main As Main, keys As Keys)
        ' OnKeyDown is protected on Control, so it is reached by reflection; invoking it on the
        ' form delivers a Keys value that already combines the letter with the Control and Alt
        ' modifiers.
        Dim onKeyDown As MethodInfo = GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance)
        ' Post is used instead of Ui, as for every click here that opens a dialog, so the test can
        ' go on and find that dialog with WaitFor.
        Program.Post(Sub() onKeyDown.Invoke(main, {New KeyEventArgs(keys)}))
    End Sub

    ''' <summary>Serves body to every request on 127.0.0.1 and records the requested paths.</summary>
    Private Class LocalServer
        Implements IDisposable
        Public ReadOnly Address As String
        ''' <summary>
        ''' Holds the RawUrl of each request in arrival order, which is the path with its query, for
        ''' example "/update.php?v=241&amp;id=…"; the listener thread adds under a lock on this
        ''' list.
        ''' </summary>
        Public ReadOnly Requests As New List(Of String)
        Private ReadOnly mListener As New HttpListener

        Public Sub New(body As String)
            ' Port 0 lets the system pick a free port; the probe is stopped at once so that
            ' HttpListener can bind the same port number.
            Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
            probe.Start()
            Address = "http://127.0.0.1:" & CType(probe.LocalEndpoint, IPEndPoint).Port
            probe.Stop()
            ' HttpListener only accepts prefixes that end with a slash.
            mListener.Prefixes.Add(Address & "/")
            mListener.Start()
            Dim t As New Thread(Sub()
                                    Try
                                        Do
                                            ' GetContext blocks until a request comes in; after
                                            ' Dispose closes the listener it throws, and the empty
                                            ' Catch then ends the loop and the thread.
                                            Dim c As HttpListenerContext = mListener.GetContext()
                                            SyncLock Requests
                                                Requests.Add(c.Request.RawUrl)
                                            End SyncLock
                                            ' Every path gets the same body; an empty body still
                                            ' produces a response with the default status code of
                                            ' 200.
                                            Dim b As Byte() = System.Text.Encoding.UTF8.GetBytes(body)
                                            c.Response.OutputStream.Write(b, 0, b.Length)
                                            ' Closing the response sends it, which lets the client
                                            ' finish and the loop wait for the next request.
                                            c.Response.Close()
                                        Loop
                                    Catch ex As Exception
                                    End Try
                                End Sub)
            ' A background thread cannot keep the process alive while it sits blocked in
            ' GetContext.
            t.IsBackground = True
            t.Start()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Once the listener is closed, nothing answers on its port any more; the no-answer
            ' update test relies on this to obtain an address with no server behind it.
            mListener.Close()
        End Sub
    End Class

    ''' <summary>Tools, Set Player Time Zone: get the player's time and zone, set its zone.</summary>
    <Fact>
    Public Sub SetTimeZone_GetsTimeAndZone_AndSetsTheZone()
        ' Tests in the "Program" collection run one at a time, and each one begins by calling
        ' Program.Start before it touches the main window.
        Dim main As Main = Program.Start()
        Dim sp As StandInPlayer = SelectLobby(main)
        ' The zone is set on the player object before the dialog asks for it, so the Get Time Zone
        ' result can be checked against a known value.
        sp.TimeZoneId = "America/Chicago"
        Program.Post(Sub() main.SetPlayerTimeToolStripMenuItem.PerformClick())
        Dim dlg As DialogSetTimeZone = Program.WaitFor(Of DialogSetTimeZone)()
        Try
            Program.Ui(Sub() dlg.btnGetTime.PerformClick())
            ' Only the date part is compared, because the player's time of day differs from the
            ' clock here by the time the reply takes; a run across midnight can still fail this
            ' check.
            Assert.StartsWith(Date.Now.ToString("yyyy-MM-dd"), Program.Ui(Function() dlg.tbPlayerTime.Text))
            Program.Ui(Sub() dlg.btnGetTimeZone.PerformClick())
            ' The pattern allows any run of spaces between the zone's display name and its id, so
            ' padded text such as "Central   - America/Chicago" also passes.
            Assert.Matches("^Central +- America/Chicago$", Program.Ui(Function() dlg.tbTimeZone.Text))
            Program.Ui(Sub()
                           dlg.rbAll.Checked = True
                           ' Items are matched by the zone id at the end of their text, so the
                           ' display part before it does not need to be known.
                           dlg.cboxTimeZones.SelectedItem = dlg.cboxTimeZones.Items.Cast(Of Object).First(Function(z) z.ToString().EndsWith("Europe/London"))
                           dlg.btnSetTimeZone.PerformClick()
                       End Sub)
            ' Exit being enabled again is taken as the sign that setting the zone has finished;
            ' only then is the player's zone read.
            Assert.True(Program.WaitUntil(Function() dlg.btnExit.Enabled))
            Assert.Equal("Europe/London", sp.TimeZoneId)
        Finally
            ' Closing the dialog in Finally means a failed assertion does not leave it open in
            ' front of the next test in the collection.
            Program.Ui(Sub() dlg.btnExit.PerformClick())
        End Try
    End Sub

    ''' <summary>Tools, Playback Sync: read the ticked player's mode, make it the sync source.</summary>
    <Fact>
    Public Sub PlaybackSync_ReadsTheMode_AndSetsTheSyncSource()
        Dim main As Main = Program.Start()
        Dim sp As StandInPlayer = SelectLobby(main)
        ' With this mode string, the asserts below expect the row to show Sync Client with Offset
        ' Adjust ticked, and neither Sync Source nor No Sync.
        sp.SyncMode = "client,true"
        Program.Post(Sub() main.PlaybackSyncToolStripMenuItem.PerformClick())
        Dim dlg As DialogPlaybackSync = Program.WaitFor(Of DialogPlaybackSync)()
        Try
            ' The row is found through the PlayerObj in its ColPlayer cell, whose MACAddress must
            ' equal the player's serial, so the grid's row order does not matter.
            Dim row As DataGridViewRow = Program.Ui(Function() dlg.DGVPlayers.Rows.Cast(Of DataGridViewRow).First(Function(r) CType(r.Cells("ColPlayer").Value, PlayerObj).MACAddress = sp.Serial))
            ' Every read goes through Ui because the grid belongs to the UI thread.
            Dim ticked = Function(col As String) Program.Ui(Function() CBool(row.Cells(col).Value))
            Program.Ui(Sub()
                           ' The ColSelect tick marks this row as the player Get Configuration
                           ' reads from.
                           row.Cells("ColSelect").Value = True
                           dlg.btnGetConfiguration.PerformClick()
                       End Sub)
            ' The row's ColColorCode reading "good", together with Apply being enabled again, is
            ' what marks the end of the read.
            Assert.True(Program.WaitUntil(Function() CStr(row.Cells("ColColorCode").Value) = "good" AndAlso dlg.btnApply.Enabled))
            Assert.True(ticked("ColSyncClient") AndAlso ticked("ColOffsetAdjust"))
            Assert.False(ticked("ColSyncSource") OrElse ticked("ColNoSync"))

            ' OnCellContentClick is protected on DataGridView; invoking it with a column and row
            ' index runs the grid's click handling for that check box, which setting the cell's
            ' Value directly would not do.
            Dim click As MethodInfo = GetType(DataGridView).GetMethod("OnCellContentClick", BindingFlags.NonPublic Or BindingFlags.Instance)
            Program.Ui(Sub()
                           click.Invoke(dlg.DGVPlayers, {New DataGridViewCellEventArgs(dlg.ColSyncSource.Index, row.Index)})
                           dlg.btnApply.PerformClick()
                       End Sub)
            ' After Apply the player's mode becomes "server,true": the mode turns into the source
            ' mode, and the second part stays true as it was before.
            Assert.True(Program.WaitUntil(Function() sp.SyncMode = "server,true" AndAlso dlg.btnApply.Enabled))
            ' The grid is expected to show Sync Source ticked and Sync Client cleared after the
            ' apply, not only the player object.
            Assert.True(Program.WaitUntil(Function() CBool(row.Cells("ColSyncSource").Value) AndAlso Not CBool(row.Cells("ColSyncClient").Value)))
        Finally
            Program.Ui(Sub() dlg.btnExit.PerformClick())
        End Try
    End Sub

    ''' <summary>
    ''' Playback Sync allows one sync source: ticking Sync Source on a second player keeps it
    ''' there and turns the first one to No Sync.
    ''' </summary>
    <Fact>
    Public Sub PlaybackSync_ASecondSyncSource_TurnsTheFirstToNoSync()
        Dim main As Main = Program.Start()
        ' Only the players' presence in the list is needed here; the returned player is not used.
        SelectLobby(main)
        Program.Post(Sub() main.PlaybackSyncToolStripMenuItem.PerformClick())
        Dim dlg As DialogPlaybackSync = Program.WaitFor(Of DialogPlaybackSync)()
        Try
            Dim click As MethodInfo = GetType(DataGridView).GetMethod("OnCellContentClick", BindingFlags.NonPublic Or BindingFlags.Instance)
            ' Rows follow the order of Program.Players, so rows(0) belongs to the first player and
            ' rows(1) to the second; the asserts below need at least two players.
            Dim rows As DataGridViewRow() = Program.Ui(Function() Program.Players().Select(Function(sp) dlg.DGVPlayers.Rows.Cast(Of DataGridViewRow).First(Function(r) CType(r.Cells("ColPlayer").Value, PlayerObj).MACAddress = sp.Serial)).ToArray())
            Program.Ui(Sub()
                           For Each r As DataGridViewRow In rows
                               ' The second click lands on a row while the first row is already
                               ' the sync source, which is the case this test is about.
                               click.Invoke(dlg.DGVPlayers, {New DataGridViewCellEventArgs(dlg.ColSyncSource.Index, r.Index)})
                           Next
                       End Sub)
            Dim ticked = Function(r As DataGridViewRow, col As String) Program.Ui(Function() CBool(r.Cells(col).Value))
            Assert.True(ticked(rows(0), "ColNoSync") AndAlso Not ticked(rows(0), "ColSyncSource"))
            Assert.True(ticked(rows(1), "ColSyncSource") AndAlso Not ticked(rows(1), "ColNoSync"))
        Finally
            ' Exit is pressed without Apply, so only the grid was changed by this test.
            Program.Ui(Sub() dlg.btnExit.PerformClick())
        End Try
    End Sub

    ''' <summary>Ticks the named items in the multi-select dialog the program opens and presses OK.</summary>
    Private Shared Sub PickInMultiSelect(ParamArray names As String())
        ' Waits for the selection dialog that a posted button click opened.
        Dim dlg As DialogMultiSelect = Program.WaitFor(Of DialogMultiSelect)()
        Program.Ui(Sub()
                       For Each n As String In names
                           ' IndexOf gives -1 for a name that is not listed, and SetItemChecked
                           ' then throws an out-of-range exception, which fails the test on that
                           ' name.
                           dlg.clbItems.SetItemChecked(dlg.clbItems.Items.IndexOf(n), True)
                       Next
                       dlg.OK_Button.PerformClick()
                   End Sub)
    End Sub

    ''' <summary>
    ''' Clicks a script tool button, picks the names, and waits until the job of the progress dialog
    ''' it opens has finished; a failed job's message fails the test.
    ''' </summary>
    Private Shared Sub AddToProject(button As Button, ParamArray names As String())
        ' Set on the UI thread only after PerformClick has returned, which is when the button's
        ' whole click handler has ended.
        Dim done As Boolean = False
        Program.Post(Sub()
                         button.PerformClick()
                         done = True
                     End Sub)
        PickInMultiSelect(names)
        ' A visible progress dialog whose Cancel button now reads "Close" is taken as a job that
        ' failed and is waiting for the user.
        Dim failed = Function() Application.OpenForms.OfType(Of DialogScriptToolProgress).FirstOrDefault(Function(p) p.Visible AndAlso p.btnCancel.Text = "Close")
        ' Both outcomes are awaited: a failure keeps the click handler from returning until its
        ' dialog is closed, so done alone would never become true.
        Assert.True(Program.WaitUntil(Function() done OrElse failed() IsNot Nothing))
        If Not done Then
            ' The failed dialog is looked up again on the UI thread, where the list of open forms
            ' belongs.
            Dim progress As DialogScriptToolProgress = Program.Ui(failed)
            Dim message As String = Program.Ui(Function() progress.tbStatus.Text)
            Program.Ui(Sub() progress.btnCancel.PerformClick())
            ' The dialog is closed before failing, so the click handler can end and the program is
            ' not left blocked for the next test.
            Assert.Fail(message)
        End If
    End Sub

    ''' <summary>
    ''' Ctrl+Alt+S shows Tools, Script Tool: a new project, its script edited, saved and set
    ''' as start script, an image, a layout and a playlist added, then Load/Play and the debug load
    ''' send the project to the player and start it.
    ''' </summary>
    <Fact>
    Public Sub ScriptTool_BuildsAProject_AndLoadsItOnThePlayer()
        Dim main As Main = Program.Start()
        Dim sp As StandInPlayer = SelectLobby(main)
        Dim dm As DataManagerQS = Program.Ui(Function() main.DataManager)
        Dim image As String = Path.Combine(mDir, "tooljob-logo.png")
        ' A blank 8 by 8 PNG is enough to make a valid image file for the project.
        Using bm As New Bitmap(8, 8)
            bm.Save(image, Imaging.ImageFormat.Png)
        End Using
        Dim plo As New PlayListObj()
        ' The playlist item names the image by file name only, the same name used as the key of
        ' the Images row below.
        plo.PlayList.Add(New PlaylistItem With {.FileName = "tooljob-logo.png", .Type = PlaylistItem.PlaylistItemType.pliImage})
        ' Captures the layout names that exist before NewLayout, so the one it adds can be found
        ' as the single new name.
        Dim layouts As List(Of String) = Program.Ui(Function() dm.DataTableTemplateInfo.Table.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToList())
        Dim rows As New List(Of DataRow)
        Program.Ui(Sub()
                       ' Column 0 holds the image name and column 1 the path of its file.
                       Dim img As DataRow = dm.DataTableImages.Table.NewRow()
                       img(0) = "tooljob-logo.png"
                       img(1) = image
                       dm.DataTableImages.Table.Rows.Add(img)
                       Dim pl As DataRow = dm.DataTablePlaylistInfo.Table.NewRow()
                       pl(0) = "tooljob news"
                       ' Column 2 holds the serialized playlist; column 1 is left unset.
                       pl(2) = plo.Serialize()
                       dm.DataTablePlaylistInfo.Table.Rows.Add(pl)
                       ' The rows are kept in the order image, playlist, layout: rows(2) is read
                       ' below as the layout, and Finally deletes all three.
                       rows.AddRange({img, pl})
                       ' The result and error text of each write are not checked here.
                       dm.DataTableImages.ApplyChangesToDB("")
                       dm.DataTablePlaylistInfo.ApplyChangesToDB("")
                       LayoutDesignerManager.Instance.NewLayout()
                       ' Single throws unless NewLayout added exactly one row, so the layout name
                       ' is known from here on.
                       rows.Add(dm.DataTableTemplateInfo.Table.Rows.Cast(Of DataRow).Single(Function(r) Not layouts.Contains(CStr(r(0)))))
                   End Sub)
        Dim layout As String = CStr(rows(2)(0))
        Dim project As String = Path.Combine(mDir, "project")
        Directory.CreateDirectory(project)
        Dim tool As DialogScriptTool = Nothing
        Try
            ' The key press makes the Script Tool menu item usable for the click below; the
            ' message box it raises is answered first.
            PressKeys(main, Keys.S Or Keys.Control Or Keys.Alt)
            Program.AnswerMessageBox()
            Program.Ui(Sub() main.ScriptToolTESTONLYToolStripMenuItem.PerformClick())
            tool = Program.WaitFor(Of DialogScriptTool)()

            Program.Post(Sub() tool.btnNewProject.PerformClick())
            ' The folder dialog is answered with the empty project folder created above.
            Program.AnswerCommonDialog(Sub(d) CType(d, FolderBrowserDialog).SelectedPath = project)
            ' tbFile showing that folder and Save Script becoming enabled are taken as the project
            ' being open.
            Assert.True(Program.WaitUntil(Function() tool.tbFile.Text = project AndAlso tool.btnSaveScript.Enabled))
            Dim script As String = "// start" & vbLf & "player.play('tooljob news');"
            Program.Ui(Sub() tool.FastColoredTextBox1.Text = script)
            Program.Post(Sub() tool.btnSaveScript.PerformClick())
            ' The script is saved inside the Config subfolder, which the start-script rule further
            ' down requires.
            Program.AnswerFileDialog(Path.Combine(project, "Config", "main.js"))
            Assert.True(Program.WaitUntil(Function() tool.lblScriptName.Text = "main.js"))
            Assert.Equal(script, File.ReadAllText(Path.Combine(project, "Config", "main.js")))
            ' a start script outside the Config folder is refused with a message, and the picker opens again
            File.WriteAllText(Path.Combine(project, "main.js"), script)
            Program.Post(Sub() tool.btnSetStartScript.PerformClick())
            Program.AnswerFileDialog(Path.Combine(project, "main.js"))
            Dim wrong As DialogQuickMessage = Program.WaitFor(Of DialogQuickMessage)()
            ' Title and message are read together in one UI call and compared as a pair.
            Assert.Equal({"Wrong folder", "Please select .js file which is in the project Config folder"}, Program.Ui(Function() {wrong.Text, wrong.tbMessage.Text}))
            Program.Ui(Sub() wrong.btnOK.PerformClick())
            ' After OK the file picker opens again and is answered with the file inside Config.
            Program.AnswerFileDialog(Path.Combine(project, "Config", "main.js"))
            Assert.True(Program.WaitUntil(Function() tool.tbStartScript.Text = "main.js"))
            ' The start script is recorded in Config/startup.txt as a single line of item kind,
            ' type and file name, with no trailing newline.
            Assert.Equal("StartupItem,Script,main.js", File.ReadAllText(Path.Combine(project, "Config", "startup.txt")))

            AddToProject(tool.btnAddImages, "tooljob-logo.png")
            Assert.True(File.Exists(Path.Combine(project, "Image", "tooljob-logo.png")))
            ' The page for a layout is named with WebSafeName of the layout name plus ".html" and
            ' is looked for in the Html folder.
            Dim page As String = LayoutLib.WebsiteUtil.WebSafeName(layout) & ".html"
            AddToProject(tool.btnAddLayout, layout)
            Assert.True(File.Exists(Path.Combine(project, "Html", page)))
            AddToProject(tool.btnAddPlaylists, "tooljob news")
            ' The playlist file for "tooljob news" is named "tooljob_news.pl", and its image entry
            ' reads "PICTURE, tooljob-logo.png".
            Assert.Contains("PICTURE, tooljob-logo.png", File.ReadAllText(Path.Combine(project, "Playlist", "tooljob_news.pl")))

            ' Each load button runs once, plain first and debug second; each must send the debug
            ' flag that matches its button.
            For Each debug As Boolean In {False, True}
                Dim load As Button = If(debug, tool.btnDebugLoadPlay, tool.btnLoadPlay)
                Program.Post(Sub() load.PerformClick())
                Dim status As DialogStatus = Program.WaitFor(Of DialogStatus)()
                ' A limit of 60 is passed here in place of the default used by the other waits.
                Assert.True(Program.WaitUntil(Function() status.OK_Button.Enabled, 60))
                Assert.DoesNotContain("ERROR", Program.Ui(Function() status.tbMessages.Text))
                Program.Ui(Sub() status.OK_Button.PerformClick())
                ' STATUS entries are dropped because they can arrive at any time; the last two
                ' remaining commands are the ones checked.
                Dim log As String() = sp.Log.ToArray().Where(Function(c) c <> "STATUS").ToArray()
                ' Boolean.ToString gives "False" or "True", so the first pass expects
                ' ENABLE_SCRIPT_DEBUG(False) followed by DO_STARTUP().
                Assert.Equal({"ENABLE_SCRIPT_DEBUG(" & debug.ToString() & ")", "DO_STARTUP()"}, log.Skip(log.Length - 2))
            Next
            ' In the player's folder the subfolders are lower case and images go to "picture",
            ' while config, playlist and html keep their names.
            For Each f As String In {"config/main.js", "config/startup.txt", "picture/tooljob-logo.png", "playlist/tooljob_news.pl", "html/" & page}
                Assert.True(File.Exists(Path.Combine(sp.Folder, f)), f)
            Next
        Finally
            ' The cleanup runs even after a failure: the tool is disposed and the three rows are
            ' deleted and written back, so later tests find the database as before.
            Program.Ui(Sub()
                           If tool IsNot Nothing Then tool.Dispose()
                           For Each r As DataRow In rows
                               ' Delete only marks each row; the ApplyChangesToDB calls that
                               ' follow write the deletions.
                               r.Delete()
                           Next
                           dm.DataTableImages.ApplyChangesToDB("")
                           dm.DataTablePlaylistInfo.ApplyChangesToDB("")
                           dm.DataTableTemplateInfo.ApplyChangesToDB("")
                       End Sub)
        End Try
    End Sub

    ''' <summary>
    ''' Maintenance, Update Player Application: the update file served on this machine
    ''' offers a newer version; Start Update tells the player to install the package it names.
    ''' </summary>
    <Fact>
    Public Sub UpdatePlayerApplication_ChecksTheServedUpdateFile_ThenUpdates()
        Dim main As Main = Program.Start()
        Dim sp As StandInPlayer = SelectLobby(main)
        Dim s As CalviTo.My.MySettings = CalviTo.My.MySettings.Default
        Dim oldAddress As String = s.PlayerAppUpdateAddress
        ' Set older than the served 2.0.1, so that an update is offered.
        sp.Version = "1.9.7"
        ' The server answers every path with this XML, so the address's path matters only for the
        ' Requests check.
        Using server As New LocalServer("<root><Package Type=""Application"" Version=""2.0.1"" Url=""http://127.0.0.1/player.apk""/></root>")
            Program.Ui(Sub() s.PlayerAppUpdateAddress = server.Address & "/app/Update.xml")
            Program.Post(Sub() main.UpdatePlayerManagerToolStripMenuItem.PerformClick())
            Dim dlg As DialogUpdateManager = Program.WaitFor(Of DialogUpdateManager)()
            Try
                Assert.True(Program.WaitUntil(Function() dlg.btnStartUpdate.Enabled))
                ' Confirms that the program fetched the configured path, not just that it received
                ' an answer.
                Assert.Contains("/app/Update.xml", server.Requests)
                ' Version 2.0.1 is expected to appear with its dots removed, as 201.
                Assert.Contains("New version: 201", Program.Ui(Function() dlg.tbMessage.Text))
                Program.Ui(Sub() dlg.btnStartUpdate.PerformClick())
                Assert.True(Program.WaitUntil(Function() dlg.btnExit.Enabled))
                Assert.Contains("Updating player application", Program.Ui(Function() dlg.tbMessage.Text))
                ' The player must receive the Url attribute from the XML unchanged.
                Assert.Equal("http://127.0.0.1/player.apk", sp.LastUpdateUrl)
            Finally
                Program.Ui(Sub()
                               dlg.btnExit.PerformClick()
                               s.PlayerAppUpdateAddress = oldAddress
                           End Sub)
            End Try
        End Using
    End Sub

    ''' <summary>Writes an executable shell script with these lines and returns its path.</summary>
    Private Shared Function ShellScript(ByVal file As String, ByVal ParamArray lines() As String) As String
        ' A shebang line, the given lines and a final LF, all joined with LF, so /bin/sh can run
        ' the file.
        IO.File.WriteAllText(file, "#!/bin/sh" & vbLf & String.Join(vbLf, lines) & vbLf)
        ' Waiting for chmod ensures the file is executable before its path is used; this needs a
        ' chmod program on the PATH.
        Process.Start("chmod", "+x " & file).WaitForExit()
        Return file
    End Function

    ''' <summary>
    ''' File, Setup: a new FFmpeg path; the previews of videos added afterwards are made by
    ''' that program (here a script that writes the frame and reports a duration).
    ''' </summary>
    <Fact>
    Public Sub Setup_NewFFmpegPath_MakesThePreviews()
        Dim main As Main = Program.Start()
        Dim s As CalviTo.My.MySettings = CalviTo.My.MySettings.Default
        Dim oldFFmpeg As String = s.UserFFmpegPath
        ' The 16 by 9 frame lets the test recognise, by its size, that the preview came from this
        ' script.
        Dim frame As String = Path.Combine(mDir, "frame.png")
        Using bm As New Bitmap(16, 9)
            bm.Save(frame, Imaging.ImageFormat.Png)
        End Using
        ' The loop leaves the last argument in $out, the frame is copied to that output path, and
        ' a Duration line goes to stderr; 00:01:05.00 is 1 minute 5 seconds, so 65.
        Dim ffmpeg As String = ShellScript(Path.Combine(mDir, "ffmpeg"), "for a; do out=""$a""; done", "cp '" & frame & "' ""$out""", "echo '  Duration: 00:01:05.00' >&2")
        Try
            ' ToolStripMenuItem5 is the item that opens DialogSetup.
            Program.Post(Sub() main.ToolStripMenuItem5.PerformClick())
            Dim dlg As DialogSetup = Program.WaitFor(Of DialogSetup)()
            Program.Ui(Sub()
                           dlg.tbFFmpeg.Text = ffmpeg
                           dlg.OK_Button.PerformClick()
                       End Sub)
            ' Waits until the path entered in Setup has reached PreviewManager.
            Assert.True(Program.WaitUntil(Function() PreviewManager.Instance.FFmpegPath = ffmpeg))
            Dim duration As Integer
            ' clip.mp4 is never created, since the script ignores its input; the duration comes
            ' back through the ByRef argument.
            Dim id As String = Program.Ui(Function() PreviewManager.Instance.AutoGenerateOnePreview(Path.Combine(mDir, "clip.mp4"), 8, duration))
            Assert.Equal(65, duration)
            ' A preview the size of the frame shows that the script's output became the preview.
            Assert.Equal(New Size(16, 9), Program.Ui(Function() PreviewManager.Instance.GetPreview(id).Size))
        Finally
            Program.Ui(Sub()
                           s.UserFFmpegPath = oldFFmpeg
                           s.Save()
                           ' Main.FFmpegPath() is read after the setting was restored and saved,
                           ' and it gives PreviewManager its path back.
                           PreviewManager.Instance.FFmpegPath = Main.FFmpegPath()
                       End Sub)
        End Try
    End Sub

    ''' <summary>
    ''' Help shows the help page (in the desktop's browser), About the version, and Check For
    ''' Updates the answer of the update server the UpdateAddress setting names (served on this machine).
    ''' </summary>
    <Fact>
    Public Sub HelpAboutAndCheckForUpdates_OpenAndAnswer()
        Dim main As Main = Program.Start()
        ' Help: under Mono the desktop's browser opens the page, through xdg-open (here a script that notes
        ' its argument); where there is no xdg-open, the help window names why it shows nothing.
        Dim bin As String = Directory.CreateDirectory(Path.Combine(mDir, "bin")).FullName
        ' The script writes its first argument to the file "opened" in the test folder, so the
        ' test can read which page was asked for.
        Dim xdgOpen As String = ShellScript(Path.Combine(bin, "xdg-open"), "echo ""$1"" > '" & Path.Combine(mDir, "opened") & "'")
        Dim opened As Func(Of String) = Function() File.ReadAllText(Path.Combine(mDir, "opened")).Trim()
        ' The help pages are expected under HelpFiles/site beside the program's startup path.
        Dim site As String = Path.Combine(Application.StartupPath, "HelpFiles", "site")
        Dim oldPath As String = Environment.GetEnvironmentVariable("PATH")
        Try
            ' The bin folder goes first, so this script is found before any installed xdg-open;
            ' ":" is the Unix PATH separator.
            Environment.SetEnvironmentVariable("PATH", bin & ":" & oldPath)
            ' Returned is asserted on the posted click, so the click has ended before the noted
            ' page is read.
            Assert.True(Program.Returned(Program.Post(Sub() main.HelpToolStripMenuItem.PerformClick())))
            Assert.Equal(Path.Combine(site, "index.html"), opened())
            ' A dialog's Help asks for a page with an anchor: its file opens.
            Program.Post(Sub() main.ButtonSetupToolStripMenuItem.PerformClick())
            Dim setup As Dialog6ButtonCfg2 = Program.WaitFor(Of Dialog6ButtonCfg2)()
            Assert.True(Program.Returned(Program.Post(Sub() setup.btnHelp.PerformClick())))
            Program.Ui(Sub() setup.OK_Button.PerformClick())
            ' The dialog's help resolves to tools/index.html under the site folder, so the file is
            ' opened without its anchor.
            Assert.Equal(Path.Combine(site, "tools", "index.html"), opened())

            ' With the script deleted and PATH reduced to the bin folder alone, no xdg-open can be
            ' found.
            File.Delete(xdgOpen)
            Environment.SetEnvironmentVariable("PATH", bin)
            Program.Post(Sub() main.HelpToolStripMenuItem.PerformClick())
            Dim help As DialogWebHelp = Program.WaitFor(Of DialogWebHelp)()
            Assert.True(Program.Ui(Function() help.lblMessage.Visible))
            Assert.Contains("xdg-open", Program.Ui(Function() help.lblMessage.Text))
            Program.Ui(Sub() help.Close())
        Finally
            Environment.SetEnvironmentVariable("PATH", oldPath)
        End Try

        Program.Post(Sub() main.AboutCCMLiteToolStripMenuItem.PerformClick())
        Dim about As AboutBox1 = Program.WaitFor(Of AboutBox1)()
        ' the program's version, readable: no source revision appended
        Dim version As String = Program.Ui(Function() about.LabelVersion.Text)
        ' "Version " followed by two or more numbers joined by dots, for example "Version 2.4.1".
        Assert.Matches("^Version \d+(\.\d+)+$", version)
        Program.Ui(Sub() about.OKButton.PerformClick())

        Dim s As CalviTo.My.MySettings = CalviTo.My.MySettings.Default
        Dim oldAddress As String = s.UpdateAddress
        Using server As New LocalServer("{""update_available"": true}")
            Try
                Program.Ui(Sub() s.UpdateAddress = server.Address)
                Program.Post(Sub() main.CheckForUpdatesToolStripMenuItem.PerformClick())
                Dim dlg As DialogCheckForUpdates = Program.WaitFor(Of DialogCheckForUpdates)()
                Assert.True(Program.WaitUntil(Function() dlg.lblResult.Text = "An update is available."))
                ' Exactly one request is expected; its v is the version with the dots removed, so
                ' "Version 2.4.1" gives v=241, and id is the UpdateID setting.
                Assert.Equal({"/update.php?v=" & version.Substring("Version ".Length).Replace(".", "") & "&id=" & s.UpdateID}, server.Requests)
                Program.Ui(Sub() dlg.btnOK.PerformClick())
            Finally
                Program.Ui(Sub() s.UpdateAddress = oldAddress)
            End Try
        End Using
    End Sub

    ''' <summary>Check For Updates with no update server to answer says it could not check.</summary>
    <Fact>
    Public Sub CheckForUpdates_WithoutAnAnswer_SaysItCouldNotCheck()
        Dim main As Main = Program.Start()
        Dim s As CalviTo.My.MySettings = CalviTo.My.MySettings.Default
        Dim oldAddress As String = s.UpdateAddress
        Dim closed As String
        ' The server is started and disposed at once, so the address names a port with nothing
        ' listening on it.
        Using server As New LocalServer("")
            closed = server.Address
        End Using
        Try
            Program.Ui(Sub() s.UpdateAddress = closed)
            Program.Post(Sub() main.CheckForUpdatesToolStripMenuItem.PerformClick())
            Dim dlg As DialogCheckForUpdates = Program.WaitFor(Of DialogCheckForUpdates)()
            Assert.True(Program.WaitUntil(Function() dlg.lblResult.Text = "Unable to check for updates."))
            Program.Ui(Sub() dlg.btnOK.PerformClick())
        Finally
            Program.Ui(Sub() s.UpdateAddress = oldAddress)
        End Try
    End Sub

    ''' <summary>
    ''' Ctrl+Alt+M, the maintenance password: the codes switch interactivity (the Kiosk
    ''' Projects button) and maintenance mode on and off; a wrong one turns maintenance mode off.
    ''' </summary>
    <Fact>
    Public Sub MaintenancePassword_CodesSwitchInteractivityAndMaintenanceMode()
        Dim main As Main = Program.Start()
        Dim s As CalviTo.My.MySettings = CalviTo.My.MySettings.Default
        Dim oldInteractivity As String = s.enableInteractivity
        Dim oldMaintenance As Boolean = s.MaintenanceMode
        ' Opens the password dialog with Ctrl+Alt+M, checks that it opens empty, types the code,
        ' presses OK and waits until the dialog is hidden.
        Dim enter = Sub(code As String)
                        PressKeys(main, Keys.M Or Keys.Control Or Keys.Alt)
                        Dim dlg As DialogMaintenancePassword = Program.WaitFor(Of DialogMaintenancePassword)()
                        ' The box must be empty each time it opens, so a code typed earlier is not
                        ' kept.
                        Assert.Equal("", Program.Ui(Function() dlg.tbPassword.Text))
                        Program.Ui(Sub()
                                       dlg.tbPassword.Text = code
                                       dlg.btnOK.PerformClick()
                                   End Sub)
                        ' The result of this wait is not asserted; the asserts after each call do
                        ' their own waiting.
                        Program.WaitUntil(Function() Not dlg.Visible)
                    End Sub
        Try
            enter("interact25")
            ' Available, not Visible, is checked, as it tells whether the item is set to show on
            ' its strip.
            Assert.True(Program.WaitUntil(Function() main.ToolStripBtnKioskProjects.Available))
            ' enableInteractivity is a String setting holding "True" or "False".
            Assert.Equal("True", s.enableInteractivity)
            enter("interact26")
            Assert.True(Program.WaitUntil(Function() Not main.ToolStripBtnKioskProjects.Available))
            Assert.Equal("False", s.enableInteractivity)
            enter("dorsatia1")
            ' AnswerMessageBox closes the box and returns its text, which is compared here.
            Assert.Equal("Special Functions Enabled!", Program.AnswerMessageBox())
            Assert.True(s.MaintenanceMode)
            enter("dorsatia2")
            Assert.Equal("Special Functions Disabled", Program.AnswerMessageBox())
            Assert.False(s.MaintenanceMode)
        Finally
            Program.Ui(Sub()
                           s.enableInteractivity = oldInteractivity
                           s.MaintenanceMode = oldMaintenance
                           s.Save()
                           ' EnableInteractivityItems is not public and is invoked by reflection,
                           ' so the Kiosk Projects button matches the restored setting; CBool
                           ' turns "True" or "False" into a Boolean.
                           GetType(Main).GetMethod("EnableInteractivityItems", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(main, {CBool(oldInteractivity)})
                       End Sub)
        End Try
    End Sub
End Class
