' Loads a button configuration onto one or more players. It gathers the media files the
' configuration refers to and the published Html, Config and Playlist folders, compares them with
' the file list fetched from each player, uploads what differs, and then sends commands so the
' player runs the kiosk configuration at startup. run_load_button_configuration drives the
' per-player loop and calls _run_smart_get_files_Android to fetch and parse each player's file
' list. The upload runs asynchronously, so the loop must set the shared fields and reset
' sendFileEvent before calling SendFiles, then block in WaitForSendFile until SendFileComplete
' signals. The UpdateProgress, SendFileStart and SendFileComplete callbacks read and write those
' same fields, and progress is reported on a scale of 100 per player.
Imports System.IO
Imports System.Net.Sockets
Imports System.Net
Imports System.Threading
Imports Newtonsoft.Json

Partial Public Class TNETLoader

    ''' <summary>
    ''' Start of the current player's 100-unit slice on the overall progress scale; set before each
    ''' upload and read by UpdateProgress.
    ''' </summary>
    Private SendFileProgressBase As Integer = 0
    ''' <summary>
    ''' Overall progress total (100 per selected player), copied from the loader before each upload
    ''' so UpdateProgress reports on the same scale.
    ''' </summary>
    Private SendFileProgressTotal As Integer = 100

    'download files for button configuration to player
    Private Sub run_load_button_configuration(ByVal obj As args_load_button_configuration)
        ' Runs the whole load for every selected player and normally ends with one
        ' ETOperationComplete summary. A failure on one player is recorded in ErrorList and the
        ' loop moves on to the next player, while cancellation raises its own complete event and
        ' leaves at once without the summary.
        Dim a As args_load_button_configuration = obj
        Dim selectedPlayers As List(Of PlayerObj) = a.players

        Dim existingFiles As New SmartFileList
        Dim playlistFiles As New SmartFileList
        Dim browserFiles As New SmartFileList
        Dim configFiles As New SmartFileList
        Dim downloadFiles As New SmartFileList
        Dim deleteFiles As New SmartFileList
        Dim configFilePath As FileInfo
        Dim configListFiles As New SmartFileList

        Dim ErrorList As New List(Of String)
        Dim ErrStr As String = ""
        'overall progress part 1
        Dim playerProgress As Integer = selectedPlayers.Count * 100
        Dim playerProgressIndex As Integer = 0
        RaiseET_command_progress(1, playerProgress)

        'create a dictionay of files
        Dim fileHash As New Dictionary(Of String, PlaylistItem)
        Dim playerItem As PlaylistItem
        ' The dictionary is keyed by file name only, so the first path with a given name wins, and
        ' videos are added before images and audio; a later file with the same name in another
        ' folder or of another type is dropped. Entries whose directory part is "player:" are left
        ' out, so they are neither checked on disk nor uploaded.
        For Each videoFile As String In a.VideosToCopy
            playerItem = New PlaylistItem
            playerItem.FileName = videoFile
            playerItem.Type = PlaylistItem.PlaylistItemType.pliVideo
            Dim keyName As String = Path.GetFileName(videoFile)
            If Path.GetDirectoryName(videoFile) <> "player:" Then
                If fileHash.ContainsKey(keyName) = False Then
                    fileHash.Add(keyName, playerItem)
                End If
            End If
        Next
        For Each imgFile As String In a.ImagesToCopy
            playerItem = New PlaylistItem
            playerItem.FileName = imgFile
            playerItem.Type = PlaylistItem.PlaylistItemType.pliImage
            Dim keyName As String = Path.GetFileName(imgFile)
            If Path.GetDirectoryName(imgFile) <> "player:" Then
                If fileHash.ContainsKey(keyName) = False Then
                    fileHash.Add(keyName, playerItem)
                End If
            End If
        Next
        For Each audioFile As String In a.AudioFilesToCopy
            playerItem = New PlaylistItem
            playerItem.FileName = audioFile
            playerItem.Type = PlaylistItem.PlaylistItemType.pliMusic
            Dim keyName As String = Path.GetFileName(audioFile)
            If Path.GetDirectoryName(audioFile) <> "player:" Then
                If fileHash.ContainsKey(keyName) = False Then
                    fileHash.Add(keyName, playerItem)
                End If
            End If
        Next

        'work on each player
        For Each p As PlayerObj In selectedPlayers
            playerProgressIndex += 1
            ' The lists are reused across players, so they are emptied before every player after
            ' the first.
            If playerProgressIndex > 1 Then
                existingFiles.Clear()
                playlistFiles.Clear()
                browserFiles.Clear()
                configFiles.Clear()
                downloadFiles.Clear()
                deleteFiles.Clear()
            End If

            ' A non-empty name is shown with the address in parentheses; otherwise only the
            ' address is shown.
            If p.PlayerName.Length Then
                RaiseTLEvent(TLEventType.ETMessage, p, "Loading button configuration to player " & p.PlayerName & "(" & p.IPAddress & ") ...", Nothing)
            Else
                RaiseTLEvent(TLEventType.ETMessage, p, "Loading button configuration to player " & p.IPAddress & " ...", Nothing)
            End If

            'progress 1
            Dim args_ge As New args_smart_get_files
            args_ge.forceUpdate = False
            If p.InSync = False Then
                args_ge.forceUpdate = True
            End If
            args_ge.mac = p.MACAddress
            args_ge.player = p

            Dim ed_normal As New ed_smart_get_files_700
            ' Android is fixed to True, so SendFiles below is always given the hdd storage device.
            Dim Android As Boolean = True
            Dim normalRet As Integer = _run_smart_get_files_Android(args_ge, Android, ed_normal)
            ' 0 means the file list could not be fetched or parsed: this player is skipped and the
            ' error recorded. -1 means cancellation, which ends the whole run.
            If normalRet = 0 Then
                RaiseTLErrorEvent(p, "ERROR: Failed to get existing files on player", ErrorList)
                Continue For
            End If
            If normalRet = -1 Then
                RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation canceled", New CompleteStatus(1, True))
                Exit Sub
            End If
            Dim FreeSpace As Int64 = 0
            ' The first media list with index 2 or 3 supplies the player's files and free space;
            ' if none matches, playlistFiles stays empty and FreeSpace stays 0.
            For Each mf As ed_smart_get_files_700.MediaFiles In ed_normal.mediaLists
                If mf.mediaTypeIndex = 2 OrElse mf.mediaTypeIndex = 3 Then
                    playlistFiles = mf.filesOnPlayer
                    FreeSpace = mf.freeSpace
                    Exit For
                End If
            Next
            For Each item As KeyValuePair(Of String, PlaylistItem) In fileHash
                ' Cancellation is checked per referenced file so a long list can be interrupted;
                ' it ends the whole run, not just this player.
                If IsCanceled() Then
                    RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation canceled", New CompleteStatus(1, True))
                    Exit Sub
                End If
                playerItem = item.Value
                Select Case playerItem.Type
                    Case PlaylistItem.PlaylistItemType.pliConference, PlaylistItem.PlaylistItemType.pliClock, PlaylistItem.PlaylistItemType.pliCC
                        Continue For
                End Select

                configFilePath = New FileInfo(playerItem.FileName)
                ' A referenced file missing on this computer is set aside in deleteFiles with size
                ' 0 instead of failing at once; the check after the folder scan decides whether
                ' the player already has it.
                If configFilePath.Exists = False Then
                    deleteFiles.Add(playerItem.FileName, 0)
                    Continue For
                End If

                Dim smartItem As New SmartFileItem(configFilePath.FullName, configFilePath.Length)
                ' The tag records the MP500 type so the comparison below only treats a player file
                ' as a match when name and type both agree; anything not image or music is tagged
                ' as video.
                If playerItem.Type = PlaylistItem.PlaylistItemType.pliImage Then
                    smartItem.Tag = ExistingListObj.MP500FileTypes.Picture
                ElseIf playerItem.Type = PlaylistItem.PlaylistItemType.pliMusic Then
                    smartItem.Tag = ExistingListObj.MP500FileTypes.Audio
                Else
                    smartItem.Tag = ExistingListObj.MP500FileTypes.Video
                End If
                existingFiles.Add(smartItem)
            Next
            'overall progress part 2
            RaiseET_command_progress((playerProgressIndex - 1) * 100 + 10, playerProgress)

            'add browser files to exising file list
            Dim di As New DirectoryInfo(a.buttonConfigPublishDir & "\Html")
            ' Every top-level file in the publish folder's Html subfolder is offered for upload as
            ' a browser file; GetFiles throws if the folder does not exist.
            Dim aryFi As FileInfo() = di.GetFiles("*.*", SearchOption.TopDirectoryOnly)
            Dim fi As FileInfo
            For Each fi In aryFi
                Dim smartItem As New SmartFileItem(fi.FullName, fi.Length)
                smartItem.Tag = ExistingListObj.MP500FileTypes.Browser
                existingFiles.Add(smartItem)
            Next

            'add config json file
            Dim di2 As New DirectoryInfo(a.buttonConfigPublishDir & "\Config")
            ' Config files go into their own list: they skip the size comparison and are always
            ' sent, with the config type, whenever an upload happens.
            Dim aryFi2 As FileInfo() = di2.GetFiles("*.*", SearchOption.TopDirectoryOnly)
            Dim fi2 As FileInfo
            For Each fi2 In aryFi2
                Dim smartItem As New SmartFileItem(fi2.FullName, fi2.Length)
                configListFiles.Add(smartItem)
            Next

            'add playlist file to browser file to existing file list
            Dim di3 As New DirectoryInfo(a.buttonConfigPublishDir & "\Playlist")
            ' Files here are tagged Playlist, a type the comparison below always sends again.
            Dim aryFi3 As FileInfo() = di3.GetFiles("*.*", SearchOption.TopDirectoryOnly)
            Dim fi3 As FileInfo
            For Each fi3 In aryFi3
                Dim smartItem As New SmartFileItem(fi3.FullName, fi3.Length)
                smartItem.Tag = ExistingListObj.MP500FileTypes.Playlist
                existingFiles.Add(smartItem)
            Next

            'overall progress part 3
            RaiseET_command_progress((playerProgressIndex - 1) * 100 + 20, playerProgress)

            'check files
            If deleteFiles.Count Then
                ' Missing local files that the player also lacks cannot be supplied, so each is
                ' reported and this player is skipped. If the player already has all of them, they
                ' only produce warnings and the load goes on with the player's copies.
                Dim notExistList As SmartFileList = deleteFiles.NotInThisList(playlistFiles, True, True)
                If notExistList.Count Then
                    For Each notExistItem As SmartFileItem In notExistList.List
                        RaiseTLErrorEvent(p, "ERROR: File not found and cannot be downloaded, " & notExistItem.FullName, ErrorList)
                    Next
                    Continue For
                Else
                    'scan for files on player with extra
                    For Each notExistItem As SmartFileItem In deleteFiles.List
                        RaiseTLEvent(TLEventType.ETMessage, p, "Warning! File not found on computer, but exists on player, " & notExistItem.FullName, Nothing)
                    Next
                End If
            End If

            'prepare files list for downloading
            For Each configItem As SmartFileItem In existingFiles.List
                ' A local file is uploaded unless the player has a file of the same name and type
                ' with the same size. Even on such a match, .html and .json files (exact lowercase
                ' extension) and Playlist items are sent again. Example: index.html at 2048 bytes
                ' on both sides is still sent; clip.mp4 at the same size on both sides is not.
                Dim addToDownload As Boolean = True
                For Each playerFile As SmartFileItem In playlistFiles.List
                    ' A same-name file of a different type is not a match, and the scan goes on
                    ' through the player's list.
                    If configItem.Name = playerFile.Name Then
                        Dim configItemType As Integer = CInt(configItem.Tag)
                        Dim playerItemType As Integer = CInt(playerFile.Tag)
                        If configItemType = playerItemType Then
                            ' Leaving the inner loop here keeps addToDownload True, so a size
                            ' mismatch always triggers an upload.
                            If configItem.Size <> playerFile.Size Then
                                'file found, but different size, need to upload
                                Exit For
                            End If
                            addToDownload = False
                            If Path.GetExtension(configItem.Name) = ".html" Then
                                addToDownload = True
                            End If
                            If Path.GetExtension(configItem.Name) = ".json" Then
                                addToDownload = True
                            End If
                            If configItemType = ExistingListObj.MP500FileTypes.Playlist Then
                                addToDownload = True
                                Exit For
                            End If
                            Exit For
                        End If
                    End If
                Next
                If addToDownload Then
                    downloadFiles.Add(configItem)
                End If
            Next
            ' The planned upload list is shown before the free-space check, so it appears even if
            ' this player is then skipped.
            RaiseTLEvent(TLEventType.ETMessage, p, MakeDownloadList(downloadFiles), Nothing)

            If downloadFiles.Count OrElse configListFiles.Count Then
                ' The byte total is divided by 1000 to compare with FreeSpace, which
                ' _run_smart_get_files_Android divided the same way, and 200000 of those units is
                ' kept in reserve. Example: 5,000,000 bytes gives 5000; with FreeSpace 300000 the
                ' limit is 100000, so the upload goes ahead. Config files are not counted.
                If downloadFiles.TotalFileSize / 1000 > FreeSpace - 200000 Then
                    RaiseTLErrorEvent(p, "ERROR: Not enough free space to download files, please use File Manager to delete old files", ErrorList)
                    Continue For
                End If
                Dim sf As New XmSendFile
                Dim sendFileList As New List(Of XmSendFile.SendFileItem)
                For Each item2 As SmartFileItem In downloadFiles.List
                    Dim mp40Type As ExistingListObj.MP500FileTypes = ExistingListObj.MP500FileTypes.Video
                    ' Items without a tag are sent as video; otherwise the tag is converted back
                    ' to an MP500 type and mapped to the matching send type.
                    If IsNothing(item2.Tag) = False Then
                        mp40Type = Convert.ToInt32(item2.Tag)
                    End If
                    Dim qsType As XmSendFile.SendFileTypes = XmSendFile.SendFileTypes.video
                    If mp40Type = ExistingListObj.MP500FileTypes.Browser Then
                        qsType = XmSendFile.SendFileTypes.html
                    ElseIf mp40Type = ExistingListObj.MP500FileTypes.Audio Then
                        qsType = XmSendFile.SendFileTypes.music
                    ElseIf mp40Type = ExistingListObj.MP500FileTypes.Picture Then
                        qsType = XmSendFile.SendFileTypes.picture
                    ElseIf mp40Type = ExistingListObj.MP500FileTypes.Playlist Then
                        qsType = XmSendFile.SendFileTypes.playlist
                    ElseIf mp40Type = ExistingListObj.MP500FileTypes.Video Then
                        qsType = XmSendFile.SendFileTypes.video
                    End If
                    Dim si As New XmSendFile.SendFileItem(item2.FullName, qsType)
                    sendFileList.Add(si)
                Next

                'add config json file
                If configListFiles.Count Then
                    For Each fileName As SmartFileItem In configListFiles.List
                        Dim si As New XmSendFile.SendFileItem(fileName.FullName, XmSendFile.SendFileTypes.config)
                        sendFileList.Add(si)
                    Next
                End If

                ' The progress message is shown only when media files are sent; a config-only
                ' upload runs without it.
                If downloadFiles.Count Then
                    RaiseTLEvent(TLEventType.ETMessage, p, "Uploading in progress ...", Nothing)
                End If

                ' The callbacks read these fields on the upload's side, so they must be set and
                ' the event reset before SendFiles starts; otherwise WaitForSendFile could return
                ' at once on an earlier signal, or the callbacks could report against the previous
                ' player.
                sendFileEvent.Reset()
                SendFileProgressBase = (playerProgressIndex - 1) * 100
                SendFileProgressTotal = playerProgress
                SendFilePlayer = p
                SendFileError = False
                If Android Then
                    sf.SendFiles(p, sendFileList, AddressOf UpdateProgress, AddressOf SendFileComplete, AddressOf SendFileStart, XmSendFile.SendFileStorageDevice.hdd)
                Else
                    sf.SendFiles(p, sendFileList, AddressOf UpdateProgress, AddressOf SendFileComplete, AddressOf SendFileStart, XmSendFile.SendFileStorageDevice.sd)
                End If
                ' Blocks until SendFileComplete sets the event; no timeout is applied here.
                WaitForSendFile()
                ' SendFileError was cleared above and is set only by SendFileComplete.
                If SendFileError Then
                    RaiseTLErrorEvent(p, String.Format("ERROR: File uploading error: {0}", SendFileErrorMessage), ErrorList)
                    Continue For
                Else
                    RaiseTLEvent(TLEventType.ETMessage, SendFilePlayer, String.Format("{0}File uploading complete ...", vbCrLf), Nothing)
                End If
            End If

            'need to set system command to set new root
            Thread.Sleep(1000)
            ' After a one-second pause the player is told to play kioskcfg.json and then to use it
            ' as startup item 5. Each command must both succeed and answer exactly "OK"; otherwise
            ' the reply or a failure message is recorded and the player skipped. This runs even
            ' when nothing was uploaded.
            Dim configFileName As String = "kioskcfg.json"
            Dim SendCmdRet As Boolean = False
            Dim sendcmdstr As String = ""
            SendCmdRet = XAPPManagerComm.SendCommand(p.IPAddress, MP80Command.Format(p, String.Format("PLAY_QS_KIOSK({0})", configFileName)), sendcmdstr, ErrStr, MP700DEF.XMPORT)
            If SendCmdRet = False Then
                RaiseTLErrorEvent(p, "ERROR: Failed to set system command to load the configuration", ErrorList)
                Continue For
            ElseIf String.Compare(sendcmdstr, "OK") <> 0 Then
                RaiseTLErrorEvent(p, sendcmdstr, ErrorList)
                Continue For
            Else
                'need to set start up item to kiosk mode
                Thread.Sleep(1000)
                SendCmdRet = XAPPManagerComm.SendCommand(p.IPAddress, MP80Command.Format(p, String.Format("SET_STARTUP_ITEM(5,{0})", configFileName)), sendcmdstr, ErrStr, MP700DEF.XMPORT)
                If SendCmdRet = False Then
                    RaiseTLErrorEvent(p, "ERROR: Failed to set startup item due to communication error", ErrorList)
                    Continue For
                ElseIf String.Compare(sendcmdstr, "OK") <> 0 Then
                    RaiseTLErrorEvent(p, sendcmdstr, ErrorList)
                    Continue For
                End If
                ' Success is reported as both a playlist load and a layout load.
                RaiseTLEvent(TLEventType.ETPlayListLoaded, p, "loaded play list", Nothing)
                RaiseTLEvent(TLEventType.ET_layout_loaded, p, "loaded layout", Nothing)
                RaiseTLEvent(TLEventType.ETMessage, p, "Button configuration loaded" & vbCrLf, Nothing)
            End If
        Next

        ' With a single player the idle loop reset is aimed at that player's address; otherwise
        ' the parameterless overload is used.
        If selectedPlayers.Count = 1 Then
            ResetIdleLoop(selectedPlayers.Item(0).IPAddress, 2)
        Else
            ResetIdleLoop()
        End If
        'overall progress part 4
        RaiseET_command_progress((playerProgressIndex - 1) * 100 + 100, playerProgress)

        'done
        Dim errCount As Integer = ErrorList.Count
        ' Any recorded player error makes the whole operation report failure, with the error count
        ' in the completion status and each error listed first.
        If errCount Then
            RaiseTLEvent(TLEventType.ETMessage, Nothing, vbCrLf & "Error List: ", Nothing)
            For Each errStr2 As String In ErrorList
                RaiseTLEvent(TLEventType.ETMessage, Nothing, errStr2, Nothing)
            Next
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, vbCrLf & "Load/Play failed! May need to try again.", New CompleteStatus(errCount, False))
        Else
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Load/Play successful", New CompleteStatus(0, False))
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' XmSendFile calls this during the upload. Per-file results become messages, and InProgress is
    ''' mapped onto the current player's progress slice. The return value tells the sender whether
    ''' to go on: False once the operation is canceled.
    ''' </summary>
    Private Function UpdateProgress(ByVal CurrentFile As String, ByVal CurrentFileProgress As Double, ByVal OverallProgress As Double, ByVal PC As XmSendFile.ProgressCode) As Boolean
        If PC = XmSendFile.ProgressCode.FileCompleteNoError Then
            RaiseTLEvent(TLEventType.ETMessage, SendFilePlayer, String.Format("Upload complete for {0}", CurrentFile), Nothing)
        ElseIf PC = XmSendFile.ProgressCode.FileCompleteWithError Then
            ' An error with an empty file name produces no message.
            If CurrentFile.Length Then
                RaiseTLEvent(TLEventType.ETMessage, SendFilePlayer, String.Format("ERROR uploading {0}", CurrentFile), Nothing)
            End If
        ElseIf PC = XmSendFile.ProgressCode.InProgress Then
            'overall progress
            Dim playerProgress As Integer = SendFileProgressTotal
            ' Maps the upload's 0 to 100 onto 20 to 100 of the current player's 100 slice, after
            ' the 20 already used for the file scan. Example: 50 percent overall gives 20 + 40 = 60.
            Dim sub_i As Integer = Convert.ToInt32(Math.Round((OverallProgress * 80) / 100, 0))
            RaiseET_command_progress(SendFileProgressBase + 20 + sub_i, playerProgress)
        End If
        If IsCanceled() Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' The outcome is stored before the event is set, so the loop reads this upload's result once
    ''' WaitForSendFile returns. An error message is stored only when gotError is True.
    ''' </summary>
    Private Sub SendFileComplete(ByVal resultMessage As String, ByVal gotError As Boolean, ByVal errorMessage As String)
        If gotError = False Then
            SendFileError = False
        Else
            SendFileError = True
            SendFileErrorMessage = errorMessage
        End If
        sendFileEvent.Set()
    End Sub

    Private Sub WaitForSendFile()
        ' Waits for the signal from SendFileComplete.
        sendFileEvent.WaitOne()
    End Sub

    Private Sub SendFileStart(ByVal CurrentFile As String)
        ' Start-of-file callback; announces each file against the player stored for the current
        ' upload.
        RaiseTLEvent(TLEventType.ETMessage, SendFilePlayer, String.Format("Uploading {0} ...", CurrentFile), Nothing)
    End Sub

    Public Shared Function GetStorageDevices(ByVal p As PlayerObj, ByRef sd As StorageDevices, ByRef err As String) As Boolean
        ' Overload that queries by the player's IP address.
        Return GetStorageDevices(p.IPAddress, sd, err)
    End Function

    ''' <summary>
    ''' Asks the player for its storage devices and expects exactly three comma-separated fields in
    ''' SD, USB, HDD order. A flag is set only when its field is exactly "SD=1", "USB=1" or "HDD=1";
    ''' any other text clears it. On a communication failure or a wrong field count, err is set, sd
    ''' is left as passed in, and False is returned; on success err is not touched.
    ''' </summary>
    Public Shared Function GetStorageDevices(ByVal ip As String, ByRef sd As StorageDevices, ByRef err As String) As Boolean
        Dim ret As Boolean = True
        Dim ErrStr As String = ""
        Dim sendcmdstr As String = ""
        'GET_STORAGE_DEVICES
        If XAPPManagerComm.SendCommand(ip, "xmCommand:GET_STORAGE_DEVICES", sendcmdstr, ErrStr, MP700DEF.XMPORT) Then
            Dim ary() As String = sendcmdstr.Split(","c)
            If ary.Count = 3 Then
                If ary(0) = "SD=1" Then
                    sd.HasSD = True
                Else
                    sd.HasSD = False
                End If
                If ary(1) = "USB=1" Then
                    sd.HasUSB = True
                Else
                    sd.HasUSB = False
                End If
                If ary(2) = "HDD=1" Then
                    sd.HasHDD = True
                Else
                    sd.HasHDD = False
                End If
            Else
                err = "inavlid data"
                ret = False
            End If
        Else
            err = "network communication error"
            ret = False
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Standalone form of the file-list fetch, always passing True for UseHDD. It turns the result
    ''' into a completion event: 1 is success, -1 is canceled, and anything else reports a failure
    ''' count of 1.
    ''' </summary>
    Private Sub run_smart_get_files_Android(ByVal obj As args_smart_get_files)
        Dim e As New ed_smart_get_files_700
        Dim canGetFiles As Integer = _run_smart_get_files_Android(obj, True, e)
        If canGetFiles = 1 Then
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Get file operation complete", New CompleteStatus(0, False))
        ElseIf canGetFiles = -1 Then
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Get file operation canceled", New CompleteStatus(1, True))
        Else
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Get file operation complete", New CompleteStatus(1, False))
        End If
    End Sub

    ''' <summary>
    ''' Returns -1 if canceled before the request, 0 if the list cannot be fetched or parsed, and 1
    ''' after filling ed. The player's JSON reply is flattened into a single MediaFiles entry with
    ''' index 2, which run_load_button_configuration finds when it looks for index 2 or 3.
    ''' </summary>
    Private Function _run_smart_get_files_Android(ByVal obj As args_smart_get_files, _
                                                  ByVal UseHDD As Boolean, _
                                                  ByRef ed As ed_smart_get_files_700) As Integer
        Dim canGetFiles As Boolean = True 'to make it compatible for normal and advanced players

        Dim a As args_smart_get_files = obj
        Dim p As PlayerObj = a.player
        Dim retryCount As Integer = 0
        Dim allowRetry As Boolean = True

        'original setting
        Dim fileSizes As New List(Of Int64)
        Dim fileNames As New List(Of String) 'use full path name
        Dim destinationDirectorys As String() = {"Flash", "Usb", "SdCard", "HDD", "RAM", "Tuner"}
        Dim driveIndexList As New List(Of Integer)
        If UseHDD = True Then
            driveIndexList.Add(MP700DEF.ActiveMediaTypes.HDRIVE)
        Else
            driveIndexList.Add(MP700DEF.ActiveMediaTypes.SDCARD)
        End If
        Dim arrayDriveIndexes = driveIndexList.ToArray

        'original setting
        Dim SubFolderNames As String() = {"config", "browser", "picture", "audio", "playlist", "video"}
        Dim SubfolderIndexes As Integer() = {0, 1, 2, 4}
        'convert from qspro file type to mp400 file type
        Dim qs2MP500FileTypes() As Integer = {ExistingListObj.MP500FileTypes.Config, _
                                              ExistingListObj.MP500FileTypes.Browser, _
                                              ExistingListObj.MP500FileTypes.Picture, _
                                              ExistingListObj.MP500FileTypes.Audio, _
                                              ExistingListObj.MP500FileTypes.Playlist, _
                                              ExistingListObj.MP500FileTypes.Video}
        If IsCanceled() Then
            Return -1
        End If
        RaiseTLEvent(TLEventType.ETMessage, p, "Getting existing files from SD card on player " & p.PlayerName & " (" & p.IPAddress & ") ...", Nothing)
        'playlist files, return false if not in sync
        Dim result As String = ""
        Dim syncMac As String = ""
        ' ed is reset before the request, so a failed call leaves it marked not in sync with an
        ' empty MAC.
        ed.inSync = False
        ed.mac = ""
        If XAPPManagerComm.SendCommand(p.IPAddress, MP80Command.Format(p, "GET_FILE_LIST"), result, syncMac, MP700DEF.XMPORT) = False Then
            RaiseTLEvent(TLEventType.ETError, p, "Failed to get files from player", Nothing)
            Return 0
        End If

        Dim output As MyFileList = Nothing
        Try
            ' A null result from the deserializer and an exception are both treated as a parse
            ' error.
            output = JsonConvert.DeserializeObject(Of MyFileList)(result)
            If IsNothing(output) Then
                RaiseTLEvent(TLEventType.ETError, p, "Failed to get files from player due to parsing error!", Nothing)
                Return 0
            End If
        Catch ex As Exception
            RaiseTLEvent(TLEventType.ETError, p, "Failed to get files from player due to parsing error!", Nothing)
            Return 0
        End Try
        Dim playListLists As New List(Of ExistingListObj)

        Dim mfp40 As New ed_smart_get_files_700.MediaFiles
        mfp40.mediaTypeIndex = 2
        mfp40.mediaTypeName = "SdCard"
        ' Free space is divided by 1000 here; run_load_button_configuration compares it with file
        ' totals divided the same way.
        mfp40.freeSpace = output.freeSpace / 1000
        For Each b As QSFileDef In output.files
            Dim item As New SmartFileItem(b.fileName, b.fileSize)
            ' typeIndex selects from qs2MP500FileTypes: 0 config, 1 browser, 2 picture, 3 audio, 4
            ' playlist, 5 video. An index of 6 or more leaves the file out of the list. Example:
            ' typeIndex 4 becomes a Playlist item.
            If b.typeIndex < qs2MP500FileTypes.Length Then
                item.Tag = qs2MP500FileTypes(b.typeIndex)
                mfp40.filesOnPlayer.Add(item)
            End If
        Next
        ed.mediaLists.Add(mfp40)

        If canGetFiles Then
            'existing file list
            For Each a2 As ed_smart_get_files_700.MediaFiles In ed.mediaLists
                ' The first list whose index equals the SDCARD or HDRIVE constant is cached per
                ' MAC address in PlayerDataObj as the player's existing files.
                If a2.mediaTypeIndex = MP700DEF.ActiveMediaTypes.SDCARD OrElse a2.mediaTypeIndex = MP700DEF.ActiveMediaTypes.HDRIVE Then
                    Dim existingList As New ExistingListObj(a2.filesOnPlayer)
                    PlayerDataObj.Instance().SetExistingListSync(p.MACAddress, existingList)
                    Exit For
                End If
            Next
            ' Listeners receive the filled ed through this event.
            RaiseTLEvent(TLEventType.ET_smart_get_files_700, p, "Got files on player", ed)
            Return 1
        End If
        Return 0
    End Function

End Class
