' Pushes a published schedule and its media to each listed player, one player at a time.
' run_load_scheduler builds a name-keyed set of videos and images and asks each player which files
' it already holds through _run_smart_get_files_Android. It compares that list with the local
' media and with the Html, Config and Playlist folders under the publish directory, uploads the
' difference through XmSendFile, waits for the upload to finish, and then sends a PLAY_QS_SCHEDULE
' command. A failure for one player is logged in a shared error list and the loop moves to the
' next player, while cancellation ends the whole run at once. GetHTMLSource reads a URL as text,
' and ParseUpdateFile pulls Type, Version and Url from a Package element; run_load_scheduler calls
' neither.
Imports System.Math
Imports CopyEasyCCMObjects
Imports CCMServerLib
Imports System.Threading
Imports System.Xml
Imports Newtonsoft.Json
Imports EasyXMLObjects
Imports TxThumbnail
Imports System.IO
Imports CLAppUpdate
Imports ICSharpCode.SharpZipLib.Zip
Imports CommandPackager
Imports System.Collections.Concurrent
Partial Public Class TNETLoader

#Region "Load Scheduler onto players"


    ''' <summary>
    ''' Runs once for the whole player list and reports progress in blocks of 100 units per player.
    ''' Every per-player error path uses Continue For, so the next player is still tried, and the
    ''' summary at the end counts all messages added to ErrorList.
    ''' </summary>
    Private Sub run_load_scheduler(ByVal obj As args_load_scheduler)
        Dim b As args_load_scheduler
        b = obj
        Dim players As List(Of PlayerObj) = b.players

        Dim filesOnComputer As New SmartFileList
        Dim filesOnPlayer As New SmartFileList
        Dim filesToDownload As New SmartFileList
        Dim filesOnPlayerNotOnComputer As New SmartFileList
        Dim extraFilesOnPlayer As New SmartFileList
        Dim filesToDelete As New SmartFileList
        Dim ConfigFilesOnComputer As New SmartFileList
        Dim ErrorList As New List(Of String)
        Dim society_id As String = ""

        ' Each player owns a 100-unit slice of the total. With 3 players, cc is 300, and the
        ' second player reports 110 after the media scan and 120 after the folder scan.
        Dim cc As Integer = players.Count * 100
        Dim pc As Integer = 0
        RaiseET_command_progress(1, cc)

        Dim LayoutFiles As New Dictionary(Of String, PlaylistItem)

        ' Files are keyed by bare file name, so a second path with the same name in another folder
        ' is dropped. Videos are added before images, so a video keeps the key when names clash.
        ' Entries whose directory part compares equal to "player:" are never added.
        For Each vid As String In b.VideosToCopy
            Dim pitem As New PlaylistItem
            pitem.FileName = vid
            pitem.Type = PlaylistItem.PlaylistItemType.pliVideo
            Dim flname As String = Path.GetFileName(vid)
            If Path.GetDirectoryName(vid) <> "player:" Then
                If Not LayoutFiles.ContainsKey(flname) Then
                    LayoutFiles.Add(flname, pitem)
                End If
            End If
        Next

        For Each img As String In b.ImagesToCopy
            Dim pitem As New PlaylistItem
            pitem.FileName = img
            pitem.Type = PlaylistItem.PlaylistItemType.pliImage
            Dim flname As String = Path.GetFileName(img)
            If Path.GetDirectoryName(img) <> "player:" Then
                If Not LayoutFiles.ContainsKey(flname) Then
                    LayoutFiles.Add(flname, pitem)
                End If
            End If
        Next


        For Each pla As PlayerObj In players
            pc = pc + 1
            ' The same list objects are reused for every player, so they are emptied before each
            ' player after the first. This keeps one player's comparison from leaking into the
            ' next.
            If pc > 1 Then
                filesOnComputer.Clear()
                filesOnPlayer.Clear()
                filesToDownload.Clear()
                filesOnPlayerNotOnComputer.Clear()
                extraFilesOnPlayer.Clear()
                filesToDelete.Clear()
                ConfigFilesOnComputer.Clear()
            End If
            ' Length is used as a Boolean here: any non-zero length means the player has a name to
            ' show.
            If pla.PlayerName.Length Then
                RaiseTLEvent(TLEventType.ETMessage, pla, "Loading schedule to player " & pla.PlayerName & "(" & pla.IPAddress & ") ...")
            Else
                RaiseTLEvent(TLEventType.ETMessage, pla, "Loading schedule to player " & pla.IPAddress & " ...")
            End If

            Dim androidFlag As Boolean = True

            Dim arg As args_smart_get_files
            arg = New args_smart_get_files
            arg.forceUpdate = False
            ' Players that are not InSync ask the file query to force an update instead of relying
            ' on what it already knows.
            If Not pla.InSync Then
                arg.forceUpdate = True
            End If
            arg.mac = pla.MACAddress
            arg.player = pla
            Dim ed As ed_smart_get_files_700 = New ed_smart_get_files_700


            ' A status of 0 skips only this player. A status of -1 means cancellation: it returns
            ' at once, without the idle-loop reset, the final progress step or the error summary.
            ' Any other value continues.
            Dim gfstatus As Integer = _run_smart_get_files_Android(arg, androidFlag, ed)
            If gfstatus = 0 Then
                RaiseTLErrorEvent(pla, "ERROR: Failed to get existing files on player", ErrorList)
                Continue For
            ElseIf gfstatus = -1 Then
                RaiseTLEvent(TLEventType.ETOperationComplete, pla, "ERROR: Operation canceled", New CompleteStatus(1, True))
                Return
            End If
            Dim freespace As Long = 0
            ' Only the first media list with mediaTypeIndex 2 or 3 is used. If there is none,
            ' filesOnPlayer stays empty, so every local file counts as new, and freespace stays 0,
            ' so the free-space check below rejects any upload.
            For Each md As ed_smart_get_files_700.MediaFiles In ed.mediaLists
                If md.mediaTypeIndex = 2 OrElse md.mediaTypeIndex = 3 Then
                    filesOnPlayer = md.filesOnPlayer
                    freespace = md.freeSpace
                    Exit For
                End If
            Next

            ' Cancellation is checked before each layout file, so a long scan or server copy can
            ' be stopped between files.
            For Each item As KeyValuePair(Of String, PlaylistItem) In LayoutFiles
                If IsCanceled() Then
                    RaiseTLEvent(TLEventType.ETOperationComplete, pla, "ERROR: Operation canceled", New CompleteStatus(1, True))
                    Return
                End If
                Dim litem As PlaylistItem = item.Value
                Select Case litem.Type
                    Case PlaylistItem.PlaylistItemType.pliMusic, PlaylistItem.PlaylistItemType.pliPlaylist, PlaylistItem.PlaylistItemType.pliProgram
                    Case Else
                        ' A missing local file is recorded with size 0 and is not added to
                        ' filesOnComputer. It is checked against the player's list after all the
                        ' folders are scanned.
                        Dim xfl As New FileInfo(litem.FileName)
                        If Not xfl.Exists Then
                            filesOnPlayerNotOnComputer.Add(litem.FileName, 0)
                            Continue For
                        End If
                        Dim sf As New SmartFileItem(xfl.FullName, xfl.Length)
                        If litem.Type = PlaylistItem.PlaylistItemType.pliImage Then
                            sf.Tag = ExistingListObj.MP500FileTypes.Picture
                        ElseIf litem.Type = PlaylistItem.PlaylistItemType.pliMusic Then
                            sf.Tag = ExistingListObj.MP500FileTypes.Audio
                        Else
                            sf.Tag = ExistingListObj.MP500FileTypes.Video
                        End If
                        filesOnComputer.Add(sf)
                        ' The server copy happens only when the target is missing or its length
                        ' differs. Later players therefore usually skip files already copied for
                        ' an earlier one. A copy error is logged but does not stop this player's
                        ' load.
                        If obj.serverCopyFiles Then
                            Dim msg As String
                            Dim xpath As String = obj.serverFilePath & "\" & xfl.Name
                            Dim zfl As New FileInfo(xpath)
                            If Not zfl.Exists OrElse zfl.Length <> xfl.Length Then
                                Try
                                    RaiseTLEvent(TLEventType.ETMessage, pla, "Copying: " & litem.FileName)
                                    File.Copy(litem.FileName, xpath, True)
                                Catch ex As Exception
                                    msg = "ERROR: File copy error, " & litem.FileName
                                    RaiseTLErrorEvent(pla, msg, ErrorList)
                                End Try
                            End If
                        End If
                End Select
            Next
            RaiseET_command_progress((pc - 1) * 100 + 10, cc)

            '//resource files
            Dim dinfo As New DirectoryInfo(obj.schedulePublishDir & "\Html")
            ' GetFiles throws if the folder does not exist; the loader then reports the command as
            ' failed. The same holds for Config and Playlist.
            Dim fliarr() As FileInfo = dinfo.GetFiles("*.*", SearchOption.TopDirectoryOnly)
            ' Html files are tagged Browser, and Playlist files are tagged Playlist. Config files
            ' carry no tag and are kept apart: they are never compared with the player and are
            ' always sent.
            For Each fli As FileInfo In fliarr
                Dim flb As New SmartFileItem(fli.FullName, fli.Length)
                flb.Tag = ExistingListObj.MP500FileTypes.Browser
                filesOnComputer.Add(flb)
            Next

            Dim dinfo2 As New DirectoryInfo(obj.schedulePublishDir & "\Config")
            Dim fliarr2() As FileInfo = dinfo2.GetFiles("*.*", SearchOption.TopDirectoryOnly)
            For Each fli As FileInfo In fliarr2
                Dim flb As New SmartFileItem(fli.FullName, fli.Length)
                ConfigFilesOnComputer.Add(flb)
            Next

            '//playlists and launch applications
            Dim dinfo3 As New DirectoryInfo(obj.schedulePublishDir & "\Playlist")
            Dim fliarr3() As FileInfo = dinfo3.GetFiles("*.*", SearchOption.TopDirectoryOnly)
            For Each fli As FileInfo In fliarr3
                Dim flb As New SmartFileItem(fli.FullName, fli.Length)
                flb.Tag = ExistingListObj.MP500FileTypes.Playlist
                filesOnComputer.Add(flb)
            Next

            RaiseET_command_progress((pc - 1) * 100 + 20, cc)

            ' Missing local files that NotInThisList returns against the player's list cannot be
            ' supplied from anywhere, so each one is logged and this player is skipped. If none
            ' are returned, the missing files are only reported as warnings.
            If filesOnPlayerNotOnComputer.Count Then
                Dim delList2 As SmartFileList = filesOnPlayerNotOnComputer.NotInThisList(filesOnPlayer, True, True)
                If delList2.Count Then
                    For Each item As SmartFileItem In delList2.List
                        RaiseTLErrorEvent(pla, "ERROR: File not found and cannot be downloaded, " & item.FullName, ErrorList)
                    Next
                    Continue For
                Else
                    For Each item As SmartFileItem In filesOnPlayerNotOnComputer.List
                        RaiseTLEvent(TLEventType.ETMessage, pla, "Warning! File not found on computer, but exists on player, " & item.FullName)
                    Next

                End If
            End If

            '//find files on computer, not on player
            For Each item As SmartFileItem In filesOnComputer.List
                ' FoundMatch = True means the file must be sent. It is cleared only when the
                ' player has a file with the same Name, the same integer tag and the same size
                ' that is not ".html". For example, a local a.mp4 of 1000 bytes against a player's
                ' a.mp4 of 1000 bytes is skipped, but against 900 bytes it is sent. Every ".html"
                ' file is re-sent whatever its size.
                Dim FoundMatch As Boolean = True
                For Each litem As SmartFileItem In filesOnPlayer.List
                    If item.Name = litem.Name Then
                        ' CInt turns a Nothing tag into 0, so an untagged entry on either side
                        ' matches only another entry whose tag is also 0.
                        Dim otype1 As Integer = CInt(item.Tag)
                        Dim otype2 As Integer = CInt(litem.Tag)
                        If otype1 = otype2 Then
                            If item.Size <> litem.Size OrElse Path.GetExtension(item.Name) = ".html" Then
                                '//don't set match - same name but new size means download file!
                                Exit For
                            Else
                                FoundMatch = False
                                Exit For
                            End If
                        End If
                    End If
                Next
                If FoundMatch Then
                    filesToDownload.Add(item)
                End If
            Next

            RaiseTLEvent(TLEventType.ETMessage, pla, MakeDownloadList(filesToDownload))

            If UseSendFile Then
                If filesToDownload.Count OrElse ConfigFilesOnComputer.Count Then
                    ' The total is divided by 1000 with floating-point division and compared with
                    ' the free space less a 200000 margin. For example, a total of 50,000,000
                    ' gives 50,000; with a free space of 300,000 the limit is 100,000, so the
                    ' upload goes ahead.
                    If filesToDownload.TotalFileSize() / 1000 > (freespace - 200000) Then
                        RaiseTLErrorEvent(pla, "ERROR: Not enough free space to download files, please use File Manager to delete old files", ErrorList)
                        Continue For
                    End If
                    Dim xmSend As New XmSendFile
                    Dim listx As New List(Of XmSendFile.SendFileItem)
                    For Each fli As SmartFileItem In filesToDownload.List
                        ' An untagged file defaults to video. The tag is converted back to
                        ' MP500FileTypes, and each known type maps to its send type; 0 also maps
                        ' to video.
                        Dim ft As ExistingListObj.MP500FileTypes = ExistingListObj.MP500FileTypes.Video
                        If Not IsNothing(fli.Tag) Then
                            ft = Convert.ToInt32(fli.Tag)
                        End If
                        Dim sft As XmSendFile.SendFileTypes = XmSendFile.SendFileTypes.video
                        If ft = ExistingListObj.MP500FileTypes.Browser Then
                            sft = XmSendFile.SendFileTypes.html
                        ElseIf ft = ExistingListObj.MP500FileTypes.Audio Then
                            sft = XmSendFile.SendFileTypes.music
                        ElseIf ft = ExistingListObj.MP500FileTypes.Picture Then
                            sft = XmSendFile.SendFileTypes.picture
                        ElseIf ft = ExistingListObj.MP500FileTypes.Playlist Then
                            sft = XmSendFile.SendFileTypes.playlist
                        ElseIf ft = 0 Then
                            sft = XmSendFile.SendFileTypes.video
                        End If

                        Dim si As New XmSendFile.SendFileItem(fli.FullName, sft)
                        listx.Add(si)
                    Next
                    ' Config files are appended on every load, so an upload happens even when no
                    ' media changed, as long as the Config folder holds files.
                    If ConfigFilesOnComputer.Count Then
                        For Each fli As SmartFileItem In ConfigFilesOnComputer.List
                            Dim si As New XmSendFile.SendFileItem(fli.FullName, XmSendFile.SendFileTypes.config)
                            listx.Add(si)
                        Next
                    End If
                    If filesToDownload.Count Then
                        RaiseTLEvent(TLEventType.ETMessage, pla, "Uploading in progress ...")
                    End If
                    ' These class-level fields are set before SendFiles so the progress, start and
                    ' complete callbacks see this player's values. The event is reset so that
                    ' WaitForSendFile waits for this upload and not an earlier one. SendFileError
                    ' is read only after the wait.
                    sendFileEvent.Reset()
                    SendFileProgressBase = (pc - 1) * 100
                    SendFileProgressTotal = cc
                    SendFilePlayer = pla
                    SendFileError = False
                    ' The storage device depends on androidFlag as it stands after the file query:
                    ' hdd when it is True, sd otherwise.
                    If androidFlag Then
                        xmSend.SendFiles(pla, listx, New XmSendFile.UpdateProgressDelegate(AddressOf UpdateProgress), New XmSendFile.SendFileCompleteDelegate(AddressOf SendFileComplete), New XmSendFile.SendFileStartUploadDelegate(AddressOf SendFileStart), XmSendFile.SendFileStorageDevice.hdd)
                    Else
                        xmSend.SendFiles(pla, listx, New XmSendFile.UpdateProgressDelegate(AddressOf UpdateProgress), New XmSendFile.SendFileCompleteDelegate(AddressOf SendFileComplete), New XmSendFile.SendFileStartUploadDelegate(AddressOf SendFileStart), XmSendFile.SendFileStorageDevice.sd)
                    End If
                    WaitForSendFile()
                    If SendFileError Then
                        RaiseTLErrorEvent(pla, String.Format("ERROR: File uploading error: {0}", SendFileErrorMessage), ErrorList)
                        Continue For
                    End If

                    RaiseTLEvent(TLEventType.ETMessage, SendFilePlayer, String.Format("{0}File uploading complete ...", vbNewLine))
                End If
            End If


            Dim resps As String = ""
            ' The schedule is started by name through XAPPManagerComm on XMPORT, with society_id
            ' still empty. A communication failure skips this player before any reply is checked.
            If Not XAPPManagerComm.SendCommand(pla.IPAddress, MP80Command.Format(pla, String.Format("PLAY_QS_SCHEDULE({0})", "SchedulerContent.xml")), resps, society_id, MP700DEF.XMPORT) Then
                RaiseTLErrorEvent(pla, "ERROR: Failed to start layout due to communication error", ErrorList)
                Continue For
            End If

            ' String.Compare is case-sensitive, so any reply other than exactly "OK" counts as a
            ' failure to start the layout.
            If String.Compare(resps, "OK") <> 0 Then
                RaiseTLErrorEvent(pla, "ERROR: Player failed to start layout", ErrorList)
                Continue For
            End If
            If String.Compare(resps, "OK") <> 0 Then
                RaiseTLErrorEvent(pla, "ERROR: Player failed to set startup item", ErrorList)
                Continue For
            End If

            ' These three events are raised only after the upload and the start command have both
            ' succeeded for this player.
            RaiseTLEvent(TLEventType.ETPlayListLoaded, pla, "loaded play list")
            RaiseTLEvent(TLEventType.ET_layout_loaded, pla, "loaded layout")
            RaiseTLEvent(TLEventType.ETMessage, pla, "Schedule loaded" & Chr(13) & Chr(10))

        Next

        ' A single-player run resets the idle loop for that player's address with the argument 2.
        ' Otherwise the parameterless overload is used.
        If players.Count = 1 Then
            ResetIdleLoop(players(0).IPAddress, 2)
        Else
            ResetIdleLoop()
        End If


        ' After the loop pc equals the player count, so this reports pc*100, which equals cc. With
        ' 3 players that is 300 of 300, and with no players it is 0 of 0.
        RaiseET_command_progress((pc - 1) * 100 + 100, cc)

        ' ecnt is used as a Boolean. Any logged message, including a server-copy error that did
        ' not stop a load, turns the result into failure, and the count is passed in
        ' CompleteStatus.
        Dim ecnt As Integer = ErrorList.Count
        If ecnt Then
            RaiseTLEvent(TLEventType.ETMessage, Nothing, Chr(13) & Chr(10) & "Error List: ")
            For Each s As String In ErrorList
                RaiseTLEvent(TLEventType.ETMessage, Nothing, s)
            Next
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, Chr(13) & Chr(10) & "Load/Play failed! May need to try again.", New CompleteStatus(ecnt, False))
        Else
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Load/Play successful", New CompleteStatus(0, False))
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing, leaving errmsg unchanged, when opening the URL fails. If reading fails
    ''' instead, the exception propagates after the Finally block closes the reader and disposes the
    ''' client. StreamReader uses its default encoding detection.
    ''' </summary>
    Private Function GetHTMLSource(ByVal url As String, ByRef errmsg As String) As String
        Dim c As New System.Net.WebClient()
        Dim doc As String
        Dim stream As Stream
        Dim StrmReader As StreamReader
        Try
            stream = c.OpenRead(url)
            StrmReader = New StreamReader(stream)
        Catch ex As Exception
            c.Dispose()
            Return Nothing
        End Try
        Try
            doc = StrmReader.ReadToEnd()
        Finally
            StrmReader.Close()
            c.Dispose()
        End Try
        Return doc
    End Function
    ''' <summary>
    ''' Returns True only when a Package child of the root carries Type, Version and Url.
    ''' XmlResolver is set to Nothing so loading resolves no external resources. A missing attribute
    ''' makes Attributes(...) return Nothing, and the .Value access then throws into the Catch,
    ''' which returns False. Outputs assigned before the failure keep their new values.
    ''' </summary>
    Private Function ParseUpdateFile(ByVal source As String, ByRef type As String, ByRef version As String, ByRef url As String) As Boolean
        Dim status As Boolean = True
        Try
            Dim xmlDoc As New System.Xml.XmlDocument()
            xmlDoc.XmlResolver = Nothing
            Dim str As String
            xmlDoc.LoadXml(source)
            Dim root As XmlElement = xmlDoc.DocumentElement
            str = "Package"
            Dim nod As XmlNode
            nod = root.SelectSingleNode(str)
            If nod Is Nothing Then
                Return False
            End If
            str = nod.Attributes("Type").Value
            If Not IsNothing(str) Then
                type = str
            Else
                status = False
                Exit Try
            End If
            str = nod.Attributes("Version").Value
            If Not IsNothing(str) Then
                version = str
            Else
                status = False
                Exit Try
            End If
            str = nod.Attributes("Url").Value
            If Not IsNothing(str) Then
                url = str
            Else
                status = False
                Exit Try
            End If
        Catch ex As Exception
            status = False
        End Try
        Return status
    End Function
#End Region

End Class
