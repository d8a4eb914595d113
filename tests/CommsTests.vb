Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports CalviTo
Imports StubPlayer

''' <summary>
''' Player communication through the program's own classes (XAPPManagerComm, TNETLoader, Scanner)
''' against the stand-in player, started in this process on 127.0.0.1. They share PlayerDataObj and
''' the player search ports with the program's tests, so they run in that collection.
''' </summary>
<Collection("Program")>
Public Class CommsTests

    Private Const Serial As String = "00A0B0C0D0E1"

    ' A stand-in player with its own temp folder; the test stops it and deletes the folder.
    Private Shared Function StartPlayer(Optional ip As String = "127.0.0.1", Optional serial As String = Serial, Optional name As String = "Lobby", Optional listenForSearch As Boolean = False) As StandInPlayer
        ' The folder name carries a fresh GUID in "N" format, so separate runs and separate tests
        ' do not share received files. The StandInPlayer constructor creates one subfolder per
        ' file type inside it before Start opens the ports.
        Dim sp As New StandInPlayer(ip, Path.Combine(Path.GetTempPath(), "commstest-" & Guid.NewGuid().ToString("N")), serial, name)
        ' The search listener is off by default, so most tests leave UDP 12885 unbound. Only
        ' PerformScan_FindsTwoPlayers passes True.
        sp.Start(listenForSearch)
        Return sp
    End Function

    Private Shared Sub StopPlayer(sp As StandInPlayer)
        ' Stop closes both TCP listeners and the UDP client. Their accept and receive loops then
        ' throw and end their background threads. After that, the folder is deleted recursively
        ' with everything the player received.
        sp.Stop()
        Directory.Delete(sp.Folder, True)
    End Sub

    Private Shared Function PlayerFor(sp As StandInPlayer) As PlayerObj
        ' The serial goes into MACAddress. The scan tests compare the MAC reported by Scanner with
        ' these same serials.
        Return New PlayerObj With {.IPAddress = sp.IP, .PlayerName = sp.Name, .MACAddress = sp.Serial}
    End Function

    ' Runs one loader command as the program's dialogs do and returns every event up to its completion.
    Private Shared Function RunLoader(cmd As TNETLoader.Commands, args As Object) As List(Of TNETLoader.TLEventObj)
        ' The loader records the player's file list through PlayerDataObj, which needs a data
        ' manager: one is given where there is none, and taken back afterwards.
        Dim pdo = PlayerDataObj.Instance()
        ' Reads the private instance field "dm" by reflection. If that field is renamed, GetField
        ' returns Nothing, and the next line fails with a NullReferenceException before any
        ' command runs.
        Dim dmField = GetType(PlayerDataObj).GetField("dm", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' Records whether this call installs the data manager. The Finally block then clears only
        ' a manager put there here, and leaves one that another test had set.
        Dim given As Boolean = dmField.GetValue(pdo) Is Nothing
        ' The database path is the same temp file on every call, so successive RunLoader calls
        ' share it.
        If given Then pdo.SetData(New DataManagerQS(New CCMServerLib.DBILocal("Data Source=" & Path.Combine(Path.GetTempPath(), "commstest.db"))))
        Dim events As New List(Of TNETLoader.TLEventObj)
        Dim done As New ManualResetEvent(False)
        Dim loader As New TNETLoader()
        ' The handler keeps every event, not only the completion. Callers later search the list
        ' for ET_smart_get_files_700 or ET_get_sync_results. The list is locked while adding.
        loader.SetTLEventHandler(Sub(eo)
                                     SyncLock events
                                         events.Add(eo)
                                     End SyncLock
                                     ' Only ETOperationComplete releases the wait. Events that
                                     ' arrive before it are already in the list when RunLoader
                                     ' returns.
                                     If eo.EventType = TNETLoader.TLEventType.ETOperationComplete Then done.Set()
                                 End Sub)
        Try
            ' False means the loader did not accept the command. The test then fails here instead
            ' of waiting 30 s for a completion that cannot come.
            Assert.True(loader.PerformAction(cmd, args))
            ' WaitOne returns False after 30 s, so a loader that never completes fails the test
            ' with this message instead of hanging it.
            Assert.True(done.WaitOne(30000), "no completion event")
        Finally
            ' Nothing is passed because the test does not wait for the close callback.
            ' Close_WithoutAnyCommand_CallsBack checks that callback separately.
            loader.Close(Nothing)
            ' This runs even when an assertion above fails, so the shared PlayerDataObj instance
            ' is not left holding this call's data manager.
            If given Then dmField.SetValue(pdo, Nothing)
        End Try
        Return events
    End Function

    Private Shared Function Completion(events As List(Of TNETLoader.TLEventObj)) As TNETLoader.CompleteStatus
        ' Last picks the final completion event. Enumerable.Last throws InvalidOperationException
        ' when none matches, but RunLoader returns only after one arrived.
        Return CType(events.Last(Function(e) e.EventType = TNETLoader.TLEventType.ETOperationComplete).EventTypeData, TNETLoader.CompleteStatus)
    End Function

    ' True inside the test run's own network namespace (test.sh): only loopback and 192.168.77.0/24.
    Private Shared Function InTestNamespace() As Boolean
        ' Collects every IPv4 unicast address on every interface of the machine.
        Dim ips = NetworkInformation.NetworkInterface.GetAllNetworkInterfaces().
            SelectMany(Function(n) n.GetIPProperties().UnicastAddresses).
            Where(Function(a) a.Address.AddressFamily = AddressFamily.InterNetwork).Select(Function(a) a.Address.ToString()).ToList()
        Return ips.Contains("192.168.77.1") AndAlso ips.All(Function(ip) ip.StartsWith("127.") OrElse ip.StartsWith("192.168.77."))
    End Function

    <Fact>
    Public Sub SendCommand_GetsThePlayersReply()
        Dim sp = StartPlayer()
        Try
            Dim reply As String = "", err As String = ""
            Assert.True(XAPPManagerComm.SendCommand("127.0.0.1", MP80Command.Format(PlayerFor(sp), "GET_SERIAL_NUMBER"), reply, err, 12889))
            Assert.Equal(Serial, reply)
        Finally
            StopPlayer(sp)
        End Try
    End Sub

    <Fact>
    Public Sub LoadPlay_UploadsBothFilesAndThePlaylistAndStartsIt()
        Dim sp = StartPlayer()
        Dim src As String = Path.Combine(Path.GetTempPath(), "commstest-src-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(src)
        Try
            Dim video As Byte() = Enumerable.Range(0, 20000).Select(Function(i) CByte(i Mod 251)).ToArray()
            File.WriteAllBytes(Path.Combine(src, "clip.mp4"), video)
            File.WriteAllBytes(Path.Combine(src, "photo.jpg"), {1, 2, 3})
            Dim p = PlayerFor(sp)
            ' The playlist name becomes the file name on the player. The asserts below read
            ' "playlist/lobby.pl" and expect PLAY_QS_PLAYLIST(lobby.pl).
            p.PlayList = New PlayListObj With {.PlayListName = "lobby.pl"}
            p.PlayList.PlayList.Add(New PlaylistItem With {.FileName = Path.Combine(src, "clip.mp4"), .Type = PlaylistItem.PlaylistItemType.pliVideo})
            ' Duration 5 applies to the picture entry only. The video entry sets none.
            p.PlayList.PlayList.Add(New PlaylistItem With {.FileName = Path.Combine(src, "photo.jpg"), .Type = PlaylistItem.PlaylistItemType.pliImage, .Duration = 5})

            Dim events = RunLoader(TNETLoader.Commands.load_play, New TNETLoader.args_load_play With {.players = New List(Of PlayerObj) From {p}})

            Assert.Equal(0, Completion(events).errorCount)
            Assert.Equal(video, File.ReadAllBytes(Path.Combine(sp.Folder, "video", "clip.mp4")))
            Assert.Equal(New Byte() {1, 2, 3}, File.ReadAllBytes(Path.Combine(sp.Folder, "picture", "photo.jpg")))
            Dim playlist As String = File.ReadAllText(Path.Combine(sp.Folder, "playlist", "lobby.pl"))
            Assert.Contains("ENTRY1 = VIDEO, clip.mp4", playlist)
            Assert.Contains("ENTRY2 = PICTURE, photo.jpg", playlist)
            ' sp.Log holds each command with its "[...]" and "qsCommand:" prefixes already
            ' removed, so this exact text must be present.
            Assert.Contains("PLAY_QS_PLAYLIST(lobby.pl)", sp.Log)
            ' StartupItem holds the SET_STARTUP_ITEM argument exactly as the loader sent it.
            Assert.Equal("1,lobby.pl", sp.StartupItem)
        Finally
            StopPlayer(sp)
            Directory.Delete(src, True)
        End Try
    End Sub

    <Fact>
    Public Sub SmartGetFiles_ListsThePlayersFiles_ThenQuickDeleteRemovesThem()
        Dim sp = StartPlayer()
        Try
            ' New Byte(99) {} has 100 elements, since VB gives the upper bound. That is the 100
            ' checked below. b.mp3 gets 10 bytes.
            File.WriteAllBytes(Path.Combine(sp.Folder, "video", "a.mp4"), New Byte(99) {})
            File.WriteAllBytes(Path.Combine(sp.Folder, "music", "b.mp3"), New Byte(9) {})
            Dim p = PlayerFor(sp)

            Dim events = RunLoader(TNETLoader.Commands.smart_get_files_700, New TNETLoader.args_smart_get_files With {.player = p, .mac = p.MACAddress})
            Assert.Equal(0, Completion(events).errorCount)
            Dim listed = CType(events.Single(Function(e) e.EventType = TNETLoader.TLEventType.ET_smart_get_files_700).EventTypeData, TNETLoader.ed_smart_get_files_700)
            ' Single requires exactly one media list for the one player queried.
            Dim files As SmartFileList = listed.mediaLists.Single().filesOnPlayer
            Assert.Equal({"a.mp4", "b.mp3"}, files.List.Select(Function(f) f.Name).OrderBy(Function(n) n))
            Assert.Equal(100L, files.List.Single(Function(f) f.Name = "a.mp4").Size)

            ' The listed files reach quick_delete_files through the player's Tag.
            p.Tag = files
            events = RunLoader(TNETLoader.Commands.quick_delete_files, New TNETLoader.args_quick_delete_files With {.player = p})
            Assert.Equal(0, Completion(events).errorCount)
            Assert.Empty(Directory.GetFiles(sp.Folder, "*", SearchOption.AllDirectories))
        Finally
            StopPlayer(sp)
        End Try
    End Sub

    <Fact>
    Public Sub StopPlay_StopsThePlayer()
        Dim sp = StartPlayer()
        Try
            ' Called directly, without a socket. This sets webState to 1 and webItem to the layout
            ' name, so stop_play has something to stop.
            sp.Execute("qsCommand:PLAY_QS_LAYOUT(lobby_config.json)")
            Dim events = RunLoader(TNETLoader.Commands.stop_play, New TNETLoader.StatusData With {.players = New List(Of PlayerObj) From {PlayerFor(sp)}})
            Assert.Equal(0, Completion(events).errorCount)
            ' STATUS begins with videoState, videoType, videoItem, webState and webItem. After
            ' STOP_ALL these are 0, 0, "", 0 and "", which gives "0,0,,0,,".
            Assert.StartsWith("0,0,,0,,", sp.Execute("STATUS"))
        Finally
            StopPlayer(sp)
        End Try
    End Sub

    <Fact>
    Public Sub SetTimeZone_ReachesThePlayer()
        Dim sp = StartPlayer()
        Try
            Dim events = RunLoader(TNETLoader.Commands.set_time_zone, New TNETLoader.args_set_time_zone With {.players = New List(Of PlayerObj) From {PlayerFor(sp)}, .timezoneID = "Europe/Berlin"})
            Assert.Equal(0, Completion(events).errorCount)
            Assert.Equal("Europe/Berlin", sp.TimeZoneId)
        Finally
            StopPlayer(sp)
        End Try
    End Sub

    ' The completion handler starts the next command at once, as a dialog does on completion; the
    ' loader must not still report itself busy then.
    <Fact>
    Public Sub SetItem_StartedFromGetItemCompletion_IsAccepted()
        ' This loader is built by hand instead of through RunLoader. That way the completion
        ' handler can start a second command on the same instance.
        Dim sp = StartPlayer()
        Dim loader As New TNETLoader()
        Try
            Dim p = PlayerFor(sp)
            Dim got As New List(Of String), accepted As Boolean = False
            Dim done As New ManualResetEvent(False)
            loader.SetTLEventHandler(Sub(eo)
                                         If eo.EventType <> TNETLoader.TLEventType.ETOperationComplete Then Return
                                         Dim cs = CType(eo.EventTypeData, TNETLoader.CompleteStatus)
                                         ' The completion data names its command with the enum's
                                         ' ToString text, which tells get_item's completion apart
                                         ' from set_item's.
                                         If cs.CommandName = TNETLoader.Commands.get_item.ToString Then
                                             got = CType(cs.Tag, List(Of String))
                                             Dim setArgs As New TNETLoader.args_set_item With {.player = p}
                                             setArgs.commands.Add(New TNETLoader.SetItemCommand("SET_NAME", "Foyer"))
                                             ' PerformAction is called from inside get_item's
                                             ' completion handler. This is exactly the moment when
                                             ' a loader still marked busy would refuse.
                                             accepted = loader.PerformAction(TNETLoader.Commands.set_item, setArgs)
                                             ' On refusal the wait is released at once. The test
                                             ' then fails on the accepted assertion instead of
                                             ' timing out after 20 s.
                                             If Not accepted Then done.Set()
                                         Else
                                             ' Any other completion, which here is set_item's,
                                             ' ends the wait.
                                             done.Set()
                                         End If
                                     End Sub)
            Dim getArgs As New TNETLoader.args_get_item With {.player = p}
            getArgs.commands.AddRange({"GET_NAME", "GET_DESCRIPTION"})
            ' Set before get_item starts, so GET_DESCRIPTION returns it.
            sp.Description = "Front desk"
            Assert.True(loader.PerformAction(TNETLoader.Commands.get_item, getArgs))
            Assert.True(done.WaitOne(20000))
            ' The replies come back in the order the commands were added.
            Assert.Equal({"Lobby", "Front desk"}, got)
            Assert.True(accepted, "set_item was refused as busy")
            Assert.Equal("Foyer", sp.Name)
        Finally
            loader.Close(Nothing)
            StopPlayer(sp)
        End Try
    End Sub

    <Fact>
    Public Sub PlayerSyncMode_IsSetAndReadBack()
        Dim sp = StartPlayer()
        Try
            Dim p = PlayerFor(sp)
            p.Tag = "client,true"
            Dim events = RunLoader(TNETLoader.Commands.set_player_sync_mode, New TNETLoader.args_set_player_sync_mode With {.players = New List(Of PlayerObj) From {p}})
            Assert.Equal(0, Completion(events).errorCount)
            events = RunLoader(TNETLoader.Commands.get_player_sync_mode, New TNETLoader.args_get_player_sync_mode With {.players = New List(Of PlayerObj) From {p}})
            ' Single requires exactly one ET_get_sync_results event for the one player.
            Dim results = CType(events.Single(Function(e) e.EventType = TNETLoader.TLEventType.ET_get_sync_results).EventTypeData, TNETLoader.ed_get_sync_results)
            Assert.Equal("client,true", results.syncResults.Single().ResultMessage)
        Finally
            StopPlayer(sp)
        End Try
    End Sub

    <Fact>
    Public Sub IdleLoop_StatusPollReportsThePlayingItem()
        Dim sp = StartPlayer()
        Dim loader As New TNETLoader()
        Try
            File.WriteAllText(Path.Combine(sp.Folder, "playlist", "lobby.pl"), "[Control]" & vbCrLf & "[List]" & vbCrLf & "ENTRY1 = VIDEO, clip.mp4, xleft=0" & vbCrLf)
            sp.Execute("qsCommand:PLAY_QS_PLAYLIST(lobby.pl)")
            Dim status As TNETLoader.IdleStatus = Nothing
            Dim got As New ManualResetEvent(False)
            loader.SetIdleLoopStatusHandler(Sub(eo)
                                                status = CType(eo.EventTypeData, TNETLoader.IdleStatus)
                                                got.Set()
                                            End Sub)
            ' The idle loop is started by command name as a string rather than through the
            ' Commands enum. hotPlayerIP is left empty.
            Assert.True(loader.PerformAction("START_IDLE_LOOP", New TNETLoader.IdleLoopData With {.players = New List(Of PlayerObj) From {PlayerFor(sp)}, .hotPlayerIP = ""}))
            ' The first status event is enough. The handler stores each one it receives.
            Assert.True(got.WaitOne(15000))
            ' The STATUS reply carries videoState 1 and the item clip.mp4, which the loader
            ' reports as PSVideoOn with VideoFile clip.mp4.
            Assert.Equal(TNETLoader.TLPlayerState.PSVideoOn, status.PlayerState)
            Assert.Equal("clip.mp4", status.VideoFile)
        Finally
            loader.Close(Nothing)
            StopPlayer(sp)
        End Try
    End Sub

    ' A load whose publish folder is missing ends as a failed command, not by ending the program.
    <Fact>
    Public Sub LoadScheduler_WithoutItsPublishFolder_FailsWithAnError()
        Dim sp = StartPlayer()
        Try
            ' The publish folder is a fresh GUID path that is never created.
            Dim events = RunLoader(TNETLoader.Commands.load_scheduler, New TNETLoader.args_load_scheduler With {
                .players = New List(Of PlayerObj) From {PlayerFor(sp)}, .VideosToCopy = New List(Of String),
                .ImagesToCopy = New List(Of String), .MusicToCopy = New List(Of String),
                .schedulePublishDir = Path.Combine(Path.GetTempPath(), "commstest-missing-" & Guid.NewGuid().ToString("N"))})
            Assert.NotEqual(0, Completion(events).errorCount)
            ' The final event's message must name Html.
            Assert.Contains("Html", events.Last().Message)
            ' No PLAY_QS_SCHEDULE reached the player, so the failure ends the load before anything
            ' is played.
            Assert.DoesNotContain(sp.Log, Function(c) c.StartsWith("PLAY_QS_SCHEDULE"))
        Finally
            StopPlayer(sp)
        End Try
    End Sub

    ' "No update needed" must not report an update as available.
    <Fact>
    Public Sub UpdateCheck_PlayerNewerThanUpdate_ReportsNoUpdate()
        Dim sp = StartPlayer()
        Dim xml As String = Path.Combine(Path.GetTempPath(), "commstest-update-" & Guid.NewGuid().ToString("N") & ".xml")
        Try
            ' The player reports 2.0.1, while the update file offers 1.9.0.
            sp.Version = "2.0.1"
            File.WriteAllText(xml, "<root><Package Type=""Application"" Version=""1.9.0"" Url=""http://127.0.0.1/app.apk""/></root>")
            ' AbsoluteUri turns the temp path into a file: URI, so the update description is read
            ' from disk and needs no web server.
            Dim events = RunLoader(TNETLoader.Commands.update_player_app, New TNETLoader.args_update_player_app With {.player = PlayerFor(sp), .UpdateFileAddress = New Uri(xml).AbsoluteUri, .bCheckForUpdateOnly = True})
            Dim result = CType(Completion(events).Tag, TNETLoader.ct_update_xapp_manager)
            ' Here the version "2.0.1" is reported as the number 201.
            Assert.Equal(201, result.PlayerVersion)
            Assert.False(result.bUpdateAvailable)
        Finally
            StopPlayer(sp)
            File.Delete(xml)
        End Try
    End Sub

    ' An accepted command that no branch runs still ends, with an error.
    <Fact>
    Public Sub UploadFiles_EndsWithAnError()
        ' Default arguments with no players. The loader still accepts the command, since RunLoader
        ' asserts that PerformAction returned True.
        Dim events = RunLoader(TNETLoader.Commands.upload_files, New TNETLoader.args_upload_files())
        Assert.NotEqual(0, Completion(events).errorCount)
    End Sub

    ' A loader that never ran a command still ends and calls back when closed: the program waits
    ' for that call to end.
    <Fact>
    Public Sub Close_WithoutAnyCommand_CallsBack()
        Dim closed As New ManualResetEvent(False)
        Dim loader As New TNETLoader()
        ' Close is called on a loader that never ran a command. The callback only signals the
        ' event the test waits on.
        loader.Close(Sub() closed.Set())
        Assert.True(closed.WaitOne(5000))
    End Sub

    ' The reply is everything the player writes until it closes, even across separate writes.
    <Fact>
    Public Sub SendCommand_ReadsTheReplyUntilThePlayerCloses()
        ' Port 0 lets the system pick a free port, which is then read back from LocalEndpoint.
        Dim server As New TcpListener(IPAddress.Loopback, 0)
        server.Start()
        Dim port As Integer = CType(server.LocalEndpoint, IPEndPoint).Port
        Dim t As New Thread(Sub()
                                Using c = server.AcceptTcpClient(), s = c.GetStream()
                                    Dim buf(255) As Byte
                                    ' Reads the command once before answering.
                                    s.Read(buf, 0, buf.Length)
                                    ' The reply goes out as two writes 300 ms apart, "AB" then
                                    ' "CD". Leaving the Using block closes the connection, and
                                    ' that close ends the reply.
                                    s.Write({65, 66}, 0, 2)
                                    s.Flush()
                                    Thread.Sleep(300)
                                    s.Write({67, 68}, 0, 2)
                                End Using
                            End Sub)
        t.Start()
        Try
            Dim reply As String = "", err As String = ""
            Assert.True(XAPPManagerComm.SendCommand("127.0.0.1", "qsCommand:STATUS", reply, err, port))
            ' "ABCD" shows that SendCommand joins everything received until the close, not only
            ' the first read.
            Assert.Equal("ABCD", reply)
        Finally
            ' Joined before the listener stops, so the server thread has finished writing and
            ' closing.
            t.Join()
            server.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub SendCommand_ToAPortWhereNothingListens_FailsWithAnError()
        ' A listener on port 0 is started and stopped again to find a port with nothing listening
        ' on it.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim reply As String = "", err As String = ""
        ' TcpClientWithTimeout lets the refused connection surface as a SocketException.
        Assert.Throws(Of SocketException)(Function() New TcpClientWithTimeout("127.0.0.1", port, 2000).Connect())
        ' SendCommand does not throw on the same refusal. It returns False and fills err.
        Assert.False(XAPPManagerComm.SendCommand("127.0.0.1", "qsCommand:STATUS", reply, err, port))
        Assert.NotEqual("", err)
    End Sub

    ' An address on the namespace's link that nobody holds never answers: the connect gives up
    ' after its timeout instead of hanging.
    <Fact>
    Public Sub TcpClientWithTimeout_ThrowsWhenNoAnswerComesInTime()
        ' Outside the test namespace the address could belong to a real host, so the test returns
        ' early.
        If Not InTestNamespace() Then Return
        Dim sw = Stopwatch.StartNew()
        ' 700 ms connect timeout to an unused address on the namespace's link.
        Assert.Throws(Of TimeoutException)(Function() New TcpClientWithTimeout("192.168.77.9", 12889, 700).Connect())
        ' The range from 600 to 5000 ms allows timer slack, but rejects both an immediate failure
        ' and a hang.
        Assert.InRange(sw.ElapsedMilliseconds, 600, 5000)
    End Sub

    ' The search broadcasts on the namespace's link; both stand-ins answer from their own
    ' addresses, and a short, malformed reply before a good one does not end the search.
    <Fact>
    Public Sub PerformScan_FindsTwoPlayers()
        If Not InTestNamespace() Then Return
        Dim a = StartPlayer("127.0.0.1", "00A0B0C0D0A1", "First", True)
        Dim b = StartPlayer("127.0.0.2", "00A0B0C0D0B2", "Second", True)
        Try
            ' Scans for 1500 ms with an empty group.
            Dim found = New Scanner().PerformScan(1500, "")
            ' Only these two serials are kept, so any other answer on the link is ignored. Each
            ' entry joins the serial, the name and the reply's source address, and the list is
            ' sorted before comparing.
            Assert.Equal({"00A0B0C0D0A1|First|127.0.0.1", "00A0B0C0D0B2|Second|127.0.0.2"},
                         found.Where(Function(f) f.MAC.StartsWith("00A0B0C0D0A") OrElse f.MAC.StartsWith("00A0B0C0D0B")).Select(Function(f) f.MAC & "|" & f.PlayerLabel & "|" & f.Ip).OrderBy(Function(s) s))
        Finally
            StopPlayer(a)
            StopPlayer(b)
        End Try
    End Sub

    <Fact>
    Public Sub PerformScan_KeepsListeningAfterAShortReply()
        If Not InTestNamespace() Then Return
        Using responder As New UdpClient()
            responder.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
            ' Binds Scanner.SEARCH_PORT_SEND with ReuseAddress, so this responder receives the
            ' search that PerformScan sends.
            responder.Client.Bind(New IPEndPoint(IPAddress.Any, Scanner.SEARCH_PORT_SEND))
            Dim t As New Thread(Sub()
                                    Dim from As New IPEndPoint(IPAddress.Any, 0)
                                    responder.Receive(from)
                                    ' The first reply has a serial but no name field. The second
                                    ' is well formed, with the name "Third".
                                    For Each r In {"QSPlayer:00A0B0C0D0C3", "QSPlayer:00A0B0C0D0C4:Third"}
                                        Dim bytes = Text.Encoding.ASCII.GetBytes(r)
                                        responder.Send(bytes, bytes.Length, from)
                                        Thread.Sleep(50)
                                    Next
                                End Sub)
            t.Start()
            Dim found = New Scanner().PerformScan(1500, "")
            ' Joined after the scan, so both replies are sent before the Using block disposes the
            ' responder.
            t.Join()
            ' Single would throw if the short reply had also produced an entry with a matching
            ' serial. The test thus checks that the short reply was dropped and that the search
            ' went on to the well-formed one.
            Assert.Equal("Third", found.Single(Function(f) f.MAC.StartsWith("00A0B0C0D0C")).PlayerLabel)
        End Using
    End Sub

End Class
