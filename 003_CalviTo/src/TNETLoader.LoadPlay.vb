' Loads media and playlists onto networked players, deletes files from them, and reads or sets
' their sync mode, reporting progress and results through TLEvent notifications. Load/play handles
' the players one after another: it reads each player's existing files, works out which local
' files must be uploaded, sends them in one upload, and then sends commands to start and persist
' the playlist or layout. Errors for one player are added to a shared error list and the loop
' moves on to the next player; cancellation ends the whole run early. The sync-mode routines fan
' commands out to BackgroundWorker threads and use the shared syncCommandEvent countdown to wait
' until every player has answered.
Imports System.Threading
Imports System.IO
Imports System.Collections.Concurrent
Imports EncryptionClassLibrary.CLEncrypt
Imports LayoutLib

Partial Public Class TNETLoader

    ''' <summary>
    ''' Runs the whole load/play job. A player that fails at any step is skipped with Continue For
    ''' after its error goes into error_list, and the size of that list decides the final
    ''' "successful" or "failed" completion event. A cancel returns at once, so no final summary or
    ''' idle-loop reset is sent.
    ''' </summary>
    Private Sub run_load_play_Android(ByVal obj As args_load_play)

        Dim errorMessage As String = ""

        Dim sourceInfo As FileInfo

        Dim serverfilename As String

        Dim targetInfo As FileInfo

        ' Per-player working lists. sendfilelist holds candidate uploads, smartList1 the files
        ' already on the player, smartList2 the playlist entry names, smartList3 playlist files
        ' missing locally, and files_to_load the uploads that remain after comparison.
        ' files_to_delete is cleared but never filled here.
        Dim sendfilelist As New SmartFileList
        Dim smartList1 As New SmartFileList
        Dim files_to_delete As New SmartFileList
        Dim smartList2 As New SmartFileList
        Dim files_to_load As New SmartFileList
        Dim smartList3 As New SmartFileList
        Dim error_list As New List(Of String)

        Dim TotalProcessCount As Integer
        Dim CurrentProcessCount As Integer
        Dim iCount As Integer

        With obj

            Dim players = .players
            ' Each player gets a band of 100 progress units. For example, with 3 players the total
            ' is 300 and the second player reports 110 and 120 at its checkpoints.
            TotalProcessCount = players.Count * 100
            CurrentProcessCount = 0
            RaiseET_command_progress(1, TotalProcessCount)

            For Each pl In players

                CurrentProcessCount += 1
                ' The lists are reused across players, so they are emptied before every player
                ' after the first so that no names or sizes carry over.
                If CurrentProcessCount > 1 Then
                    sendfilelist.Clear()
                    smartList1.Clear()
                    files_to_delete.Clear()
                    smartList2.Clear()
                    files_to_load.Clear()
                    smartList3.Clear()
                End If

                If pl.PlayerName.Length Then
                    RaiseTLEvent(TLEventType.ETMessage, pl, "Loading player " & pl.PlayerName & "(" & pl.IPAddress & ") ...", Nothing)
                Else
                    RaiseTLEvent(TLEventType.ETMessage, pl, "Loading player " & pl.IPAddress & " ...", Nothing)
                End If

                Dim use_hdd_for_upload = True

                '============================================
                Dim args As New args_smart_get_files
                args.forceUpdate = False         ' do not require but set forceUpdate
                If pl.InSync = False Then        ' if out of sync force an update
                    args.forceUpdate = True
                End If
                args.mac = pl.MACAddress
                args.player = pl

                Dim ed As New ed_smart_get_files_700
                ' Reads the player's current file lists into ed; a failure skips only this player,
                ' while a -1 result stops the whole run as a cancel.
                Dim retVal = _run_smart_get_files_Android(args, use_hdd_for_upload, ed)


                If retVal = False Then
                    RaiseTLErrorEvent(pl, "ERROR: Failed to get existing files on player", error_list)
                    Continue For
                ElseIf retVal = -1 Then
                    RaiseTLEvent(TLEventType.ETOperationComplete, pl, "ERROR: Operation canceled", New CompleteStatus(1, True))
                    Return
                End If

                Dim freeSpace As Long = 0

                ' Only the first media list whose mediaTypeIndex is 2 or 3 supplies the existing
                ' files and free space. If none matches, freeSpace stays 0, and the space check
                ' further down then rejects any upload.
                For Each md In ed.mediaLists
                    If md.mediaTypeIndex = 2 OrElse md.mediaTypeIndex = 3 Then
                        smartList1 = md.filesOnPlayer
                        freeSpace = md.freeSpace
                        Exit For
                    End If
                Next

                ' assemble list of playlist files with one for each media file
                ' duplicate media files are ignored
                Dim playlist_files_by_name As New Dictionary(Of String, PlaylistItem)

                ' Every playlist entry adds its short name to smartList2, which is used for the
                ' playlist listing and decides whether a playlist is sent. Only ordinary media
                ' entries whose directory part is not "player:" become upload candidates, and the
                ' dictionary keys on short name, so a second file with the same name in another
                ' folder is ignored.
                For Each playListItem As PlaylistItem In pl.PlayList.PlayList

                    Select Case playListItem.Type
                        Case PlaylistItem.PlaylistItemType.pliChannelBrowser, PlaylistItem.PlaylistItemType.pliPlayList
                            Dim shortname As String = playListItem.FileName
                            smartList2.Add(shortname, 0)
                            Continue For

                        Case Else

                            Dim longname As String = playListItem.FileName
                            Dim short_name As String = Path.GetFileName(longname)
                            If Path.GetDirectoryName(longname) <> "player:" Then
                                If Not playlist_files_by_name.ContainsKey(short_name) Then  ' do not add duplicates to playlist
                                    playlist_files_by_name.Add(short_name, playListItem)
                                End If
                            End If
                            smartList2.Add(short_name, 0)
                            Continue For
                    End Select

                Next

                '===============================================
                ' now process any transcoded video layover items
                ' videos items go on playlist but may or may not go on files to load
                For Each file In .VideosToCopy
                    Dim item As New PlaylistItem
                    item.FileName = file
                    item.Type = PlaylistItem.PlaylistItemType.pliVideo
                    Dim short_name As String = Path.GetFileName(file)
                    If Not playlist_files_by_name.ContainsKey(short_name) Then  ' do not add duplicates to playlist
                        playlist_files_by_name.Add(short_name, item)
                    End If
                Next

                For Each file In .ImagesToCopy
                    Dim item As New PlaylistItem
                    item.FileName = file
                    item.Type = PlaylistItem.PlaylistItemType.pliImage
                    Dim short_name As String = Path.GetFileName(file)
                    If Not playlist_files_by_name.ContainsKey(short_name) Then  ' do not add duplicates to playlist
                        playlist_files_by_name.Add(short_name, item)
                    End If
                Next

                For Each file In .MusicToCopy
                    Dim item As New PlaylistItem
                    item.FileName = file
                    item.Type = PlaylistItem.PlaylistItemType.pliMusic
                    Dim short_name As String = Path.GetFileName(file)
                    If Not playlist_files_by_name.ContainsKey(short_name) Then  ' do not add duplicates to playlist
                        playlist_files_by_name.Add(short_name, item)
                    End If
                Next

                ' now process all the playlist items
                For Each plEntry As KeyValuePair(Of String, PlaylistItem) In playlist_files_by_name

                    ' Cancellation is checked once for each candidate file, before it is inspected
                    ' or copied.
                    If IsCanceled() Then
                        RaiseTLEvent(TLEventType.ETOperationComplete, pl, "ERROR: Operation canceled", New CompleteStatus(1, True))
                        Return
                    End If

                    Dim item = plEntry.Value

                    Select Case item.Type

                        Case PlaylistItem.PlaylistItemType.pliChannelBrowser, PlaylistItem.PlaylistItemType.pliPlayList
                            ' skip for now

                        Case Else

                            sourceInfo = New FileInfo(item.FileName)
                            ' A file missing on this computer is not uploaded. Its full path goes
                            ' into smartList3 so that, after the loop, it can be checked against
                            ' what the player already holds.
                            If sourceInfo.Exists = False Then
                                smartList3.Add(item.FileName, 0)
                                Continue For
                            End If

                            Dim file As New SmartFileItem(sourceInfo.FullName, sourceInfo.Length)
                            ' The Tag records the media type, and the code uses it twice: to match
                            ' against the player's existing files and to choose the upload type.
                            ' Any type that is not image or music is tagged as video.
                            If item.Type = PlaylistItem.PlaylistItemType.pliImage Then
                                file.Tag = ExistingListObj.MP500FileTypes.Picture
                            ElseIf item.Type = PlaylistItem.PlaylistItemType.pliMusic Then
                                file.Tag = ExistingListObj.MP500FileTypes.Audio
                            Else
                                file.Tag = ExistingListObj.MP500FileTypes.Video
                            End If

                            sendfilelist.Add(file)

                            ' When server copying is on, the file is copied into serverFilePath
                            ' unless a file of the same name and length is already there. A copy
                            ' failure is logged and moves on to the next candidate, but the file
                            ' stays in sendfilelist.
                            If .serverCopyFiles = True Then
                                serverfilename = obj.serverFilePath & "\" & sourceInfo.Name
                                targetInfo = New FileInfo(serverfilename)
                                If targetInfo.Exists = False OrElse targetInfo.Length <> sourceInfo.Length Then
                                    Try
                                        RaiseTLEvent(TLEventType.ETMessage, pl, "Copying: " & item.FileName, Nothing)
                                        System.IO.File.Copy(item.FileName, serverfilename, True)
                                    Catch ex As Exception
                                        RaiseTLErrorEvent(pl, "ERROR: File copy error, " + item.FileName, error_list)
                                        Continue For
                                    End Try
                                End If

                            End If

                    End Select

                Next

                RaiseET_command_progress((CurrentProcessCount - 1) * 100 + 10, TotalProcessCount)


                ' For template layouts, every top-level file in the published Html and Playlist
                ' folders is added as a candidate. Subfolders are not scanned.
                If pl.TemplateEnabled Then
                    Dim baseDir = obj.LayoutPublishDir

                    Dim di = New DirectoryInfo(baseDir & "\Html")
                    For Each file In di.GetFiles("*.*", SearchOption.TopDirectoryOnly)

                        Dim file1 As New SmartFileItem(file.FullName, file.Length)
                        file1.Tag = ExistingListObj.MP500FileTypes.Browser
                        sendfilelist.Add(file1)
                    Next

                    di = New DirectoryInfo(obj.LayoutPublishDir & "\Playlist")
                    For Each file In di.GetFiles("*.*", SearchOption.TopDirectoryOnly)
                        Dim file1 As New SmartFileItem(file.FullName, file.Length)
                        file1.Tag = ExistingListObj.MP500FileTypes.Playlist
                        sendfilelist.Add(file1)
                    Next

                End If

                RaiseET_command_progress((CurrentProcessCount - 1) * 100 + 20, TotalProcessCount)

                ' A missing local file is fatal for this player only if it is also absent from the
                ' player's existing list. If every missing file is already on the player, only
                ' warnings are shown and the load goes on.
                If smartList3.Count Then
                    Dim not_in_list As SmartFileList = smartList3.NotInThisList(smartList1, True, True)
                    If not_in_list.Count Then
                        For Each file In not_in_list.List
                            RaiseTLErrorEvent(pl, "ERROR: File not found and cannot be loaded to player, " + file.FullName, error_list)
                        Next
                        Continue For
                    Else
                        For Each file In smartList3.List
                            RaiseTLEvent(TLEventType.ETMessage, pl, "Warning! File not found on computer, but exists on player, " + file.FullName, Nothing)
                        Next

                    End If

                End If


                '============================================================
                ' determine files to load and delete
                ' delete will be done in a separate operation

                RaiseTLEvent(TLEventType.ETMessage, pl, vbCrLf + MakePlayList(smartList2), Nothing)

                ' The playlist XML is built before the upload and sent inline as the playlist
                ' item's content.
                Dim playlistXML = MakeTNETPlayList(pl.PlayList, 0, 0, 100, 100, obj.bDoNotLoop, pl.PlayList.PlayListName)

                ' A candidate is skipped only when the player already has a file with the same
                ' name, type tag and size. Files ending in ".html" or ".json" are always re-sent,
                ' and the comparison is case-sensitive, so ".HTML" can be skipped. For example,
                ' clip.mp4 of 5000 bytes, tagged Video on both sides, is not uploaded again.
                For Each file As SmartFileItem In sendfilelist.List


                    'skip smartlist files only if already on player with same content

                    Dim use_file = True

                    For Each item As SmartFileItem In smartList1.List

                        If file.Name = item.Name Then
                            Dim typ1 As Integer = CType(file.Tag, Integer)
                            Dim typ2 As Integer = CType(item.Tag, Integer)
                            If typ1 = typ2 Then
                                If file.Size = item.Size Then
                                    Dim ext As String = Path.GetExtension(file.Name)

                                    If ext = ".html" OrElse ext = ".json" Then
                                        Exit For  ' if html file always use it
                                    Else
                                        use_file = False
                                    End If

                                    Exit For
                                End If
                            End If
                        End If

                    Next

                    If use_file Then files_to_load.Add(file)

                Next

                RaiseTLEvent(TLEventType.ETMessage, pl, MakeDownloadList(files_to_load), Nothing)

                ' The total upload size divided by 1000 must not exceed freeSpace minus a 200000
                ' margin. For example, 300,000,000 bytes gives 300000, which needs freeSpace of at
                ' least 500000. The check is skipped when nothing needs uploading.
                If files_to_load.Count AndAlso files_to_load.TotalFileSize() / 1000 > freeSpace - 200000 Then
                    RaiseTLErrorEvent(pl, "ERROR: Not enough free space to load files, please use File Manager to delete old files", error_list)
                    Continue For
                End If

                ' The upload and start commands run only if there are files to load or playlist
                ' entries. Otherwise the code goes straight to the "Playlist started" events
                ' without contacting the player.
                If files_to_load.Count > 0 OrElse smartList2.Count > 0 Then

                    ' load files

                    Dim upload_command As New XmSendFile

                    Dim fileList As New List(Of XmSendFile.SendFileItem)


                    ' load files first
                    For Each item In files_to_load.List
                        ' An untagged item defaults to video, and each ExistingListObj type is
                        ' mapped to the matching send type.
                        Dim typ As ExistingListObj.MP500FileTypes = ExistingListObj.MP500FileTypes.Video

                        If IsNothing(item.Tag) = False Then typ = CType(item.Tag, ExistingListObj.MP500FileTypes)
                        Dim sndtyp As XmSendFile.SendFileTypes = XmSendFile.SendFileTypes.video
                        If typ = ExistingListObj.MP500FileTypes.Browser Then
                            sndtyp = XmSendFile.SendFileTypes.html
                        ElseIf typ = ExistingListObj.MP500FileTypes.Audio Then
                            sndtyp = XmSendFile.SendFileTypes.music
                        ElseIf typ = ExistingListObj.MP500FileTypes.Picture Then
                            sndtyp = XmSendFile.SendFileTypes.picture
                        ElseIf typ = ExistingListObj.MP500FileTypes.Playlist Then
                            sndtyp = XmSendFile.SendFileTypes.playlist
                        ElseIf typ = ExistingListObj.MP500FileTypes.Video Then
                            sndtyp = XmSendFile.SendFileTypes.video
                        End If
                        Dim fileItem = New XmSendFile.SendFileItem(item.FullName, sndtyp)
                        fileList.Add(fileItem)
                    Next

                    ' send playlist
                    If smartList2.Count Then
                        Dim fileItem = New XmSendFile.SendFileItem(pl.PlayList.PlayListName, XmSendFile.SendFileTypes.playlist, True, playlistXML)
                        fileList.Add(fileItem)
                    End If

                    If files_to_load.Count Then
                        RaiseTLEvent(TLEventType.ETMessage, pl, "Uploading in progress ...", Nothing)
                    Else
                        RaiseTLEvent(TLEventType.ETMessage, pl, "Uploading playlist ...", Nothing)
                    End If

                    ' The SendFile fields are shared with the upload callbacks and with the check
                    ' after WaitForSendFile. They are set for this player before SendFiles starts
                    ' so that progress is placed in this player's band and a previous player's
                    ' error does not leak in.
                    sendFileEvent.Reset()
                    SendFileProgressBase = (CurrentProcessCount - 1) * 100
                    SendFileProgressTotal = TotalProcessCount
                    SendFilePlayer = pl
                    SendFileError = False

                    ' use_hdd_for_upload is always True here, so the hdd branch is the one taken.
                    If use_hdd_for_upload = True Then
                        upload_command.SendFiles(pl, fileList, AddressOf UpdateProgress, AddressOf SendFileComplete, AddressOf SendFileStart, XmSendFile.SendFileStorageDevice.hdd)
                    Else
                        upload_command.SendFiles(pl, fileList, AddressOf UpdateProgress, AddressOf SendFileComplete, AddressOf SendFileStart, XmSendFile.SendFileStorageDevice.sd)
                    End If

                    WaitForSendFile()

                    If SendFileError Then
                        RaiseTLErrorEvent(pl, String.Format("ERROR: File uploading error: {0}", SendFileErrorMessage), error_list)
                        Continue For
                    Else

                        RaiseTLEvent(TLEventType.ETMessage, SendFilePlayer, String.Format("{0}File uploading complete ...", vbCrLf), Nothing)
                        ' A fixed 500 ms pause comes between a completed upload and the start
                        ' command.
                        Thread.Sleep(500)

                        RaiseTLEvent(TLEventType.ETMessage, pl, vbCrLf & "Starting playlist ...", Nothing)

                        Dim result1 = ""
                        ' Starting and persisting are two commands, and each must succeed at the
                        ' transport level and return exactly "OK". A layout is started through its
                        ' config JSON name; for a layout whose web-safe name is Lobby, that name
                        ' is Lobby_config.json, with startup slot argument 0. A plain playlist is
                        ' started by its name, with startup slot argument 1.
                        If pl.TemplateEnabled Then

                            Dim jsonName As String = String.Format("{0}_config.json", WebsiteUtil.WebSafeName(obj.LayoutName))

                            If XAPPManagerComm.SendCommand(pl.IPAddress, MP80Command.Format(pl, String.Format("PLAY_QS_LAYOUT({0})", jsonName)), result1, errorMessage, MP700DEF.XMPORT) = False Then
                                RaiseTLErrorEvent(pl, "ERROR: Failed to start layout due to communication error", error_list)
                                Continue For
                            End If

                            If String.Compare(result1, "OK") <> 0 Then
                                RaiseTLErrorEvent(pl, "ERROR: Player failed to start layout", error_list)
                                Continue For
                            End If

                            If XAPPManagerComm.SendCommand(pl.IPAddress, MP80Command.Format(pl, String.Format("SET_STARTUP_ITEM(0,{0})", jsonName)), result1, errorMessage, MP700DEF.XMPORT) = False Then
                                RaiseTLErrorEvent(pl, "ERROR: Failed to set startup item due to communication error", error_list)
                                Continue For
                            End If

                            If String.Compare(result1, "OK") = 0 Then
                            Else
                                RaiseTLErrorEvent(pl, "ERROR: Player failed to set startup item", error_list)
                                Continue For
                            End If

                        Else

                            If XAPPManagerComm.SendCommand(pl.IPAddress, MP80Command.Format(pl, String.Format("PLAY_QS_PLAYLIST({0})", pl.PlayList.PlayListName)), result1, errorMessage, MP700DEF.XMPORT) = False Then
                                RaiseTLErrorEvent(pl, "ERROR: Failed to start playlist due to communication error", error_list)
                                Continue For
                            End If
                            If String.Compare(result1, "OK") <> 0 Then
                                RaiseTLErrorEvent(pl, String.Format("ERROR: Player failed to start playlist"), error_list)
                                Continue For
                            End If

                            If XAPPManagerComm.SendCommand(pl.IPAddress, MP80Command.Format(pl, String.Format("SET_STARTUP_ITEM(1,{0})", pl.PlayList.PlayListName)), result1, errorMessage, MP700DEF.XMPORT) = False Then
                                RaiseTLErrorEvent(pl, "ERROR: Failed to set startup item due to communication error", error_list)
                                Continue For
                            End If

                            If String.Compare(result1, "OK") = 0 Then
                            Else
                                RaiseTLErrorEvent(pl, "ERROR: Player failed to set startup item", error_list)
                                Continue For
                            End If


                        End If

                    End If

                End If


                ' These events are raised for every player that reaches this point, including
                ' players that needed no upload, and both the playlist and layout events are
                ' raised whether or not a template is used.
                RaiseTLEvent(TLEventType.ETMessage, pl, "Playlist started" & vbCrLf, Nothing)


                RaiseTLEvent(TLEventType.ETPlayListLoaded, pl, "loaded play list", Nothing)
                RaiseTLEvent(TLEventType.ET_layout_loaded, pl, "loaded layout", Nothing)
            Next

        End With

        ' A single-player job resets the idle loop for that player's IP address with argument 2;
        ' otherwise the parameterless overload is used.
        If obj.players.Count = 1 Then
            ResetIdleLoop(obj.players(0).IPAddress, 2)
        Else
            ResetIdleLoop()
        End If

        ' Progress is set to the end of the last processed band, which equals TotalProcessCount
        ' once every player has been visited.
        RaiseET_command_progress((CurrentProcessCount - 1) * 100 + 100, TotalProcessCount)


        iCount = error_list.Count

        If iCount Then
            RaiseTLEvent(TLEventType.ETMessage, Nothing, vbCrLf + "Error List: ", Nothing)
            For Each msg In error_list
                RaiseTLEvent(TLEventType.ETMessage, Nothing, msg, Nothing)
            Next
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, vbCrLf + "Load/Play" + " failed! May need to try again.", New CompleteStatus(iCount, False))
        Else
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Load/Play successful", New CompleteStatus(0, False))
        End If

        Return


    End Sub

    ''' <summary>
    ''' Deletes the files listed in the player's Tag, which must hold a SmartFileList. One command
    ''' is sent per file, and the deleted and failed files are collected into a result raised as
    ''' ET_quick_delete_files.
    ''' </summary>
    Private Sub run_quick_delete_files_Android(ByVal obj As args_quick_delete_files)

        With obj

            Dim result As ed_quick_delete_files = New ed_quick_delete_files()
            Dim player As PlayerObj = obj.player

            Dim response As String = ""
            Dim errorMessage As String = ""

            RaiseTLEvent(TLEventType.ETMessage, player, "Deleting Files", Nothing)
            Dim playerFiles As SmartFileList = CType(player.Tag, SmartFileList) 'file.mediaTypeIndex = 3 files


            If playerFiles.Count Then

                ' Cancellation is checked before the loop and after each successful delete. A
                ' cancel exits without raising the result event, so deletions already done are not
                ' reported.
                If IsCanceled() Then
                    RaiseTLEvent(TLEventType.ETOperationComplete, player, "Delete files canceled", New CompleteStatus(1, True))
                    Exit Sub
                End If

                For Each file As SmartFileItem In playerFiles.List
                    Dim smartfilename As String = file.Name


                    Dim filetype As ExistingListObj.MP500FileTypes = CType(file.Tag, ExistingListObj.MP500FileTypes)

                    ' The file's type tag picks the folder name sent to the player. Types outside
                    ' these six leave the name empty, and such files are skipped silently.
                    Dim StorageDevice As String = ""
                    Select Case filetype
                        Case ExistingListObj.MP500FileTypes.Audio
                            StorageDevice = "Music"
                        Case ExistingListObj.MP500FileTypes.Browser
                            StorageDevice = "Html"
                        Case ExistingListObj.MP500FileTypes.Picture
                            StorageDevice = "Picture"
                        Case ExistingListObj.MP500FileTypes.Playlist
                            StorageDevice = "Playlist"
                        Case ExistingListObj.MP500FileTypes.Video
                            StorageDevice = "Video"
                        Case ExistingListObj.MP500FileTypes.Config
                            StorageDevice = "Config"
                    End Select
                    If StorageDevice <> String.Empty Then


                        ' For example, an Audio file song.mp3 produces "DELETE_FILE(not
                        ' used,Music,song.mp3)". A failed send is recorded and the loop continues
                        ' with the next file.
                        Dim delCmd = String.Format("DELETE_FILE(not used,{0},{1})", StorageDevice, smartfilename)
                        Dim fullcmd = MP80Command.Format(obj.player, delCmd)

                        If Not XAPPManagerComm.SendCommand(player.IPAddress, fullcmd, response, errorMessage, MP700DEF.XMPORT) Then
                            RaiseTLEvent(TLEventType.ETError, player, "deleteMediaFile failed for " + file.Name, Nothing)
                            Dim resultItem = New SmartFileItem(file.Name, file.Size)
                            resultItem.Tag = filetype
                            result.failedFiles.Add(resultItem)
                        Else
                            RaiseTLEvent(TLEventType.ETMessage, player, "deleted " + file.Name, Nothing)
                            Dim resultItem = New SmartFileItem(file.Name, file.Size)
                            resultItem.Tag = filetype
                            result.deletedFiles.Add(resultItem)

                            If IsCanceled() Then
                                RaiseTLEvent(TLEventType.ETOperationComplete, player, "Delete files canceled", New CompleteStatus(1, True))
                                Exit Sub
                            End If

                        End If
                    End If

                Next

            End If


            RaiseTLEvent(TLEventType.ET_quick_delete_files, player, "delete files", result)
            ' Completion is always reported with a zero error count, even when some deletes
            ' failed; the failures are only in the result's failedFiles.
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Completed delete files" + vbCrLf, New CompleteStatus(0, False))

        End With

    End Sub

    ''' <summary>
    ''' Waits on the current countdown, which each callback signals once per player.
    ''' </summary>
    Private Sub WaitForSyncCommand()
        syncCommandEvent.Wait()
    End Sub

    ''' <summary>
    ''' Queries every player's sync mode in parallel. The countdown is created with one count per
    ''' player before any command is sent, so a fast callback cannot signal before the event exists.
    ''' Results are queued in completion order, not player order, and an empty player list skips the
    ''' wait and returns an empty list.
    ''' </summary>
    Private Sub run_get_player_sync_mode(ByVal obj As args_get_player_sync_mode)
        With obj
            Dim players = .players


            Dim q As New ConcurrentQueue(Of SyncResult)

            If players.Count Then

                syncCommandEvent = New CountdownEvent(players.Count)

                For Each p In players
                    Dim cmd = MP80Command.Format(p, "GET_SYNC_MODE_2")
                    Dim syncItem As New SyncData(p, q)
                    DoXMCommand(p.IPAddress, cmd, AddressOf GetSyncMode2Callback, syncItem)
                Next

                WaitForSyncCommand()
            End If

            Dim result As New ed_get_sync_results
            result.syncResults = q.ToList

            RaiseTLEvent(TLEventType.ET_get_sync_results, Nothing, "get player sync mode", result)
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Completed get player sync mode" + vbCrLf, New CompleteStatus(0, False))

        End With
    End Sub

    ''' <summary>
    ''' Each player's mode comes from its Tag as a string and is sent as SET_SYNC_MODE. After all
    ''' replies and a 2-second pause, every player is queried again with a fresh queue and a new
    ''' countdown so the two rounds' results stay separate.
    ''' </summary>
    Private Sub run_set_player_sync_mode(ByVal obj As args_set_player_sync_mode)
        With obj
            Dim players = .players


            Dim q As New ConcurrentQueue(Of SyncResult)
            Dim result As New ed_set_sync_results

            If players.Count Then

                syncCommandEvent = New CountdownEvent(players.Count)

                ' This round uses GetSyncModeCallback directly, so there is no "INVALID" fallback
                ' and each reply signals once.
                For Each p In players
                    Dim cmd = MP80Command.Format(p, String.Format("SET_SYNC_MODE({0})", DirectCast(p.Tag, String)))
                    Dim syncItem As New SyncData(p, q)
                    DoXMCommand(p.IPAddress, cmd, AddressOf GetSyncModeCallback, syncItem)
                Next

                WaitForSyncCommand()

                result.setSyncResults = q.ToList

                ' delay 2 second
                Thread.Sleep(2000)

                Dim q2 As New ConcurrentQueue(Of SyncResult)

                syncCommandEvent = New CountdownEvent(players.Count)
                For Each p In players
                    Dim cmd = MP80Command.Format(p, "GET_SYNC_MODE_2")
                    Dim syncItem As New SyncData(p, q2)
                    DoXMCommand(p.IPAddress, cmd, AddressOf GetSyncMode2Callback, syncItem)
                Next

                WaitForSyncCommand()
                result.getSyncResults = q2.ToList

            Else
                result.getSyncResults = New List(Of SyncResult)
                result.setSyncResults = New List(Of SyncResult)
            End If

            RaiseTLEvent(TLEventType.ET_set_sync_results, Nothing, "set player sync mode", result)
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Completed set player sync mode" + vbCrLf, New CompleteStatus(0, False))

        End With

    End Sub

    ''' <summary>
    ''' If a player answers GET_SYNC_MODE_2 with "INVALID", the older GET_SYNC_MODE command is sent
    ''' instead and this callback does not signal. The fallback's callback enqueues and signals, so
    ''' each player still counts down exactly once.
    ''' </summary>
    Private Sub GetSyncMode2Callback(ByVal resultMessage As String, ByVal gotError As Boolean, ByVal errorMessage As String, ByVal userData As Object)

        Dim syncItem As SyncData = CType(userData, SyncData)

        If resultMessage = "INVALID" Then

            Dim cmd = MP80Command.Format(syncItem.pobj, "GET_SYNC_MODE")
            DoXMCommand(syncItem.pobj.IPAddress, cmd, AddressOf GetSyncModeCallback, syncItem)

        Else

            Dim result As New SyncResult
            result.gotError = gotError
            result.pobj = syncItem.pobj
            result.ResultMessage = resultMessage
            result.ErrorMessage = errorMessage
            syncItem.syncQueue.Enqueue(result)

            syncCommandEvent.Signal()

        End If

    End Sub

    ''' <summary>
    ''' Records one reply, error state included, for the player in userData and releases one count
    ''' of the shared countdown.
    ''' </summary>
    Private Sub GetSyncModeCallback(ByVal resultMessage As String, ByVal gotError As Boolean, ByVal errorMessage As String, ByVal userData As Object)

        Dim syncItem As SyncData = CType(userData, SyncData)
        Dim result As New SyncResult
        result.gotError = gotError
        result.pobj = syncItem.pobj
        result.ResultMessage = resultMessage
        result.ErrorMessage = errorMessage
        syncItem.syncQueue.Enqueue(result)

        syncCommandEvent.Signal()

    End Sub

    ''' <summary>
    ''' Runs one player command on its own new BackgroundWorker so that replies from several players
    ''' come back concurrently. The callback and user data travel with the arguments so that
    ''' taskCompleted can get them from the result.
    ''' </summary>
    Private Sub DoXMCommand(ByVal ip As String, ByVal xmCommand As String, ByVal cb As DoXMCommandCallback, ByVal userData As Object)

        Dim worker As New System.ComponentModel.BackgroundWorker

        AddHandler worker.DoWork, AddressOf OnDoWork
        AddHandler worker.RunWorkerCompleted, AddressOf taskCompleted

        Dim args As New DoXMCommandArgs
        args.ip = ip
        args.xmCommand = xmCommand
        args.UserCallBack = cb
        args.UserData = userData
        worker.RunWorkerAsync(args)

    End Sub

    ''' <summary>
    ''' A send failure, an "UNKNOWN COMMAND" reply or an "ERROR" reply sets GotError. Any other
    ''' reply, "INVALID" included, is passed through unchanged so that callers can act on it.
    ''' resultMessage is filled only when the send itself succeeded.
    ''' </summary>
    Private Sub OnDoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)

        Dim args As DoXMCommandArgs = TryCast(e.Argument, DoXMCommandArgs)
        Dim response As String = ""
        Dim errorMessage As String = ""

        Dim result As New DoXMCommandResult
        result.UserCallBack = args.UserCallBack
        result.UserData = args.UserData

        If XAPPManagerComm.SendCommand(args.ip, args.xmCommand, response, errorMessage, MP700DEF.XMPORT) = False Then
            result.GotError = True
            result.errorMessage = String.Format("Communication error! {0}", errorMessage)

        Else
            If response = "UNKNOWN COMMAND" Then
                result.GotError = True
                result.errorMessage = "unknown command"
            ElseIf response = "ERROR" Then
                result.GotError = True
                result.errorMessage = "command returned: " + response
            End If
            result.resultMessage = response
        End If

        e.Result = result

    End Sub

End Class
