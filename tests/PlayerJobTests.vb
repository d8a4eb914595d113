Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports CalviTo
Imports StubPlayer

''' <summary>
''' The player jobs through the running program: the Players, View and Tools menus,
''' the player table and the player screen, with the two stand-in players of Program.Players().
''' </summary>
<Collection("Program")>
Public Class PlayerJobTests

    ''' <summary>
    ''' Drives the running CalviTo program through its menus, dialogs, player table and player
    ''' screen, against the two StandInPlayer objects returned by Program.Players(). Clicks that
    ''' open a dialog are sent with Program.Post and the dialog is then taken with Program.WaitFor,
    ''' while other UI work goes through Program.Ui, which returns the delegate's result. Each
    ''' outcome is checked in up to three places: the table rows, PlayerDataObj, and the database
    ''' file read back fresh through Stored, plus the commands logged by each StandInPlayer. The
    ''' xUnit collection keeps these tests from running in parallel, because they share one program
    ''' and its players; changes to shared state are undone in Finally blocks.
    ''' </summary>
    Private Shared Function LobbyPlayer() As StandInPlayer
        Return Program.Players()(0)
    End Function

    Private Shared Function CafePlayer() As StandInPlayer
        Return Program.Players()(1)
    End Function

    ''' <summary>The running program with both stand-ins among its players (found by Player Search if not).</summary>
    Private Shared Function StandIns() As Main
        ' The result is discarded; Program.Players() is called before Program.Start, in the same
        ' order the search test uses.
        Program.Players()
        Dim main As Main = Program.Start()
        ' A player unknown to PlayerDataObj reports an empty MACAddress, so Player Search runs
        ' only when an earlier test has removed one of them.
        If Program.Ui(Function() Program.Players().Any(Function(sp) PlayerDataObj.Instance.GetPlayerObj(sp.Serial).MACAddress = "")) Then Program.RunPlayerSearch(main)
        Return main
    End Function

    Private Shared Sub Forget(ByVal main As Main, ByVal sp As StandInPlayer)
        Program.Ui(Sub()
                       ' After the player is deleted from the data object, the tree is repopulated
                       ' so the table stops showing it too.
                       PlayerDataObj.Instance.DeletePlayer(sp.Serial)
                       main.PopulateTreeView()
                   End Sub)
    End Sub

    Private Shared Sub AnswerYes()
        ' The question appears after a posted click; WaitFor blocks until the dialog exists.
        Dim q As DialogQuickQuestion = Program.WaitFor(Of DialogQuickQuestion)()
        Program.Ui(Sub() q.btnOK.PerformClick())
    End Sub

    Private Shared Function Table(ByVal main As Main) As UCPlayerTable
        ' Find searches all child controls; the first match is taken, and the call throws if the
        ' table is absent.
        Return Program.Ui(Function() CType(main.Controls.Find("UcPlayerTable1", True)(0), UCPlayerTable))
    End Function

    Private Shared Function PlayerScreen(ByVal main As Main) As UCPlayerMain
        Return Program.Ui(Function()
                              Dim c As Control = main.Controls.Find("UcPlayerTable1", True)(0)
                              ' The search walks up the parent chain from the table to the player
                              ' screen that contains it.
                              Do Until TypeOf c Is UCPlayerMain
                                  c = c.Parent
                              Loop
                              Return CType(c, UCPlayerMain)
                          End Function)
    End Function

    ''' <summary>The player table's rows as "group|MAC" (group "" for the player list, MAC "" for a group row); on the UI thread.</summary>
    Private Shared Function RowsOf(ByVal t As UCPlayerTable) As List(Of String)
        Return t.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) CType(r.Tag, PlayerDGVObj)).Select(Function(o) o.GroupName & "|" & If(o.IsGroup, "", o.MAC)).ToList()
    End Function

    Private Shared Function Rows(ByVal main As Main) As List(Of String)
        Dim t As UCPlayerTable = Table(main)
        Return Program.Ui(Function() RowsOf(t))
    End Function

    ''' <summary>The MACs the table shows in the group, sorted; on the UI thread.</summary>
    Private Shared Function MembersOf(ByVal t As UCPlayerTable, ByVal group As String) As String()
        ' Header entries end in "|" and are skipped; the Substring drops the "group|" prefix, so
        ' for group "G" the entry "G|AB" yields "AB".
        Return RowsOf(t).Where(Function(x) x.StartsWith(group & "|") AndAlso Not x.EndsWith("|")).Select(Function(x) x.Substring(group.Length + 1)).OrderBy(Function(m) m).ToArray()
    End Function

    ''' <summary>Makes the row of the group (mac "" for the group's own row) the current and only selected row.</summary>
    Private Shared Sub SelectRow(ByVal t As UCPlayerTable, ByVal group As String, ByVal mac As String)
        Program.Ui(Sub()
                       ' First throws if no row has that group and MAC.
                       Dim r As DataGridViewRow = t.DataGridView1.Rows.Cast(Of DataGridViewRow).First(Function(x) CType(x.Tag, PlayerDGVObj).GroupName = group AndAlso CType(x.Tag, PlayerDGVObj).MAC = mac)
                       t.DataGridView1.ClearSelection()
                       ' The current cell is set before the row is marked, since moving it can
                       ' change the selection; marking afterwards leaves this row as the only
                       ' selected one.
                       t.DataGridView1.CurrentCell = r.Cells(t.colImage.Index)
                       r.Selected = True
                   End Sub)
    End Sub

    ''' <summary>The table as stored in the program's database file now (what the next start reads).</summary>
    Private Shared Function Stored(ByVal t As CCMServerLib.CCMDataTable) As DataTable
        Dim err As String = ""
        ' Fill reads the file again rather than the program's in-memory tables, so each call sees
        ' what has actually been saved.
        Assert.True(t.Fill(err), err)
        Return t.Table
    End Function

    Private Shared Function Db() As CCMServerLib.IDBI
        ' Each call opens a new connection on the program's database file.
        Return New CCMServerLib.DBILocal("Data Source=" & Program.DatabaseFile)
    End Function

    Private Shared Function StoredMembers(ByVal group As String) As String()
        ' Column 0 holds the group name and column 1 a member's MAC; the result is sorted like
        ' MembersOf so the two can be compared directly.
        Return Stored(New DTGroups(Db())).Rows.Cast(Of DataRow).Where(Function(r) CStr(r(0)) = group).Select(Function(r) CStr(r(1))).OrderBy(Function(m) m).ToArray()
    End Function

    ''' <summary>How often the stand-in received the command (its log grows on other threads).</summary>
    Private Shared Function Count(ByVal sp As StandInPlayer, ByVal cmd As String) As Integer
        Do
            Try
                ' Copying the log can throw ArgumentException while another thread appends to it;
                ' the loop retries until a copy succeeds.
                Return sp.Log.ToArray().Count(Function(c) c = cmd)
            Catch ex As ArgumentException
            End Try
        Loop
    End Function

    ''' <summary>Tools, Player Search adds the players it finds, with their address and label.</summary>
    <Fact>
    Public Sub PlayerSearch_AddsTheStandInPlayersItFinds()
        Program.Players()
        Dim main As Main = Program.Start()
        For Each sp In Program.Players()
            ' Both players are forgotten first, so the search has to find and add them again.
            Forget(main, sp)
        Next
        Dim report As String = Program.RunPlayerSearch(main)
        Assert.True(Program.WaitUntil(Function() Program.Players().All(Function(sp) PlayerDataObj.Instance.GetPlayerObj(sp.Serial).MACAddress <> "")), report)
        Dim players As DataTable = Stored(New DTPlayerInfo(Db()))
        For Each sp In Program.Players()
            ' Rows.Find with the serial means the serial is the table's key.
            Dim r As DataRow = players.Rows.Find(sp.Serial)
            Assert.True(r IsNot Nothing, report)
            Assert.Equal(sp.IP, CStr(r(DTPlayerInfo.eColumns.IPAddress)))
            Assert.Equal(sp.Name, CStr(r(DTPlayerInfo.eColumns.Name)))
            ' "|serial" is a plain player-list row, whose group name is empty.
            Assert.Contains("|" & sp.Serial, Rows(main))
        Next
    End Sub

    ''' <summary>
    ''' Players, Add Player by IP refuses an invalid address, then reads the player's serial
    ''' number and name and adds it.
    ''' </summary>
    <Fact>
    Public Sub AddPlayerByIP_RefusesAnInvalidAddress_ThenReadsSerialAndNameAndAddsThePlayer()
        Dim cafe As StandInPlayer = CafePlayer()
        Dim main As Main = StandIns()
        ' The player is forgotten first so that the dialog adds it as a new player.
        Forget(main, cafe)
        Program.Post(Sub() main.AddPlayerByIPToolStripMenuItem.PerformClick())
        Dim dlg As DialogAddPlayer = Program.WaitFor(Of DialogAddPlayer)()
        Program.Post(Sub()
                         ' The last octet, 300, is out of range, so a message box must appear and
                         ' Add must stay disabled.
                         dlg.txtIPAddress.Text = "192.168.77.300"
                         dlg.btnGetInfo.PerformClick()
                     End Sub)
        Assert.Contains("valid IP address", Program.AnswerMessageBox())
        Assert.False(Program.Ui(Function() dlg.btnAdd.Enabled))

        Program.Ui(Sub()
                       dlg.txtIPAddress.Text = cafe.IP
                       dlg.btnGetInfo.PerformClick()
                   End Sub)
        ' Add becomes enabled only once the player's serial and name have been read from it.
        Assert.True(Program.WaitUntil(Function() dlg.btnAdd.Enabled))
        Assert.Equal(cafe.Serial, Program.Ui(Function() dlg.tbPlayerID.Text))
        Assert.Equal(cafe.Name, Program.Ui(Function() dlg.tbPlayerLabel.Text))
        Program.Ui(Sub() dlg.btnAdd.PerformClick())

        Dim t As UCPlayerTable = Table(main)
        ' The newly added player becomes the table's only selection.
        Assert.True(Program.WaitUntil(Function() t.GetSelectedPlayers().Select(Function(p) p.MACAddress).SequenceEqual({cafe.Serial})))
        Dim r As DataRow = Stored(New DTPlayerInfo(Db())).Rows.Find(cafe.Serial)
        Assert.Equal(cafe.IP, CStr(r(DTPlayerInfo.eColumns.IPAddress)))
        Assert.Equal(cafe.Name, CStr(r(DTPlayerInfo.eColumns.Name)))
    End Sub

    ''' <summary>The player limit (licence level 1: one player) refuses Add Player by IP past it.</summary>
    <Fact>
    Public Sub PlayerLimit_RefusesAddPlayerByIPPastTheLimit()
        Dim cafe As StandInPlayer = CafePlayer()
        Dim main As Main = StandIns()
        Forget(main, cafe)
        ' SetDSLevel is not public, so it is reached through reflection.
        Dim setLevel As MethodInfo = GetType(Main).GetMethod("SetDSLevel", BindingFlags.NonPublic Or BindingFlags.Instance)
        ' Level 1 allows one player, and the other player is already present, so adding this one
        ' goes past the limit.
        Program.Ui(Sub() setLevel.Invoke(main, New Object() {1}))
        Try
            Program.Post(Sub() main.AddPlayerByIPToolStripMenuItem.PerformClick())
            Dim dlg As DialogAddPlayer = Program.WaitFor(Of DialogAddPlayer)()
            Program.Ui(Sub()
                           dlg.txtIPAddress.Text = cafe.IP
                           dlg.btnGetInfo.PerformClick()
                       End Sub)
            Assert.True(Program.WaitUntil(Function() dlg.btnAdd.Enabled))
            Program.Ui(Sub() dlg.btnAdd.PerformClick())
            Assert.Contains("player limit of 1", Program.AnswerMessageBox())
            ' A refused player reaches neither PlayerDataObj nor the database.
            Assert.Equal("", Program.Ui(Function() PlayerDataObj.Instance.GetPlayerObj(cafe.Serial).MACAddress))
            Assert.Null(Stored(New DTPlayerInfo(Db())).Rows.Find(cafe.Serial))
        Finally
            ' Back to the level the program sets at start (DefaultSetup).
            Program.Ui(Sub() setLevel.Invoke(main, New Object() {3}))
        End Try
    End Sub

    ''' <summary>Players, Edit Player sets name and description on the player and in the database.</summary>
    <Fact>
    Public Sub EditPlayer_SetsNameAndDescriptionOnThePlayerAndInTheDatabase()
        Dim lobby As StandInPlayer = LobbyPlayer()
        Dim main As Main = StandIns()
        Dim t As UCPlayerTable = Table(main)
        Dim oldName As String = lobby.Name
        Program.Ui(Sub() main.SelectTreeNode(lobby.Serial))
        ' Edit refuses a player the status monitor has not reached yet.
        Assert.True(Program.WaitUntil(Function() t.GetNodeImage(lobby.Serial) <> PlayerTreeViewImageIndexes.DisconnectedRed, 60))
        Try
            ' The returned handle lets the test confirm later that the menu handler has finished
            ' after OK.
            Dim done As IAsyncResult = Program.Post(Sub() main.EditNameToolStripMenuItem.PerformClick())
            Dim dlg As DialogEditPlayer = Program.WaitFor(Of DialogEditPlayer)()
            Assert.True(Program.WaitUntil(Function() dlg.OK_Button.Enabled))
            Program.Ui(Sub()
                           ' The surrounding spaces are trimmed, as the expected "Lobby East"
                           ' shows.
                           dlg.txtPlayerName.Text = " Lobby East "
                           dlg.tbDescription.Text = "by the door"
                           dlg.OK_Button.PerformClick()
                       End Sub)
            Assert.True(Program.Returned(done))
            Assert.Equal("Lobby East", lobby.Name)
            Assert.Equal("by the door", lobby.Description)
            Dim r As DataRow = Stored(New DTPlayerInfo(Db())).Rows.Find(lobby.Serial)
            Assert.Equal("Lobby East", CStr(r(DTPlayerInfo.eColumns.Name)))
            Assert.Equal("by the door", CStr(r(DTPlayerInfo.eColumns.Description)))
            Assert.Equal("Lobby East", Program.Ui(Function() t.GetSelectedPlayers()(0).PlayerName))
        Finally
            ' The name and description are set back on the player itself, so later tests see its
            ' usual values.
            lobby.Name = oldName
            lobby.Description = ""
        End Try
    End Sub

    ''' <summary>
    ''' Players, Delete Selected removes the player from the table and the database, and the
    ''' status monitor stops asking it.
    ''' </summary>
    <Fact>
    Public Sub DeleteSelected_RemovesThePlayer_AndTheStatusMonitorStopsAskingIt()
        Dim lobby As StandInPlayer = LobbyPlayer()
        Dim main As Main = StandIns()
        Program.Ui(Sub() main.SelectTreeNode(lobby.Serial))
        ' The click is posted because it opens a confirmation, answered by AnswerYes.
        Program.Post(Sub() main.DeleteToolStripMenuItem1.PerformClick())
        AnswerYes()
        Assert.True(Program.WaitUntil(Function() PlayerDataObj.Instance.GetPlayerObj(lobby.Serial).MACAddress = ""))
        Assert.DoesNotContain("|" & lobby.Serial, Rows(main))
        Assert.Null(Stored(New DTPlayerInfo(Db())).Rows.Find(lobby.Serial))
        ' The reload reaches the monitor after whatever the loader was doing, and it polls a player about
        ' every 3 s: wait for a 4 s stretch with no STATUS to the deleted player (20 s at most).
        Dim asked As Integer = Count(lobby, "STATUS")
        Dim settle = Date.Now.AddSeconds(20)
        Do
            Thread.Sleep(4000)
            Dim n As Integer = Count(lobby, "STATUS")
            If n = asked OrElse Date.Now > settle Then Exit Do
            asked = n
        Loop
        ' In 9 s the other player should be polled about three times at the roughly 3 s rate,
        ' which shows the monitor is still running while the deleted player's count stays fixed.
        Dim others As Integer = Count(CafePlayer(), "STATUS")
        Thread.Sleep(9000)
        Assert.True(Count(CafePlayer(), "STATUS") > others)
        Assert.Equal(asked, Count(lobby, "STATUS"))
    End Sub

    ''' <summary>
    ''' Players, Delete All Players empties the player table and the group memberships, in the
    ''' database too, so they do not come back at the next start.
    ''' </summary>
    <Fact>
    Public Sub DeleteAllPlayers_EmptiesPlayersAndGroupMembershipsInTheDatabase()
        Dim main As Main = StandIns()
        ' The random suffix keeps this group from clashing with groups left in the database file.
        Dim group As String = "jobs all " & Guid.NewGuid().ToString("N").Substring(0, 6)
        Program.Ui(Sub()
                       ' Rows are added straight to the program's tables and saved with
                       ' ApplyChangesToDB, so no dialog is involved in setting up the group.
                       Dim gi As DTGroupInfo = main.DataManager.DataTableGroupInfo, g As DTGroups = main.DataManager.DataTableGroups
                       gi.Table.Rows.Add(group, "")
                       For Each sp In Program.Players()
                           g.Table.Rows.Add(group, sp.Serial)
                       Next
                       Assert.True(gi.ApplyChangesToDB(""))
                       Assert.True(g.ApplyChangesToDB(""))
                       main.PopulateTreeView()
                   End Sub)
        Dim t As UCPlayerTable = Table(main)
        Assert.Equal(2, Program.Ui(Function() MembersOf(t, group)).Length)
        Try
            Program.Post(Sub() main.DeleteAllPlayersToolStripMenuItem.PerformClick())
            AnswerYes()
            Assert.True(Program.WaitUntil(Function() PlayerDataObj.Instance.GetPlayerCount() = 0))
            ' Only group headers, whose MAC is empty and so end in "|", may remain.
            Assert.True(Rows(main).All(Function(x) x.EndsWith("|")))
            Assert.Equal(0, Stored(New DTPlayerInfo(Db())).Rows.Count)
            Assert.Empty(StoredMembers(group))
        Finally
            Program.Ui(Sub()
                           Dim gi As DTGroupInfo = main.DataManager.DataTableGroupInfo
                           ' The null-conditional call lets the cleanup run even when the group
                           ' row no longer exists.
                           gi.Table.Rows.Find(group)?.Delete()
                           gi.ApplyChangesToDB("")
                           main.PopulateTreeView()
                       End Sub)
        End Try
    End Sub

    ''' <summary>
    ''' Players, Create Group; Add Player(s) to Group; in the table, Remove from Group, Edit
    ''' Group (rename) and Delete Group.
    ''' </summary>
    <Fact>
    Public Sub Groups_CreateAddPlayersRemoveOneEditDelete()
        Dim lobby As StandInPlayer = LobbyPlayer(), cafe As StandInPlayer = CafePlayer()
        Dim main As Main = StandIns()
        Dim t As UCPlayerTable = Table(main)
        Dim name As String = "jobs group " & Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim renamed As String = name & " renamed"

        Program.Post(Sub() main.CreateGroupToolStripMenuItem.PerformClick())
        Dim ng As DialogNewGroup = Program.WaitFor(Of DialogNewGroup)()
        Program.Ui(Sub()
                       ng.tbName.Text = name
                       ng.tbDescription.Text = "first"
                       ng.btnOK.PerformClick()
                   End Sub)
        Assert.True(Program.WaitUntil(Function() t.GetGroupNameList().Contains(name)))
        ' Column 1 of the stored group info holds the description.
        Assert.Equal("first", CStr(Stored(New DTGroupInfo(Db())).Rows.Find(name)(1)))

        Program.Ui(Sub()
                       For Each r As DataGridViewRow In t.DataGridView1.Rows
                           Dim o As PlayerDGVObj = CType(r.Tag, PlayerDGVObj)
                           ' Exactly the two players' plain-list rows end up selected; every other
                           ' row is deselected.
                           r.Selected = o.GroupName = "" AndAlso (o.MAC = lobby.Serial OrElse o.MAC = cafe.Serial)
                       Next
                   End Sub)
        Program.Post(Sub() main.AddPlayersToGroupToolStripMenuItem.PerformClick())
        Dim pick As DialogGroupPick = Program.WaitFor(Of DialogGroupPick)()
        Program.Ui(Sub()
                       pick.cbGroup.Text = name
                       pick.btnOK.PerformClick()
                   End Sub)
        Dim both As String() = {lobby.Serial, cafe.Serial}
        Assert.True(Program.WaitUntil(Function() MembersOf(t, name).SequenceEqual(both)))
        Assert.Equal(both, StoredMembers(name))

        ' The membership row itself is selected, not the header, because Remove from Group acts on
        ' member rows.
        SelectRow(t, name, lobby.Serial)
        Program.Post(Sub() t.RemoveFromGroupToolStripMenuItem.PerformClick())
        AnswerYes()
        Assert.True(Program.WaitUntil(Function() MembersOf(t, name).SequenceEqual({cafe.Serial})))
        Assert.Equal({cafe.Serial}, StoredMembers(name))

        ' Selecting the group's header row makes Edit Group act on the whole group.
        SelectRow(t, name, "")
        Program.Post(Sub() t.EditGroupToolStripMenuItem.PerformClick())
        ng = Program.WaitFor(Of DialogNewGroup)()
        Program.Ui(Sub()
                       ng.tbName.Text = renamed
                       ng.tbDescription.Text = "second"
                       ng.btnOK.PerformClick()
                   End Sub)
        Assert.True(Program.WaitUntil(Function() t.GetGroupNameList().Contains(renamed)))
        Assert.Equal({cafe.Serial}, Program.Ui(Function() MembersOf(t, renamed)))
        Dim info As DataTable = Stored(New DTGroupInfo(Db()))
        ' Renaming moves the group: the old name is gone from the stored info and its member moves
        ' to the new name.
        Assert.Null(info.Rows.Find(name))
        Assert.Equal("second", CStr(info.Rows.Find(renamed)(1)))
        Assert.Equal({cafe.Serial}, StoredMembers(renamed))

        SelectRow(t, renamed, "")
        Program.Post(Sub() t.DeleteGroupToolStripMenuItem.PerformClick())
        AnswerYes()
        Assert.True(Program.WaitUntil(Function() Not t.GetGroupNameList().Contains(renamed)))
        Assert.Empty(Program.Ui(Function() MembersOf(t, renamed)))
        Assert.Null(Stored(New DTGroupInfo(Db())).Rows.Find(renamed))
        Assert.Empty(StoredMembers(renamed))
    End Sub

    ''' <summary>View, the player name formats show their columns in the player table and are kept.</summary>
    <Fact>
    Public Sub View_PlayerNameFormatsShowTheirColumns()
        Dim main As Main = Program.Start()
        Dim t As UCPlayerTable = Table(main)
        ' Each tuple pairs a menu item with its expected stored format number and the names of the
        ' visible columns, with the "col" prefix stripped.
        Dim formats = {(main.PlayerMACOnlyToolStripMenuItem, 3, "MAC"),
                       (main.PlayerMACAndNameToolStripMenuItem, 4, "Name MAC"),
                       (main.ViewPlayerNameAndIPToolStripMenuItem, 6, "Name IP"),
                       (main.ViewPlayerNameOnlyToolStripMenuItem, 1, "Name")}
        For Each f In formats
            Program.Ui(Sub() f.Item1.PerformClick())
            ' The chosen format is kept in the application settings, so it persists.
            Assert.Equal(f.Item2, CalviTo.My.MySettings.Default.PlayerNameFormat)
            Assert.Equal(f.Item3, Program.Ui(Function() String.Join(" ", {t.colName, t.colIP, t.colMAC}.Where(Function(c) c.Visible).Select(Function(c) c.Name.Substring(3)))))
        Next
    End Sub

    ''' <summary>
    ''' The status monitor's STATUS poll shows what the selected player plays and sets its icon
    ''' (playing / nothing playing).
    ''' </summary>
    <Fact>
    Public Sub StatusMonitor_ShowsThePlayingItemAndIcon()
        Dim lobby As StandInPlayer = LobbyPlayer()
        Dim main As Main = StandIns()
        Dim t As UCPlayerTable = Table(main), screen As UCPlayerMain = PlayerScreen(main)
        Dim list As String = Path.Combine(lobby.Folder, "playlist", "jobs8.txt")
        ' The playlist file goes in the player's own folder, so the play command below can find it
        ' by name.
        File.WriteAllLines(list, {"[Control]", "NAME=jobs8", "[List]", "ENTRY1 = VIDEO, jobs8clip.mp4, xleft=0, yupper=0, xsize=100, ysize=100", "ENTRY2 = LOOP"})
        Try
            Program.Ui(Sub() main.SelectTreeNode(lobby.Serial))
            ' The player answers the command directly; the program learns of the change only
            ' through its next STATUS poll.
            Assert.Equal("OK", lobby.Execute("PLAY_QS_PLAYLIST(jobs8.txt)"))
            Assert.True(Program.WaitUntil(Function() screen.lblCurrentVideo.Text = "jobs8clip.mp4" AndAlso t.GetNodeImage(lobby.Serial) = PlayerTreeViewImageIndexes.BlueMessageScreen, 60))
            lobby.Execute("STOP_ALL")
            Assert.True(Program.WaitUntil(Function() screen.lblCurrentVideo.Text = "<idle>" AndAlso t.GetNodeImage(lobby.Serial) = PlayerTreeViewImageIndexes.VideoOff, 60))
        Finally
            ' STOP_ALL runs again in Finally so the player is idle even when an assertion fails.
            lobby.Execute("STOP_ALL")
            File.Delete(list)
        End Try
    End Sub

    ''' <summary>Players, Show on-screen info for 1 / 10 minutes and Hide reach the selected player.</summary>
    <Fact>
    Public Sub OnScreenInfo_ForOneAndTenMinutes_AndHide()
        Dim lobby As StandInPlayer = LobbyPlayer()
        Dim main As Main = StandIns()
        Program.Ui(Sub() main.SelectTreeNode(lobby.Serial))
        ' Each tuple pairs a menu item with the command the player must then receive.
        For Each c In {(main.For1MinuteToolStripMenuItem, "SHOW_INFO(60)"), (main.For10MinutesToolStripMenuItem, "SHOW_INFO(600)"), (main.HideOnscreenInfoToolStripMenuItem, "HIDE_INFO")}
            Dim before As Integer = Count(lobby, c.Item2)
            Program.Post(Sub() c.Item1.PerformClick())
            ' Each click must add exactly one command to the log within 10 s.
            Assert.True(Program.WaitUntil(Function() Count(lobby, c.Item2) = before + 1, 10), c.Item2)
        Next
        ' None of these menu items may leave a message dialog open.
        Assert.Null(Program.Find(Of DialogQuickMessage)())
    End Sub

    ''' <summary>
    ''' Players, Multi-Player: the players chosen become the player screen's players; its Stop
    ''' stops each of them.
    ''' </summary>
    <Fact>
    Public Sub MultiPlayer_ThePlayerScreenStopsEveryChosenPlayer()
        Dim main As Main = StandIns()
        Dim screen As UCPlayerMain = PlayerScreen(main)
        ' The STOP_ALL counts are taken before the test so that only the new commands are counted.
        Dim before As Integer() = Program.Players().Select(Function(sp) Count(sp, "STOP_ALL")).ToArray()
        Program.Post(Sub() main.LoadAllPlayersToolStripMenuItem.PerformClick())
        Dim dlg As DialogSelectPlayer = Program.WaitFor(Of DialogSelectPlayer)()
        Program.Ui(Sub()
                       For i As Integer = 0 To dlg.clbPlayers.Items.Count - 1
                           Dim mac As String = CType(dlg.clbPlayers.Items(i), PlayerObj).MACAddress
                           ' Only the two players from Program.Players() are checked; any other
                           ' player in the list is unchecked.
                           dlg.clbPlayers.SetItemChecked(i, Program.Players().Any(Function(sp) sp.Serial = mac))
                       Next
                       dlg.OK_Button.PerformClick()
                   End Sub)
        ' The dialog must close and the screen's Stop button become enabled before Stop can be
        ' pressed.
        Assert.True(Program.WaitUntil(Function() Not dlg.Visible AndAlso screen.btnStop.Enabled))
        Program.Post(Sub()
                         ' The tab holding Stop is brought to the front before the click; the
                         ' click is posted because a status dialog follows.
                         screen.TabControl1.SelectedTab = CType(screen.btnStop.Parent, TabPage)
                         screen.btnStop.PerformClick()
                     End Sub)
        Dim status As DialogStatus = Program.WaitFor(Of DialogStatus)()
        ' OK is enabled only after the stop has finished, which can take up to 60 s.
        Assert.True(Program.WaitUntil(Function() status.OK_Button.Enabled, 60))
        Program.Ui(Sub() status.OK_Button.PerformClick())
        ' Each chosen player must have received exactly one more STOP_ALL.
        Assert.Equal(before.Select(Function(n) n + 1), Program.Players().Select(Function(sp) Count(sp, "STOP_ALL")))
    End Sub
End Class
