' Sends commands to media players and reports the outcome through events, one routine per player
' operation. Each run_ routine takes an args object, formats commands with MP80Command.Format and
' sends them with XAPPManagerComm.SendCommand on MP700DEF.XMPORT. Every path through a run_
' routine ends by raising exactly one ETOperationComplete event carrying a CompleteStatus. The
' single-player routines stop at the first failure with code 1. The multi-player routines log each
' failure through RaiseTLErrorEvent into a list, carry on with the next player, and report the
' list's count as the code. run_load_project also sets the shared SendFile fields that its upload
' callbacks read, and taskCompleted passes a finished BackgroundWorker's DoXMCommandResult on to
' the caller's callback.
Partial Public Class TNETLoader

#Region "Class Definitions"

#End Region

#Region "Members"

#End Region

#Region "BackgroundWorker Thread Entry Points"

    ''' <summary>
    ''' Handles RunWorkerCompleted by unpacking the DoXMCommandResult placed in e.Result. It passes
    ''' the result message, error flag, error text and the caller's UserData to UserCallBack. When
    ''' no callback was supplied, the result is dropped without any event.
    ''' </summary>
    Private Sub taskCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Dim retObj As DoXMCommandResult
        retObj = TryCast(e.Result, DoXMCommandResult)
        If Not IsNothing(retObj.UserCallBack) Then
            retObj.UserCallBack.Invoke(retObj.resultMessage, retObj.GotError, retObj.errorMessage, retObj.UserData)
        End If
    End Sub


    ''' <summary>
    ''' Sends each string in args.commands to one player in order and collects the replies. On
    ''' success the ETOperationComplete payload is the list of replies, with index i answering
    ''' command i. The first failed send ends the routine with status 1 and a Nothing payload, so
    ''' replies already gathered are discarded.
    ''' </summary>
    Private Sub run_get_item(obj As args_get_item)
        Dim args As args_get_item
        args = obj


        Dim response As String
        Dim ErrorMessage As String
        Dim commandSTR As String
        Dim player As PlayerObj
        Dim retList As New List(Of String)


        response = ""
        ErrorMessage = ""
        player = args.player

        For Each cmd As String In args.commands
            ' Each command string is sent exactly as given; String.Format with "{0}" only copies
            ' it into the MP80Command.Format call.
            commandSTR = MP80Command.Format(player, String.Format("{0}", cmd))
            If Not XAPPManagerComm.SendCommand(player.IPAddress, commandSTR, response, ErrorMessage, MP700DEF.XMPORT) Then
                RaiseTLEvent(TNETLoader.TLEventType.ETOperationComplete, Nothing, String.Format("Failed to get name for player {0}", player.PlayerName), New CompleteStatus(1, False, Commands.get_item.ToString, Nothing))
                Exit Sub
            End If
            ' The reply buffer is reused for every command, so each reply is added as soon as it
            ' arrives.
            retList.Add(response)
        Next

        RaiseTLEvent(TNETLoader.TLEventType.ETOperationComplete, Nothing, "Completed get name and description" & vbCrLf, New CompleteStatus(0, False, Commands.get_item.ToString, retList))

    End Sub


    ''' <summary>
    ''' Sends every SetItemCommand to one player as Command(Value). For example, Command X with
    ''' Value 5 is sent as X(5). Commands already sent before a failure are not undone; the failure
    ''' event names the failing command string and reports status 1.
    ''' </summary>
    Private Sub run_set_item(obj As args_set_item)
        Dim args As args_set_item
        args = obj

        Dim response As String
        Dim ErrorMessage As String
        Dim commandSTR As String
        Dim player As PlayerObj


        response = ""
        ErrorMessage = ""
        player = args.player

        For Each cmdSet As SetItemCommand In args.commands
            commandSTR = MP80Command.Format(player, String.Format("{0}({1})", cmdSet.Command, cmdSet.Value))
            If Not XAPPManagerComm.SendCommand(player.IPAddress, commandSTR, response, ErrorMessage, MP700DEF.XMPORT) Then
                RaiseTLEvent(TNETLoader.TLEventType.ETOperationComplete, Nothing, String.Format("Command {0} failed for player {1}", commandSTR, player.PlayerName), New CompleteStatus(1, False, Commands.set_item.ToString, Nothing))
                Exit Sub
            End If
        Next

        RaiseTLEvent(TNETLoader.TLEventType.ETOperationComplete, Nothing, "Completed set item" & vbCrLf, New CompleteStatus(0, False, Commands.set_item.ToString, Nothing))

    End Sub

    ''' <summary>
    ''' Checks a player's application version against a published update file and, unless only a
    ''' check was requested, tells the player to install the newer package with UPDATE_APK. The
    ''' steps are GET_PACKAGE to pick the update file, GET_VERSION to read the installed version,
    ''' GetHTMLSource and ParseUpdateFile to read the offered version and URL, then the comparison.
    ''' Any communication error or missing address ends the routine with status 1.
    ''' </summary>
    Private Sub run_update_player_app(obj As args_update_player_app)
        Dim args As args_update_player_app
        args = obj

        Dim commandSTR As String
        Dim updateFileAddress As String
        Dim player As PlayerObj = obj.player
        Dim response As String = ""
        Dim xamUpdateVersion As Integer = 0
        Dim updateVersion As String = "Unknown"
        Dim errorList As New List(Of String)

        'Check if XAPPManager is installed
        commandSTR = MP80Command.Format(player, "GET_PACKAGE")
        Dim rVal As String = ""
        Dim packageId As String = ""
        ' The reply is the package id, used only to choose between the default and the qskiosk
        ' update file addresses.
        If Not XAPPManagerComm.SendCommand(player.IPAddress, commandSTR, rVal, response, MP700DEF.XMPORT) Then
            RaiseTLErrorEvent(player, "ERROR: player communication error", errorList)
            RaiseTLEvent(TNETLoader.TLEventType.ETOperationComplete, Nothing, "Update player application complete", New CompleteStatus(1, False))
            Exit Sub
        End If

        packageId = rVal


        updateFileAddress = args.UpdateFileAddress

        ' A matching substring is enough. Any package id containing qskiosk uses
        ' UpdateQSKioskAddress.
        If packageId.Contains("qskiosk") Then
            updateFileAddress = args.UpdateQSKioskAddress
        End If

        '----------------------------
        'CalviTo
        commandSTR = MP80Command.Format(player, "GET_VERSION")
        Dim playerAppMPVersion As Integer = 0
        Dim playerAppVersion As String = "Unknown"
        rVal = ""
        If Not XAPPManagerComm.SendCommand(player.IPAddress, commandSTR, rVal, response, MP700DEF.XMPORT) Then
            RaiseTLErrorEvent(player, "ERROR: player communication error", errorList)
            RaiseTLEvent(TNETLoader.TLEventType.ETOperationComplete, Nothing, "Update player application complete", New CompleteStatus(1, False))
            Exit Sub
        End If

        ' The version is compared as a plain integer by removing the dots. For example, "2.5.1"
        ' becomes "251", which parses to 251. Text that does not parse leaves playerAppMPVersion
        ' at 0, because TryParse sets its output to 0 on failure, and marks the version Unknown.
        playerAppVersion = rVal
        playerAppVersion = playerAppVersion.Replace(".", "")
        If Int32.TryParse(playerAppVersion, playerAppMPVersion) Then
            playerAppVersion = playerAppMPVersion.ToString
        Else
            playerAppVersion = "Unknown"
        End If

        'download appropriate version
        If playerAppMPVersion >= 250 Then
            'MP90
            updateFileAddress = args.UpdateMP90UpdateAddress
        End If

        '----------------------------
        'xapp manager
        RaiseTLEvent(TLEventType.ETMessage, player, "Checking if player application update is available ...", Nothing)

        ' An empty address here comes from the args. Nothing has been sent to the player yet that
        ' would change its state.
        If updateFileAddress.Length = 0 Then
            RaiseTLErrorEvent(player, "ERROR: invalid update file address", errorList)
            RaiseTLEvent(TNETLoader.TLEventType.ETOperationComplete, Nothing, "Update player application complete", New CompleteStatus(1, False))
            Exit Sub
        End If

        Dim applicationToUpdate As String = ""
        Dim parsedUpdateVersion As Integer = 0
        Dim xammUpdateUrl As String = ""
        Dim html As String

        ' The version and URL are taken only from an entry whose type is "Application" and whose
        ' dotted version parses. For example, "2.6.0" becomes 260. If GetHTMLSource returns
        ' Nothing, or parsing fails, updateVersion stays "Unknown" and xammUpdateUrl stays empty.
        html = GetHTMLSource(updateFileAddress, response)
        If Not IsNothing(html) Then
            Dim parsedVersionText As String = ""
            If ParseUpdateFile(html, applicationToUpdate, parsedVersionText, xammUpdateUrl) Then
                If applicationToUpdate = "Application" Then
                    If Int32.TryParse(parsedVersionText.Replace(".", ""), parsedUpdateVersion) Then

                        xamUpdateVersion = parsedUpdateVersion
                        updateVersion = parsedUpdateVersion.ToString
                    End If
                End If
            End If
        End If


        'display
        Dim bNeedUpdate As Boolean = False
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine()
        sb.AppendLine(String.Format("Current version: {0} ", playerAppVersion))
        sb.AppendLine(String.Format("New version: {0} ", updateVersion))
        sb.AppendLine()
        Dim doNothing As Boolean = False
        ' The order of these branches decides which outcome applies. An unknown offered version
        ' means no update, even when the player version is also unknown. Player 251 against
        ' offered 260 is the only path that sets bNeedUpdate. Player 260 against offered 260
        ' counts as up to date.
        If updateVersion = "Unknown" Then
            sb.AppendLine("No update is available")
            doNothing = True
        ElseIf playerAppVersion = "Unknown" Then
            sb.AppendLine("Player cannot be automatically updated")
            bNeedUpdate = False
        ElseIf playerAppMPVersion >= xamUpdateVersion Then
            sb.AppendLine("You do not need an update")
            doNothing = True
            bNeedUpdate = False
        Else
            sb.AppendLine("A new update is available")
            bNeedUpdate = True
        End If

        ' The summary text is shown only on this path. A check-only request always ends here with
        ' status 0, and its ct_update_xapp_manager payload carries the decision and both integer
        ' versions.
        If args.bCheckForUpdateOnly OrElse doNothing Then
            RaiseTLEvent(TLEventType.ETMessage, player, sb.ToString, Nothing)
            RaiseTLEvent(TNETLoader.TLEventType.ETOperationComplete, Nothing, "Update complete", New CompleteStatus(0, False, TNETLoader.Commands.update_player_app.ToString, New ct_update_xapp_manager(bNeedUpdate, playerAppMPVersion, xamUpdateVersion)))
            Exit Sub
        End If

        ' This is reached only when the player version is Unknown and an update is offered. The
        ' routine then finishes with status 0 and shows no summary.
        If Not bNeedUpdate Then
            RaiseTLEvent(TNETLoader.TLEventType.ETOperationComplete, Nothing, "Update complete", New CompleteStatus(0, False))
            Exit Sub
        End If

        If xammUpdateUrl.Length = 0 Then
            RaiseTLErrorEvent(player, "ERROR: invalid update url", errorList)
            RaiseTLEvent(TNETLoader.TLEventType.ETOperationComplete, Nothing, "Update complete", New CompleteStatus(1, False))
            Exit Sub
        End If

        '---------------------------------------
        commandSTR = MP80Command.Format(player, String.Format("UPDATE_APK({0})", xammUpdateUrl))
        ' The update counts as started only when the send succeeds and the reply is exactly "OK";
        ' any other reply ends the routine with status 1.
        If Not XAPPManagerComm.SendCommand(player.IPAddress, commandSTR, rVal, response, MP700DEF.XMPORT) Then
            RaiseTLErrorEvent(player, "ERROR: Update command failed", errorList)
            RaiseTLEvent(TNETLoader.TLEventType.ETOperationComplete, Nothing, String.Format("Update command failed for player {0}", player.PlayerName), New CompleteStatus(1, False))
            Exit Sub

        End If

        If rVal <> "OK" Then
            RaiseTLErrorEvent(player, "ERROR: Update command failed", errorList)
            RaiseTLEvent(TNETLoader.TLEventType.ETOperationComplete, Nothing, String.Format("Update command failed for player {0}", player.PlayerName), New CompleteStatus(1, False))
            Exit Sub
        End If

        RaiseTLEvent(TLEventType.ETMessage, player, "Updating player application. You can exit this screen.", Nothing)
        RaiseTLEvent(TNETLoader.TLEventType.ETOperationComplete, Nothing, "Update complete", New CompleteStatus(0, False))

    End Sub

    ''' <summary>
    ''' Returns the IdleLoopLock object itself to code outside the class.
    ''' </summary>
    Public Function GetStatusLoopLock() As Object
        Return IdleLoopLock
    End Function

    ''' <summary>
    ''' Starts each player's playlist with PLAY_QS_PLAYLIST and, only after an "OK" reply, makes it
    ''' startup item 1 with SET_STARTUP_ITEM. The ElseIf chain stops at a player's first failure and
    ''' logs one error for it, then the loop moves to the next player. The final status code is the
    ''' number of players that failed.
    ''' </summary>
    Private Sub run_play_player_pl(obj As args_play_player_pl)
        Dim args As args_play_player_pl
        args = obj

        Dim verifyResults As New List(Of String)
        Dim players As List(Of PlayerObj)
        players = args.players

        Dim ErrorMessage As String = ""
        Dim rVal As String
        ' Each player owns a band of 100 progress units. With 3 players progressEnd is 300, and
        ' the second player reports 100 when it starts.
        Dim progressEnd As Integer = players.Count * 100
        Dim progressCount As Integer = 0
        Dim errCnt As Integer

        RaiseET_command_progress(1, progressEnd)

        For Each player As PlayerObj In players

            rVal = ""
            progressCount += 1
            If player.PlayerName.Length <> 0 Then
                RaiseTLEvent(TNETLoader.TLEventType.ETMessage, player, String.Format("Starting playlist {0} for {1} ({2}) ...", player.PlayList.PlayListName, player.PlayerName, player.IPAddress), Nothing)
            Else
                RaiseTLEvent(TNETLoader.TLEventType.ETMessage, player, String.Format("Starting playlist {0} for player IP {1} ...", player.PlayList.PlayListName, player.IPAddress), Nothing)
            End If

            ' Cancellation is checked once per player, before anything is sent to it. Players
            ' already handled keep their new playlist.
            If IsCanceled() Then
                RaiseTLEvent(TNETLoader.TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                Exit Sub
            End If

            RaiseET_command_progress((progressCount - 1) * 100, progressEnd)


            'XAM
            If Not XAPPManagerComm.SendCommand(player.IPAddress, MP80Command.Format(player, String.Format("PLAY_QS_PLAYLIST({0})", player.PlayList.PlayListName)), rVal, ErrorMessage, MP700DEF.XMPORT) Then
                RaiseTLErrorEvent(player, "ERROR: Failed to start playlist due to communication error", verifyResults)
            ElseIf String.Compare(rVal, "OK") <> 0 Then
                RaiseTLErrorEvent(player, String.Format("ERROR: Player failed to start playlist"), verifyResults)
            ElseIf Not XAPPManagerComm.SendCommand(player.IPAddress, MP80Command.Format(player, String.Format("SET_STARTUP_ITEM(1,{0})", player.PlayList.PlayListName)), rVal, ErrorMessage, MP700DEF.XMPORT) Then
                RaiseTLErrorEvent(player, "ERROR: Failed to set startup item due to communication error", verifyResults)
            ElseIf String.Compare(rVal, "OK") <> 0 Then
                RaiseTLErrorEvent(player, "ERROR: Player failed to set startup item", verifyResults)
            Else
                RaiseTLEvent(TNETLoader.TLEventType.ETMessage, player, "Playlist started" & vbCrLf, Nothing)

            End If

        Next

        ' A single target resets the idle loop for that IP with the value 2; any other count,
        ' including zero, calls the reset with no arguments.
        If players.Count = 1 Then
            ResetIdleLoop(players(0).IPAddress, 2)
        Else
            ResetIdleLoop()
        End If

        ' After the loop progressCount equals players.Count, so this reports the full progressEnd.
        ' For example, with 3 players it reports 300 of 300.
        RaiseET_command_progress((progressCount - 1) * 100 + 100, progressEnd)

        errCnt = verifyResults.Count()
        If errCnt <> 0 Then
            RaiseTLEvent(TNETLoader.TLEventType.ETMessage, Nothing, vbCrLf & "Error List: ", Nothing)
            For Each err As String In verifyResults
                RaiseTLEvent(TNETLoader.TLEventType.ETMessage, Nothing, err, Nothing)
            Next
            RaiseTLEvent(TNETLoader.TLEventType.ETOperationComplete, Nothing, vbCrLf & "Start playlist failed! May need to try again.", New CompleteStatus(errCnt, False))
        Else
            RaiseTLEvent(TNETLoader.TLEventType.ETOperationComplete, Nothing, "Start playlist successful", New CompleteStatus(0, False))
        End If
    End Sub

    ''' <summary>
    ''' Uploads a published kiosk project to each player and then starts its layout with
    ''' PLAY_QS_LAYOUT. For each player, the routine reads the files already on the player and lists
    ''' the local media and the Html, Config and Playlist folders. It sends only the media and
    ''' folder files that are new or changed, plus every config file. Per-player failures are logged
    ''' and skipped, cancellation ends the whole run, and the final status code is the number of
    ''' logged errors.
    ''' </summary>
    Private Sub run_load_project(obj As args_load_project)
        Dim args As args_load_project
        args = obj

        Dim players As List(Of PlayerObj) = args.players
        Dim localPublishDirInfo As System.IO.DirectoryInfo
        Dim localPublishFileInfo As System.IO.FileInfo

        Dim existingFiles_IPhone As New SmartFileList
        Dim existingFiles_Media As New SmartFileList
        Dim existingFiles_Browser As New SmartFileList
        Dim existingFiles_Data As New SmartFileList
        Dim downloadList As New SmartFileList
        Dim localMediaFiles As New SmartFileList

        Dim verifyResults As New List(Of String)

        Dim ErrorMessage As String = ""
        ' Progress for a player runs from (playerCnt-1)*100 to playerCnt*100. The routine reports
        ' +10 after the media scan, +20 after the folder scan, and the upload starts from the
        ' band's base.
        Dim progressEnd As Integer = players.Count * 100
        Dim errCnt As Integer

        RaiseET_command_progress(1, progressEnd)

        '------------------------------------------
        Dim fileNames As New Dictionary(Of String, PlaylistItem)
        Dim fname As String

        For Each video As String In args.VideosToCopy
            Dim item As New PlaylistItem
            item.FileName = video
            item.Type = PlaylistItem.PlaylistItemType.pliVideo
            fname = IO.Path.GetFileName(video)
            ' Media files are keyed by file name only. If two paths share a name, such as
            ' C:\a\intro.mp4 and D:\b\intro.mp4, only the first one seen is kept, in the order
            ' videos, images, music.
            If Not fileNames.ContainsKey(fname) Then
                fileNames.Add(fname, item)
            End If
        Next

        For Each image As String In args.ImagesToCopy
            Dim item As New PlaylistItem
            item.FileName = image
            item.Type = PlaylistItem.PlaylistItemType.pliImage
            fname = IO.Path.GetFileName(image)
            If Not fileNames.ContainsKey(fname) Then
                fileNames.Add(fname, item)
            End If
        Next

        For Each music As String In args.MusicToCopy
            Dim item As New PlaylistItem
            item.FileName = music
            item.Type = PlaylistItem.PlaylistItemType.pliMusic
            fname = IO.Path.GetFileName(music)
            If Not fileNames.ContainsKey(fname) Then
                fileNames.Add(fname, item)
            End If
        Next

        '------------------------------------------
        Dim playerCnt As Integer = 0
        For Each player As PlayerObj In players

            playerCnt += 1
            ' The local lists are rebuilt for each player, while fileNames is built once and
            ' shared by all players.
            If playerCnt > 1 Then
                'assume that existing data is applied to all players
                existingFiles_IPhone.Clear()
                existingFiles_Media.Clear()
                existingFiles_Browser.Clear()
                existingFiles_Data.Clear()
                downloadList.Clear()
                localMediaFiles.Clear()
            End If

            If player.PlayerName.Length <> 0 Then
                RaiseTLEvent(TNETLoader.TLEventType.ETMessage, player, "Loading project to player " & player.PlayerName & "(" & player.IPAddress & ") ...", Nothing)
            Else
                RaiseTLEvent(TNETLoader.TLEventType.ETMessage, player, "Loading project to player " & player.IPAddress & " ...", Nothing)
            End If


            'Check existing file
            Dim bCheckIDSExist As Boolean = True
            Dim ArgsSmartGetFiles As New args_smart_get_files
            ArgsSmartGetFiles.forceUpdate = False
            ' A player that is not InSync forces forceUpdate on the existing-files query.
            If Not player.InSync Then
                ArgsSmartGetFiles.forceUpdate = True
            End If
            ArgsSmartGetFiles.mac = player.MACAddress
            ArgsSmartGetFiles.player = player

            Dim retObj As New ed_smart_get_files_700

            ' A result of 0 skips this player after logging an error, and -1 means the run was
            ' canceled, which ends every remaining player. The value of bCheckIDSExist at the
            ' upload step decides the device: hdd when True, sd otherwise.
            Dim rr As Integer = _run_smart_get_files_Android(ArgsSmartGetFiles, bCheckIDSExist, retObj)


            If rr = 0 Then
                RaiseTLErrorEvent(player, "ERROR: Failed to get existing files on player", verifyResults)
                Continue For
            ElseIf rr = -1 Then
                RaiseTLEvent(TNETLoader.TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                Exit Sub
            End If

            Dim freeSpace As Int64 = 0

            ' Only the first media list whose mediaTypeIndex is 2 or 3 is used. If none matches,
            ' the player is treated as holding no media and freeSpace stays 0.
            For Each media As ed_smart_get_files_700.MediaFiles In retObj.mediaLists
                If media.mediaTypeIndex = 2 OrElse media.mediaTypeIndex = 3 Then
                    existingFiles_Media = media.filesOnPlayer
                    freeSpace = media.freeSpace
                    Exit For
                End If
            Next
            '----------------------

            For Each fileEntry As KeyValuePair(Of String, PlaylistItem) In fileNames
                Dim item As PlaylistItem

                If IsCanceled() Then
                    RaiseTLEvent(TNETLoader.TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
                    Exit Sub
                End If

                item = fileEntry.Value
                Select Case item.Type
                    Case PlaylistItem.PlaylistItemType.pliImage, PlaylistItem.PlaylistItemType.pliMusic, PlaylistItem.PlaylistItemType.pliVideo
                        localPublishFileInfo = New System.IO.FileInfo(item.FileName)
                        ' A local media file that does not exist is recorded with size 0 and is
                        ' not queued for upload. Whether the player already has it is decided
                        ' after the folder scan.
                        If Not localPublishFileInfo.Exists Then
                            localMediaFiles.Add(item.FileName, 0)
                        Else
                            Dim playerItem As New SmartFileItem(localPublishFileInfo.FullName, localPublishFileInfo.Length)
                            If item.Type = PlaylistItem.PlaylistItemType.pliImage Then
                                playerItem.Tag = ExistingListObj.MP500FileTypes.Picture
                            ElseIf item.Type = PlaylistItem.PlaylistItemType.pliMusic Then
                                playerItem.Tag = ExistingListObj.MP500FileTypes.Audio
                            Else
                                playerItem.Tag = ExistingListObj.MP500FileTypes.Video
                            End If
                            existingFiles_IPhone.Add(playerItem)
                        End If
                End Select
            Next

            RaiseET_command_progress((playerCnt - 1) * 100 + 10, progressEnd)

            ' Only the top level of each folder is read. GetFiles raises
            ' DirectoryNotFoundException if the Html, Config or Playlist folder does not exist
            ' under projectPublishDir.
            localPublishDirInfo = New System.IO.DirectoryInfo(args.projectPublishDir & "\Html")
            Dim htmlfiles As IO.FileInfo() = localPublishDirInfo.GetFiles("*.*", IO.SearchOption.TopDirectoryOnly)
            Dim htmlFile As IO.FileInfo
            Dim newustname As SmartFileItem
            For Each htmlFile In htmlfiles
                newustname = New SmartFileItem(htmlFile.FullName, htmlFile.Length)
                newustname.Tag = ExistingListObj.MP500FileTypes.Browser
                existingFiles_IPhone.Add(newustname)
            Next

            ' Config files go in their own list, are never compared with the player's files, and
            ' are always included in the upload.
            Dim localPublishDirConfigFiles As New SmartFileList
            localPublishDirInfo = New System.IO.DirectoryInfo(args.projectPublishDir & "\Config")
            Dim configfiles As IO.FileInfo() = localPublishDirInfo.GetFiles("*.*", IO.SearchOption.TopDirectoryOnly)
            Dim configFile As IO.FileInfo
            Dim configname As SmartFileItem
            For Each configFile In configfiles
                configname = New SmartFileItem(configFile.FullName, configFile.Length)
                localPublishDirConfigFiles.Add(configname)
            Next


            localPublishDirInfo = New System.IO.DirectoryInfo(args.projectPublishDir & "\Playlist")
            Dim iphonefiles As IO.FileInfo() = localPublishDirInfo.GetFiles("*.*", IO.SearchOption.TopDirectoryOnly)
            Dim iphoneFile As IO.FileInfo
            For Each iphoneFile In iphonefiles
                Dim iphonename As New SmartFileItem(iphoneFile.FullName, iphoneFile.Length)
                iphonename.Tag = ExistingListObj.MP500FileTypes.Playlist
                existingFiles_IPhone.Add(iphonename)
            Next

            RaiseET_command_progress((playerCnt - 1) * 100 + 20, progressEnd)

            'Check for media files that doesn't exist on player

            If localMediaFiles.Count <> 0 Then
                ' A missing local file that the player also lacks cannot be supplied, so this
                ' player is skipped with one error per file. If the player already has every
                ' missing file, the routine only warns and continues.
                Dim lst As SmartFileList = localMediaFiles.NotInThisList(existingFiles_Media, True, True)
                If lst.Count <> 0 Then
                    For Each ff As SmartFileItem In lst.List
                        RaiseTLErrorEvent(player, "ERROR: File not found and cannot be downloaded, " & ff.FullName, verifyResults)
                    Next
                    Continue For
                Else
                    For Each ff As SmartFileItem In localMediaFiles.List
                        RaiseTLEvent(TNETLoader.TLEventType.ETMessage, player, "Warning! File not found on computer, but exists on player, " & ff.FullName, Nothing)
                    Next
                End If
            End If
            'Compare local files with the player's existing files; copy files that are missing or differ in size
            For Each lItem As SmartFileItem In existingFiles_IPhone.List
                ' A local file is skipped only when a player file has the same name, the same Tag
                ' and the same size, and the file is neither .html nor .json. A file with no
                ' matching name on the player is always copied.
                Dim bCopy As Boolean = True
                For Each pItem As SmartFileItem In existingFiles_Media.List
                    If lItem.Name = pItem.Name Then
                        If CInt(lItem.Tag) = CInt(pItem.Tag) Then
                            If lItem.Size <> pItem.Size OrElse IO.Path.GetExtension(lItem.Name) = ".html" Then
                                Exit For
                            Else
                                If IO.Path.GetExtension(lItem.Name) = ".json" Then
                                    Exit For
                                Else
                                    bCopy = False
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Next
                If bCopy Then
                    downloadList.Add(lItem)
                End If
            Next

            RaiseTLEvent(TNETLoader.TLEventType.ETMessage, player, MakeDownloadList(downloadList), Nothing)


            '=================  File sending
            If UseSendFile Then
                If downloadList.Count <> 0 OrElse localPublishDirConfigFiles.Count <> 0 Then

                    ' Sizes are divided by 1000 and compared with freeSpace minus 200000, the same
                    ' scale that the message multiplies back by 1000. For example, a total of
                    ' 500,000,000 gives 500000, which exceeds 650000 minus 200000, so the player
                    ' is skipped. With freeSpace 0, any upload fails this check.
                    If downloadList.TotalFileSize() / 1000 > freeSpace - 200000 Then
                        Dim errmsg As String = "ERROR: Not enough free space to download files, please make sure SD card is installed or use File Manager to delete old files as needed"
                        errmsg = String.Format("{0} - {1} free", errmsg, Utilities.FormatBigNumber(freeSpace * 1000))
                        RaiseTLErrorEvent(player, errmsg, verifyResults)
                        Continue For
                    End If

                    Dim s As New XmSendFile
                    Dim lst As New List(Of XmSendFile.SendFileItem)
                    For Each fileItem As SmartFileItem In downloadList.List
                        ' An item without a Tag is sent as video, and any Tag value not listed
                        ' below also stays video.
                        Dim ftype As ExistingListObj.MP500FileTypes = ExistingListObj.MP500FileTypes.Video
                        If Not IsNothing(fileItem.Tag) Then
                            ftype = Convert.ToInt32(fileItem.Tag)
                        End If
                        Dim fMode As XmSendFile.SendFileTypes = XmSendFile.SendFileTypes.video
                        If ftype = ExistingListObj.MP500FileTypes.Browser Then
                            fMode = XmSendFile.SendFileTypes.html
                        ElseIf ftype = ExistingListObj.MP500FileTypes.Audio Then
                            fMode = XmSendFile.SendFileTypes.music
                        ElseIf ftype = ExistingListObj.MP500FileTypes.Picture Then
                            fMode = XmSendFile.SendFileTypes.picture
                        ElseIf ftype = ExistingListObj.MP500FileTypes.Playlist Then
                            fMode = XmSendFile.SendFileTypes.playlist
                        ElseIf ftype = ExistingListObj.MP500FileTypes.Video Then
                            fMode = XmSendFile.SendFileTypes.video
                        End If
                        Dim item As New XmSendFile.SendFileItem(fileItem.FullName, fMode)
                        lst.Add(item)
                    Next

                    If localPublishDirConfigFiles.Count <> 0 Then
                        For Each configItem As SmartFileItem In localPublishDirConfigFiles.List
                            Dim item As New XmSendFile.SendFileItem(configItem.FullName, XmSendFile.SendFileTypes.config)
                            lst.Add(item)
                        Next
                    End If

                    If downloadList.Count <> 0 Then RaiseTLEvent(TNETLoader.TLEventType.ETMessage, player, "Uploading in progress ...", Nothing)

                    ' The shared SendFile fields are set before SendFiles starts, because the
                    ' progress, start and completion callbacks read them. After WaitForSendFile
                    ' returns, SendFileError and SendFileErrorMessage hold this player's outcome.
                    sendFileEvent.Reset()
                    SendFileProgressBase = (playerCnt - 1) * 100
                    SendFileProgressTotal = progressEnd
                    SendFilePlayer = player
                    SendFileError = False

                    If bCheckIDSExist Then
                        s.SendFiles(player, lst, AddressOf UpdateProgress, AddressOf SendFileComplete, AddressOf SendFileStart, XmSendFile.SendFileStorageDevice.hdd)
                    Else
                        s.SendFiles(player, lst, AddressOf UpdateProgress, AddressOf SendFileComplete, AddressOf SendFileStart, XmSendFile.SendFileStorageDevice.sd)
                    End If

                    WaitForSendFile()

                    If SendFileError Then
                        RaiseTLErrorEvent(player, String.Format("ERROR: File uploading error: {0}", SendFileErrorMessage), verifyResults)
                        Continue For
                    Else
                        RaiseTLEvent(TNETLoader.TLEventType.ETMessage, SendFilePlayer, String.Format("{0}File uploading complete ...", vbCrLf), Nothing)
                    End If

                End If
            End If

            Dim cmdresult As String = ""
            ' The layout is started even when nothing was uploaded or UseSendFile is off. Only a
            ' skipped player, through Continue For, does not reach this step.
            If Not XAPPManagerComm.SendCommand(player.IPAddress, MP80Command.Format(player, String.Format("PLAY_QS_LAYOUT({0})", args.startFile)), cmdresult, ErrorMessage, MP700DEF.XMPORT) Then
                RaiseTLErrorEvent(player, "ERROR: Failed to start kiosk project due to communication error", verifyResults)
            ElseIf String.Compare(cmdresult, "OK") <> 0 Then
                RaiseTLErrorEvent(player, "ERROR: Player failed to start kiosk project", verifyResults)
            Else
                ' we are playing play list now.
                RaiseTLEvent(TNETLoader.TLEventType.ETPlayListLoaded, player, "loaded play list", Nothing)
                RaiseTLEvent(TNETLoader.TLEventType.ET_layout_loaded, player, "loaded layout", Nothing)
                RaiseTLEvent(TNETLoader.TLEventType.ETMessage, player, "Project loaded" & vbCrLf, Nothing)
            End If

        Next player


        ' When the player list is empty, playerCnt stays 0 and the final progress call below
        ' reports 0 of 0.
        If players.Count = 1 Then
            ResetIdleLoop(players(0).IPAddress, 2)
        Else
            ResetIdleLoop()
        End If

        RaiseET_command_progress((playerCnt - 1) * 100 + 100, progressEnd)
        errCnt = verifyResults.Count()
        If errCnt <> 0 Then

            RaiseTLEvent(TNETLoader.TLEventType.ETMessage, Nothing, vbCrLf & "Error List: ", Nothing)
            For Each err As String In verifyResults
                RaiseTLEvent(TNETLoader.TLEventType.ETMessage, Nothing, err, Nothing)
            Next
            RaiseTLEvent(TNETLoader.TLEventType.ETOperationComplete, Nothing, vbCrLf & "Load/Play failed! May need to try again.", New CompleteStatus(errCnt, False))
        Else
            RaiseTLEvent(TNETLoader.TLEventType.ETOperationComplete, Nothing, "Load/Play successful", New CompleteStatus(0, False))
        End If

    End Sub

    ''' <summary>
    ''' Sets the same time zone ID on every player and logs one error per failed player without
    ''' stopping the run. The reply "INVALID" is compared ignoring case and gets its own message;
    ''' any other reply that is not exactly "OK" counts as a command error.
    ''' </summary>
    Private Sub run_set_time_zone(args As args_set_time_zone)
        Dim player As PlayerObj
        Dim players As List(Of PlayerObj)
        Dim eCount As Integer

        players = args.players

        'loop through all players
        Dim errorList As New List(Of String)
        For Each player In players
            RaiseTLEvent(TNETLoader.TLEventType.ETMessage, player, "Setting time zone for " & player.PlayerName & "(" & player.IPAddress & ") ...", Nothing)

            Dim rVal As String = ""
            Dim ErrorMessage As String = ""
            If Not XAPPManagerComm.SendCommand(player.IPAddress, MP80Command.Format(player, String.Format("SET_TIMEZONE({0})", args.timezoneID)), rVal, ErrorMessage, MP700DEF.XMPORT) Then
                RaiseTLErrorEvent(player, "ERROR: Communication error", errorList)
            ElseIf String.Compare(rVal, "INVALID", True) = 0 Then
                RaiseTLErrorEvent(player, "ERROR: Invalid command: Note that QSPlayer v197 or higher is required on player", errorList)
            ElseIf String.Compare(rVal, "OK") <> 0 Then
                RaiseTLErrorEvent(player, "ERROR: Command error", errorList)
            End If
        Next
        eCount = errorList.Count()
        If eCount <> 0 Then
            RaiseTLEvent(TNETLoader.TLEventType.ETOperationComplete, Nothing, "Set time zone failed!", New CompleteStatus(eCount, False))
        Else
            RaiseTLEvent(TNETLoader.TLEventType.ETOperationComplete, Nothing, "Set time zone successful", New CompleteStatus(0, False))
        End If
    End Sub

#End Region

End Class
