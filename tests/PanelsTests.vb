Imports System.Drawing
Imports System.Windows.Forms
Imports CalviTo

''' <summary>
''' Tests CalviTo's preview generation and its player table control. The PreviewManager tests share
''' one singleton. Before each test, Previews points it at a folder in this instance's temp
''' directory and at a chosen FFmpeg path, and Program.MakeMedia creates the media files. The
''' UCPlayerTable tests run inside WithTable, which builds the table in a shown form with three
''' players and two groups. They read the rows back through Names, where each row's tag describes
''' either a group header or a player, and a plain player-list row has an empty group name.
''' </summary>
Public Class PanelsTests
    Implements IDisposable

    ''' <summary>
    ''' The unique suffix keeps the preview files of parallel instances apart.
    ''' </summary>
    Private ReadOnly mDir As String = Path.Combine(Path.GetTempPath(), "panelstests_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(mDir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(mDir, True)
    End Sub

    ''' <summary>
    ''' The preview manager on a preview folder in this test's temp folder, using the given FFmpeg.
    ''' </summary>
    Private Function Previews(Optional ByVal ffmpeg As String = "/usr/bin/ffmpeg") As PreviewManager
        ' A 4x4 PNG serves as the no-preview picture; the tests compare against NoPreviewImage by
        ' reference, not by content.
        Dim noPreview As String = Path.Combine(mDir, "nopreview.png")
        Using b As New Bitmap(4, 4)
            b.Save(noPreview, Imaging.ImageFormat.Png)
        End Using
        ' Instance is shared by every test, so Initialize and FFmpegPath are set again each time
        ' and the most recent call decides the folder and tool.
        Dim pm As PreviewManager = PreviewManager.Instance
        pm.Initialize(Path.Combine(mDir, "previews"), noPreview, "")
        pm.FFmpegPath = ffmpeg
        Return pm
    End Function

    <Fact>
    Public Sub PreviewManager_VideoShorterThanThePreviewSecond_GetsItsFirstFrameAndDuration()
        Dim pm As PreviewManager = Previews()
        ' The clip lasts 3 s at 10 frames per second and 320x240, shorter than the 8 s asked for
        ' below.
        Dim video As String = Program.MakeMedia(mDir, "clip.mp4", "-f lavfi -i testsrc=duration=3:size=320x240:rate=10 -pix_fmt yuv420p")
        Dim dur As Integer = 0
        ' dur is read after the call, so the manager fills it in; asking for second 8 of a 3 s
        ' clip still yields a real preview and a duration of 3.
        Dim id As String = pm.AutoGenerateOnePreview(video, 8, dur)
        Assert.Equal(3, dur)
        Assert.NotEqual(pm.NoPreviewID, id)
        Dim img As Bitmap = pm.GetPreview(id)
        Assert.NotSame(pm.NoPreviewImage, img)
        ' 320x240 is 4:3, and 84x63 keeps that ratio.
        Assert.Equal(New Size(84, 63), img.Size)
    End Sub

    <Fact>
    Public Sub PreviewManager_WithoutFFmpeg_GivesNoPreviewAndNoDuration()
        Dim pm As PreviewManager = Previews(Path.Combine(mDir, "no-ffmpeg"))
        ' dur starts at 5 so that the 0 expected below shows the call resets it when FFmpeg cannot
        ' be run.
        Dim dur As Integer = 5
        Dim id As String = pm.AutoGenerateOnePreview(Program.MakeMedia(mDir, "clip.mp4", "-f lavfi -i testsrc=duration=1"), 0, dur)
        Assert.Equal(pm.NoPreviewID, id)
        Assert.Equal(0, dur)
        ' The no-preview id maps back to the very same shared image object.
        Assert.Same(pm.NoPreviewImage, pm.GetPreview(id))
    End Sub

    <Fact>
    Public Sub PreviewManager_MusicDurationComesFromFFmpeg()
        Dim pm As PreviewManager = Previews()
        ' A sine tone lasting 2 s must report 2 s.
        Assert.Equal(2, pm.GetMP3Duration(Program.MakeMedia(mDir, "tone.mp3", "-f lavfi -i sine=frequency=440:duration=2")))
    End Sub

    <Fact>
    Public Sub PreviewManager_ImagePreviewKeepsItsShape_CleanupDropsUnlistedFiles_DeleteDropsThePreview()
        Dim pm As PreviewManager = Previews()
        Dim src As String = Path.Combine(mDir, "wide.png")
        Using b As New Bitmap(400, 100)
            b.Save(src, Imaging.ImageFormat.Png)
        End Using
        Dim id As String = pm.GenerateImagePreview(src)
        ' 400x100 is 4:1, and 112x28 keeps that ratio.
        Assert.Equal(New Size(112, 28), pm.GetPreview(id).Size)

        ' A file the manager never created, given a GUID name in its folder, must be removed by
        ' Cleanup, while the file of a known id stays.
        Dim stray As String = Path.Combine(mDir, "previews", Guid.NewGuid().ToString("N") & ".png")
        File.Copy(src, stray)
        pm.Cleanup()
        Assert.False(File.Exists(stray))
        Assert.True(File.Exists(Path.Combine(mDir, "previews", id & ".png")))

        pm.DeletePreview(id)
        Assert.False(File.Exists(Path.Combine(mDir, "previews", id & ".png")))
        ' Once its file is deleted, the id falls back to the no-preview image.
        Assert.Same(pm.NoPreviewImage, pm.GetPreview(id))
    End Sub

    Private Shared Function Player(ByVal name As String, ByVal mac As String) As PlayerObj
        ' The IP is built from the MAC string, so it matches the IPs given to the grouped rows in
        ' WithTable.
        Return New PlayerObj With {.PlayerName = name, .MACAddress = mac, .IPAddress = "127.0.0." & mac}
    End Function

    ''' <summary>
    ''' Runs test on a shown table holding players 1-3, group Lobby (players 1 and 2) and group Hall
    ''' (player 1), filled as Main fills it, with Main's reading of the selection on each change.
    ''' </summary>
    Private Shared Sub WithTable(ByVal test As Action(Of UCPlayerTable, List(Of PlayerObj)))
        ' Player One belongs to both groups, so the same player appears in two group rows as well
        ' as in the plain list.
        Dim players As New List(Of PlayerObj) From {Player("One", "1"), Player("Two", "2"), Player("Three", "3")}
        Dim groups As New List(Of PlayerDGVObj) From {
            PlayerDGVObj.CreateGroup("Lobby", ""),
            PlayerDGVObj.CreateGroupedPlayer("Lobby", 11, "One", "1", "127.0.0.1"),
            PlayerDGVObj.CreateGroupedPlayer("Lobby", 11, "Two", "2", "127.0.0.2"),
            PlayerDGVObj.CreateGroup("Hall", ""),
            PlayerDGVObj.CreateGroupedPlayer("Hall", 11, "One", "1", "127.0.0.1")}
        Using f As New Form
            Dim t As New UCPlayerTable With {.GroupMode = True, .Dock = DockStyle.Fill}
            f.Controls.Add(t)
            ' The form is shown so the grid has a live handle; row selection and visibility are
            ' read from that grid.
            f.Show()
            ' Reading the selection inside the event exercises the table while it is still
            ' changing its rows, as each later Populate and group change does.
            AddHandler t.SelectionChanged, Sub(s) s.GetSelectedPlayers()
            t.Populate(players, groups)
            test(t, players)
        End Using
    End Sub

    Private Shared Function Names(ByVal t As UCPlayerTable) As List(Of String)
        Dim lst As New List(Of String)
        For Each r As DataGridViewRow In t.DataGridView1.Rows
            Dim o As PlayerDGVObj = CType(r.Tag, PlayerDGVObj)
            ' Brackets mark a group header; other rows read "group:name", so plain-list players
            ' come out as ":One".
            lst.Add(If(o.IsGroup, "[" & o.GroupName & "]", o.GroupName & ":" & o.PlayerName))
        Next
        Return lst
    End Function

    <Fact>
    Public Sub UCPlayerTable_ListsPlayersThenGroups_AndSelectsPlayers()
        WithTable(Sub(t, players)
                      ' The plain players come first, then each group header followed by its
                      ' members, with groups in the order they were given.
                      Assert.Equal({":One", ":Two", ":Three", "[Lobby]", "Lobby:One", "Lobby:Two", "[Hall]", "Hall:One"}, Names(t))
                      Assert.Equal({"Lobby", "Hall"}, t.GetGroupNameList())
                      t.SelectItem("2")
                      Assert.Equal({players(1)}, t.GetSelectedPlayers())
                      ' Row 7 is Hall:One; selecting it returns players(0), so grouped rows map
                      ' back to the same PlayerObj as the plain row.
                      t.SelectItemByIndex(7)
                      Assert.Equal({players(0)}, t.GetSelectedPlayers())
                  End Sub)
    End Sub

    <Fact>
    Public Sub UCPlayerTable_GroupChangesTouchOnlyTheirGroup()
        WithTable(Sub(t, players)
                      ' Two is already in Lobby, so only Three gains a row and no duplicate
                      ' appears.
                      t.AddPlayersToGroup("Lobby", New List(Of PlayerObj) From {players(1), players(2)})
                      Assert.Equal({":One", ":Two", ":Three", "[Lobby]", "Lobby:One", "Lobby:Two", "Lobby:Three", "[Hall]", "Hall:One"}, Names(t))
                      ' Removing MAC "1" from Lobby leaves One's row under Hall in place.
                      t.RemovePlayersFromGroup("Lobby", New List(Of String) From {"1"})
                      t.RenameGroup("Hall", "Foyer")
                      t.AddGroup("Bar", New List(Of PlayerObj) From {players(2)})
                      Assert.Equal({":One", ":Two", ":Three", "[Lobby]", "Lobby:Two", "Lobby:Three", "[Foyer]", "Foyer:One", "[Bar]", "Bar:Three"}, Names(t))
                      ' Three is dropped from every group (Lobby and Bar), which leaves Bar as a
                      ' header with no members.
                      t.RemovePlayersFromAllGroups(New List(Of String) From {"3"})
                      t.RemoveGroup("Lobby")
                      Assert.Equal({":One", ":Two", ":Three", "[Foyer]", "Foyer:One", "[Bar]"}, Names(t))
                      ' Deleting player One also removes its row under Foyer, leaving both groups
                      ' empty.
                      t.DeletePlayers(New List(Of PlayerObj) From {players(0)})
                      Assert.Equal({":Two", ":Three", "[Foyer]", "[Bar]"}, Names(t))
                  End Sub)
    End Sub

    <Fact>
    Public Sub UCPlayerTable_PlayersShowDisconnected_UntilTheirStatusIsSet()
        WithTable(Sub(t, players)
                      ' Players start with the disconnected image until a status is set.
                      Assert.Equal(CInt(PlayerTreeViewImageIndexes.DisconnectedRed), t.GetNodeImage("2"))
                      t.SetNodeImage("2", PlayerTreeViewImageIndexes.BlueMessageScreen)
                      Assert.Equal(CInt(PlayerTreeViewImageIndexes.BlueMessageScreen), t.GetNodeImage("2"))
                      ' Populating again keeps the image already set for the MAC.
                      t.Populate(players, New List(Of PlayerDGVObj))
                      Assert.Equal(CInt(PlayerTreeViewImageIndexes.BlueMessageScreen), t.GetNodeImage("2"))
                  End Sub)
    End Sub

    <Fact>
    Public Sub UCPlayerTable_FilterHidesOtherPlayers_AndColumnsFollowTheNameFormat()
        WithTable(Sub(t, players)
                      ' "TW" matches "Two" regardless of case; group headers stay visible even
                      ' when none of their members match, as Hall shows.
                      t.ApplyFilter("TW")
                      Dim shown As New List(Of String)
                      For Each r As DataGridViewRow In t.DataGridView1.Rows
                          ' Names is rebuilt for every row; its order follows the row order, so
                          ' r.Index picks the row's own label.
                          If r.Visible Then shown.Add(Names(t)(r.Index))
                      Next
                      Assert.Equal({":Two", "[Lobby]", "Lobby:Two", "[Hall]"}, shown)

                      t.ShowColumnsByPlayerObjFormat(PlayerObj.FORMAT_IP_ONLY)
                      Assert.False(t.colName.Visible)
                      Assert.True(t.colIP.Visible)
                      ' Row 1 is player Two, showing its IP; row 3 is the Lobby header, which
                      ' shows the group name in the same column.
                      Assert.Equal("127.0.0.2", t.DataGridView1.Rows(1).Cells(t.colIP.Index).FormattedValue)
                      Assert.Equal("Lobby", t.DataGridView1.Rows(3).Cells(t.colIP.Index).FormattedValue)
                  End Sub)
    End Sub

    <Fact>
    Public Sub UCPlayerTable_MenuAsksTheOwner_ForTheSelectedPlayers()
        WithTable(Sub(t, players)
                      Dim deleted As List(Of PlayerObj) = Nothing
                      Dim removedGroup As String = Nothing
                      Dim removed As List(Of PlayerObj) = Nothing
                      AddHandler t.DeletePlayerRequested, Sub(s, l) deleted = l
                      AddHandler t.RemovePlayerFromGroupRequest, Sub(s, g, l)
                                                                     removedGroup = g
                                                                     removed = l
                                                                 End Sub
                      ' Selecting row 0 and then adding row 2 gives a multi-selection of One and
                      ' Three.
                      t.SelectItemByIndex(0)
                      t.DataGridView1.Rows(2).Selected = True
                      ' The menu item does not delete anything itself; it raises
                      ' DeletePlayerRequested with the selected players.
                      t.DeletePlayerToolStripMenuItem.PerformClick()
                      Assert.Equal({players(0), players(2)}, deleted)

                      ' Rows 5 and 7 are Lobby:Two and Hall:One; the request names Lobby and
                      ' carries only Two, so Hall:One's row from another group is left out.
                      t.SelectItemByIndex(5)
                      t.DataGridView1.Rows(7).Selected = True
                      t.RemoveFromGroupToolStripMenuItem.PerformClick()
                      Assert.Equal("Lobby", removedGroup)
                      Assert.Equal({players(1)}, removed)
                  End Sub)
    End Sub

End Class
