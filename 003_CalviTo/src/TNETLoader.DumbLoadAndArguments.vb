' Pushes the files of a local source directory to one or more players and can then start each
' player's startup script; the rest of the file defines the argument, event-data and status
' classes the loader's operations pass around. run_dumb_load handles players one at a time. For
' each player it gets the player's existing file list and free space, scans six fixed subfolders
' of the source directory, and queues every file the player lacks or must refresh. It then uploads
' the queue through XmSendFile, waits for the transfer, and optionally sends the startup commands.
' Progress is reported on a scale of 100 units per player, failures for a player are collected for
' the final completion event, and cancellation ends the whole run at once.
Imports System.IO
Imports System.Net
Imports System.Threading
Imports System.Collections.Concurrent
Imports Newtonsoft

Partial Public Class TNETLoader

  ''' <summary>
  ''' Takes the argument object for one dumb-load request and processes each player on its own. A
  ''' failure for one player moves on to the next player. A cancellation returns at once, skipping
  ''' the remaining players, the idle-loop reset and the final summary.
  ''' </summary>
  Private Sub run_dumb_load(ByVal obj As args_dumb_load)
    Dim args As args_dumb_load = obj
    Dim players As List(Of PlayerObj) = args.players
    ' These six lists are created once and reused for every player. From the second player on they
    ' are cleared at the top of each iteration instead of being reallocated.
    Dim sfl_source As New SmartFileList
    Dim sfl_dest As New SmartFileList
    Dim sflNotOnPl As New SmartFileList
    Dim sflRemove As New SmartFileList
    Dim sflNeedUpdate As New SmartFileList
    Dim sflMissingFiles As New SmartFileList
    Dim lstErrors As New List(Of String)
    Dim sres As String = ""
    ' Establish total progress resolution for each four steps to
    ' sum to 100, times number of players to present accurate progress.
    Dim maxLevel As Integer = players.Count * 100
    ' One-based index of the current player. Each progress value below is (progressSeqNo - 1) *
    ' 100 plus a step offset: for example, the second of three players reporting its +20 step
    ' gives 120 of 300.
    Dim progressSeqNo As Integer = 0
    Dim s As String
    Dim errCnt As Integer

    ' Initial progress is 1 unit out of maxLevel. With an empty player list, maxLevel is 0 and the
    ' loop body never runs.
    RaiseET_command_progress(1, maxLevel)

    For Each player In players
      progressSeqNo += 1

      ' The first player starts with freshly constructed lists, so clearing is only needed from
      ' the second player on.
      If progressSeqNo > 1 Then
        sfl_source.Clear()
        sfl_dest.Clear()
        sflNotOnPl.Clear()
        sflRemove.Clear()
        sflNeedUpdate.Clear()
        sflMissingFiles.Clear()
      End If

      ' Display log startup messages.
      If player.PlayerName.Length() Then
        RaiseTLEvent(TLEventType.ETMessage, player, "Loading files to player " & player.PlayerName & _
          "(" & player.IPAddress & ") ...", Nothing)
      Else
        RaiseTLEvent(TLEventType.ETMessage, player, "Loading files to player " & player.IPAddress & " ...", Nothing)
      End If

      ' Build list of existing files on player.
      Dim args_get_files As New args_smart_get_files
      Dim getAndroidFilesReady As Boolean = True
      args_get_files.forceUpdate = False
      ' A player whose InSync flag is False requests forceUpdate; an in-sync player leaves it
      ' False.
      If player.InSync = False Then args_get_files.forceUpdate = True
      ' Fill in MAC address, it's used to build player unique
      ' target directory path on local computer.
      args_get_files.mac = player.MACAddress
      args_get_files.player = player

      Dim ed As New ed_smart_get_files_700
      ' The helper fills ed.mediaLists and returns a status code. 0 is treated as a failure for
      ' this player only, -1 as cancellation of the whole run, and any other value lets the load
      ' continue.
      Dim err As Integer = _run_smart_get_files_Android(args_get_files, getAndroidFilesReady, ed)

      If err = 0 Then
        s = "ERROR: Failed to get existing files on player"
        RaiseTLErrorEvent(player, s, lstErrors)
        Continue For
      End If

      If err = -1 Then
        RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
        Exit Sub
      End If

      ' Save existing file list on player in SmartFileList.
      Dim playerFreeSpace As Long = 0
      ' Only the first media list whose mediaTypeIndex is 2 or 3 is used. If none matches,
      ' sfl_dest stays empty and playerFreeSpace stays 0. Every source file is then treated as
      ' new, and the free-space check below refuses the upload whenever files are queued.
      For Each mediaList In ed.mediaLists
        If mediaList.mediaTypeIndex = 2 OrElse mediaList.mediaTypeIndex = 3 Then
          ' After this assignment sfl_dest refers to the media list's own SmartFileList object.
          ' The Clear at the start of the next player therefore empties that object rather than
          ' the list created above.
          sfl_dest = mediaList.filesOnPlayer
          playerFreeSpace = mediaList.freeSpace
          Exit For
        End If
      Next

      ' Update total progress resolution, update files on player done.
      RaiseET_command_progress((progressSeqNo - 1) * 100 + 10, maxLevel)

      ' ---------- Got existing files on player ----------
      ' Collect all files in source directory to SmartFileList, including configuration files.
      Dim subDirs As String() = {"Config", "Html", "Image", "Playlist", "Music", "Video"}
      Dim subDirTypes() As ExistingListObj.MP500FileTypes = {ExistingListObj.MP500FileTypes.Config, ExistingListObj.MP500FileTypes.Browser, ExistingListObj.MP500FileTypes.Picture, ExistingListObj.MP500FileTypes.Playlist, ExistingListObj.MP500FileTypes.Audio, ExistingListObj.MP500FileTypes.Video}
      For i As Integer = 0 To subDirs.Count() - 1
        Dim dirInfo As New DirectoryInfo(Path.Combine(args.sourceDir, subDirs(i)))
        ' Only files directly inside each subfolder are taken. GetFiles throws
        ' DirectoryNotFoundException if one of the six folders is absent under sourceDir, and
        ' nothing here catches it.
        Dim fileInfo As FileInfo() = dirInfo.GetFiles("*.*", SearchOption.TopDirectoryOnly)
        For Each file In fileInfo
          Dim itm As New SmartFileItem(file.FullName, file.Length)
          itm.Tag = subDirTypes(i)
          sfl_source.Add(itm)
        Next
      Next

      ' Cancellation is checked after the local scan, before any comparison or upload for this
      ' player starts.
      If IsCanceled() Then
        RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
        Exit Sub
      End If

      ' Update total progress resolution, getting lists done.
      RaiseET_command_progress((progressSeqNo - 1) * 100 + 20, maxLevel)

      ' Generate files that are missing on computer, but exist in player.
      If sflMissingFiles.Count Then
        Dim flist As SmartFileList = sflMissingFiles.NotInThisList(sfl_dest, True, True)
        If flist.Count() Then
          ' File(s) not found and cannot be download.  
          ' These file(s) may have been deleted since the playlist is created.
          For Each itm In flist.List
            s = "ERROR: File not found and cannot be downloaded, " & itm.FullName
            RaiseTLErrorEvent(player, s, lstErrors)
          Next
          Continue For
        Else
          For Each itm In sflMissingFiles.List
            s = "Warning! File not found on computer, but exists on player, " & itm.FullName
            RaiseTLEvent(TLEventType.ETMessage, player, s, Nothing)
          Next
        End If
      End If

      ' Update files need uploading, excluding bookmark files (*.json),
      ' html files and js files since they can be different even the
      ' content is the same.  The file dates are used to determine
      ' if their content are different.
      For Each sItem In sfl_source.List
        Dim bNew As Boolean = True
        For Each dItem In sfl_dest.List
          If sItem.Name = dItem.Name Then
            ' CInt on both tags requires each Tag to hold a numeric value. Source tags are the
            ' MP500FileTypes values set during the scan above.
            Dim tagS As Integer = CInt(sItem.Tag)
            Dim tagD As Integer = CInt(dItem.Tag)
            If tagS = tagD Then
              If sItem.Size <> dItem.Size OrElse Path.GetExtension(sItem.Name) = ".html" OrElse
                Path.GetExtension(sItem.Name) = ".json" OrElse Path.GetExtension(sItem.Name) = ".js" Then
                Exit For ' file needs to be updated
              ElseIf Path.GetExtension(sItem.Name) = ".txt" Then
                ' We always update if the file is a schedule file due to 15 minute rule
                Exit For ' file needs to be updated
              End If
              ' Reached only when name, tag and size all agree and no always-update extension
              ' applies, so the file is left off the upload list.
              bNew = False
              Exit For
            End If
          End If
        Next
        ' A name found only with a different tag, or not found at all, also leaves bNew True, so
        ' the file is uploaded.
        If bNew Then
          sflNeedUpdate.Add(sItem)
        End If
      Next
      ' The computed upload list is logged even when it is empty or when UseSendFile is off.
      RaiseTLEvent(TLEventType.ETMessage, player, MakeDownloadList(sflNeedUpdate), Nothing)

      ' Uploading happens only when UseSendFile is set and at least one file is queued. Otherwise
      ' the player goes straight to the optional startup step.
      If UseSendFile AndAlso sflNeedUpdate.Count Then
        ' TotalFileSize is divided by 1000 to compare it with playerFreeSpace, keeping 200,000
        ' units in reserve. For example, 150,000,000 queued gives 150,000; 300,000 free minus
        ' 200,000 leaves 100,000, so the load is refused. The message multiplies the free space by
        ' 1000 back for display.
        If sflNeedUpdate.TotalFileSize / 1000 > (playerFreeSpace - 200000) Then
          Dim msgError As String = "ERROR: Not enough free space to download files, please make sure SD card is installed or use File Manager to delete old files as needed"
          msgError = $"{msgError} - {Utilities.FormatBigNumber(playerFreeSpace * 1000)} free"
          RaiseTLErrorEvent(player, msgError, lstErrors)
          Continue For
        End If
        Dim xmSendFile As New XmSendFile
        Dim sendfileFiles As New List(Of XmSendFile.SendFileItem)
        ' Each queued file's tag is mapped to a send type. Browser maps to html and Audio to
        ' music, and video is the fallback when the tag is Nothing or matches none of the
        ' branches.
        For Each item In sflNeedUpdate.List
          Dim mptype As ExistingListObj.MP500FileTypes
          mptype = ExistingListObj.MP500FileTypes.Video
          If IsNothing(item.Tag) = False Then
            ' Convert.ToInt32 turns the boxed tag into the enum's underlying value before the
            ' cast.
            mptype = CType(Convert.ToInt32(item.Tag), ExistingListObj.MP500FileTypes)
          End If
          Dim psftype As XmSendFile.SendFileTypes = XmSendFile.SendFileTypes.video
          If mptype = ExistingListObj.MP500FileTypes.Browser Then
            psftype = XmSendFile.SendFileTypes.html
          ElseIf mptype = ExistingListObj.MP500FileTypes.Audio Then
            psftype = XmSendFile.SendFileTypes.music
          ElseIf mptype = ExistingListObj.MP500FileTypes.Picture Then
            psftype = XmSendFile.SendFileTypes.picture
          ElseIf mptype = ExistingListObj.MP500FileTypes.Playlist Then
            psftype = XmSendFile.SendFileTypes.playlist
          ElseIf mptype = 0 Then
            psftype = XmSendFile.SendFileTypes.video
          ElseIf mptype = ExistingListObj.MP500FileTypes.Config Then
            psftype = XmSendFile.SendFileTypes.config
          End If
          Dim psfi As New XmSendFile.SendFileItem(item.FullName, psftype)
          sendfileFiles.Add(psfi)
        Next
        ' A cancellation here ends the run after the send list is built but before any file is
        ' sent.
        If IsCanceled() Then
          RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled", New CompleteStatus(1, True))
          Exit Sub
        End If
        If Not sflNeedUpdate.Count = 0 Then
          RaiseTLEvent(TLEventType.ETMessage, player, "Uploading in progress ...", Nothing)
        End If
        ' Class-level transfer state is reset and set for this player before SendFiles is called.
        ' The base and total match this player's 100-unit progress band. SendFileError is read
        ' after WaitForSendFile returns to decide whether this player failed.
        sendFileEvent.Reset()
        SendFileProgressBase = (progressSeqNo - 1) * 100
        SendFileProgressTotal = maxLevel
        SendFilePlayer = player
        SendFileError = False
        ' The getAndroidFilesReady flag given to the file-listing helper picks the storage device:
        ' True sends to hdd, and False sends to sd.
        If getAndroidFilesReady = True Then
          xmSendFile.SendFiles(player, sendfileFiles, AddressOf UpdateProgress, AddressOf SendFileComplete, AddressOf SendFileStart, XmSendFile.SendFileStorageDevice.hdd)
        Else
          xmSendFile.SendFiles(player, sendfileFiles, AddressOf UpdateProgress, AddressOf SendFileComplete, AddressOf SendFileStart, XmSendFile.SendFileStorageDevice.sd)
        End If
        WaitForSendFile()
        If SendFileError Then
          Dim msg As String = $"ERROR: File uploading error: {SendFileErrorMessage}"
          RaiseTLErrorEvent(player, msg, lstErrors)
          Continue For
        End If
        ' Logged against SendFilePlayer, which was set to this player above.
        RaiseTLEvent(TLEventType.ETMessage, SendFilePlayer, $"{vbNewLine}File uploading complete ...", Nothing)
      End If

      ' s is reset before the optional startup commands. Without tirggerStartup, the player is
      ' finished as soon as the upload step succeeds.
      s = ""
      ' Two commands are sent in order: first the debug setting, with debugWindow rendered as True
      ' or False, then DO_STARTUP. A communication failure on either one skips this player.
      If args.tirggerStartup Then
        ' Only supports startup script after upgrading to 21 or newer.
        If Not XAPPManagerComm.SendCommand(player.IPAddress, MP80Command.Format(player, $"ENABLE_SCRIPT_DEBUG({args.debugWindow.ToString})"), s, sres, MP700DEF.XMPORT) Then
          RaiseTLErrorEvent(player, "ERROR: Failed to start set debig mode", lstErrors)
          Continue For
        End If
        If Not XAPPManagerComm.SendCommand(player.IPAddress, MP80Command.Format(player, $"DO_STARTUP()"), s, sres, MP700DEF.XMPORT) Then
          RaiseTLErrorEvent(player, "ERROR: Failed to start script due to communication error", lstErrors)
          Continue For
        End If
        ' String.Compare returns non-zero when the reply differs from OK, so any other reply,
        ' including an empty one, counts as a failed start.
        If String.Compare(s, "OK") Then
          RaiseTLErrorEvent(player, "ERROR: Player failed to start script", lstErrors)
          Continue For
        End If
      End If
      RaiseTLEvent(TLEventType.ETMessage, player, "files loaded" & ControlChars.CrLf, Nothing)
    Next

    ' With a single player, the idle loop is reset for that player's address; otherwise the
    ' overload with no arguments is used. This is reached only when the loop finishes without
    ' cancellation.
    If players.Count = 1 Then
      ResetIdleLoop(players(0).IPAddress, 2)
    Else
      ResetIdleLoop()
    End If

    ' After the loop this equals players.Count * 100, which is maxLevel, so progress ends full
    ' even when some players were skipped.
    RaiseET_command_progress((progressSeqNo - 1) * 100 + 100, maxLevel)
    ' Finally generate the list of files originally in PlayList but not found
    ' in source directory to inform users.
    errCnt = lstErrors.Count()
    ' Any non-zero count lists every collected message with no player attached, then completes
    ' with that count and Canceled set to False.
    If errCnt Then
      RaiseTLEvent(TLEventType.ETMessage, Nothing, vbNewLine & "Error List: ", Nothing)
      For Each errMsg In lstErrors
        RaiseTLEvent(TLEventType.ETMessage, Nothing, errMsg, Nothing)
      Next
      RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, vbNewLine & _
        "Load/Play failed! May need to try again.", New CompleteStatus(errCnt, False))
    Else
      RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Load/Play successful", New CompleteStatus(0, False))
    End If
  End Sub

#Region "Class Definitions"
  ''' <summary>
  ''' Bundles the parts of one event to raise: its type, an optional player, the message and event
  ''' data.
  ''' </summary>
  Private Class EventParms
    Public et As TLEventType
    Public po As PlayerObj
    Public msg As String
    Public EventData As Object
  End Class

  Public Class FilesOnPlayerData
    Public FilesOnPlayer As SmartFileList
    Public FreeSpace As Long
  End Class

  Public Class GetFileParms
    Public player As PlayerObj
  End Class

  ''' <summary>
  ''' Input to the smart file-listing helper. run_dumb_load sets forceUpdate from player.InSync and
  ''' copies player.MACAddress into mac.
  ''' </summary>
  Public Class args_smart_get_files
    Public player As PlayerObj
    Public mac As String      ' used only for debugging on filesOnPlayer
    Public forceUpdate As Boolean = False
  End Class

  Public Class args_quick_delete_files
    Public player As PlayerObj
  End Class

  ''' <summary>
  ''' Options for a load-and-play request. Its three copy lists start empty rather than Nothing,
  ''' unlike args_load_scheduler and args_load_project, whose lists must be assigned by the caller.
  ''' </summary>
  Public Class args_load_play
    Public players As List(Of PlayerObj)
    Public serverFilePath As String
    Public serverCopyFiles As Boolean
    Public bAutoDetectServerIP As Boolean
    Public bDeleteFilesNotInPlayList As Boolean = False
    Public bDoNotLoop As Boolean = False
    Public forceUpdate As Boolean = False
    Public ServerIP As String
    Public ServerPort As Integer
    Public LayoutPublishDir As String = ""       ' Not used if empty.
    Public LayoutName As String = ""             ' Not used if empty.
    Public VideosToCopy As New List(Of String)
    Public ImagesToCopy As New List(Of String)
    Public MusicToCopy As New List(Of String)
  End Class

  Public Class args_show_identify_screen
    Public players As List(Of PlayerObj)
    Public serverPort As Integer
    Public bAutoDetectServerIP As Boolean = True
    Public ServerIP As String
  End Class

  Public Class args_set_time
    Public players As List(Of PlayerObj)
    ''' <summary>
    ''' Nothing for a DateTime field is its default minimum value, not a null reference.
    ''' </summary>
    Public time As DateTime = Nothing       ' Use to set exact datetime if provided.
    Public useCurrent As Boolean = True     ' Set true to use current datetime.
    Public bReboot As Boolean = False       ' Set true to reboot if change is made.
  End Class

  Public Class args_get_time
    Public players As List(Of PlayerObj)
  End Class

  Public Class args_upload_files
    Public player As PlayerObj
    Public FilesToUpload As SmartFileList
    Public uploadPath As String ' should be a fully qualified remote path usually c:\storage\...\directory
    Public bAutoDetectServerIP As Boolean = True
    Public ServerIP As String
  End Class

  Public Class args_load_scheduler
    Public players As List(Of PlayerObj)
    Public serverFilePath As String
    Public serverCopyFiles As Boolean
    Public bAutoDetectServerIP As Boolean
    Public bDeleteFilesNotInPlayList As Boolean = False
    Public bDoNotLoop As Boolean = False
    Public forceUpdate As Boolean = False
    Public ServerIP As String
    Public ServerPort As Integer
    Public VideosToCopy As List(Of String)
    Public ImagesToCopy As List(Of String)
    Public MusicToCopy As List(Of String)
    Public schedulePublishDir As String = ""             ' Not used if empty.
  End Class

  Public Class args_update_player_app
    Public player As PlayerObj
    Public UpdateFileAddress As String = ""
    Public bCheckForUpdateOnly As Boolean = True
    Public UpdateQSKioskAddress As String = ""
    Public UpdateMP90UpdateAddress As String = ""
  End Class

  ''' <summary>
  ''' Result of an update check, pairing the availability flag with both version numbers. The only
  ''' constructor sets all three together, so there is no parameterless constructor.
  ''' </summary>
  Public Class ct_update_xapp_manager
    Public bUpdateAvailable As Boolean = False
    Public PlayerVersion As Integer = 0
    Public NewVersion As Integer = 0

    Public Sub New(ByVal UpdateAvailable As Boolean, ByVal playerV As Integer, ByVal newV As Integer)
      bUpdateAvailable = UpdateAvailable
      PlayerVersion = playerV
      NewVersion = newV
    End Sub
  End Class

  Public Class args_update_firmware
    Public player As PlayerObj
    Public UpdateFileAddress As String = ""
    Public bCheckForUpdateOnly As Boolean = True
  End Class

  Public Class args_load_button_configuration
    Public players As List(Of PlayerObj)
    Public serverFilePath As String
    Public serverCopyFiles As Boolean
    Public bAutoDetectServerIP As Boolean
    Public bDeleteFilesNotInPlayList As Boolean = False
    Public bDoNotLoop As Boolean = False
    Public forceUpdate As Boolean = False
    Public ServerIP As String
    Public ServerPort As Integer
    Public VideosToCopy As New List(Of String)
    Public ImagesToCopy As New List(Of String)
    Public AudioFilesToCopy As New List(Of String)
    Public buttonConfigPublishDir As String = ""
  End Class

  Public Class args_get_player_sync_mode
    Public players As List(Of PlayerObj)
  End Class

  Public Class args_set_player_sync_mode
    Public players As List(Of PlayerObj)
  End Class
  Public Class args_play_player_pl
    Public players As List(Of PlayerObj)
  End Class

  Public Class args_load_project
    Public players As List(Of PlayerObj)
    Public serverFilePath As String
    Public bAutoDetectServerIP As Boolean
    Public bDeleteFilesNotInPlayList As Boolean = False
    Public bDoNotLoop As Boolean = False
    Public forceUpdate As Boolean = False
    Public ServerIP As String
    Public ServerPort As Integer
    Public VideosToCopy As List(Of String)
    Public ImagesToCopy As List(Of String)
    Public MusicToCopy As List(Of String)
    Public projectPublishDir As String = ""             ' Not used if empty.
    Public startFile As String = ""                     ' If not null or empty, only copy files in this list, and 
    Public PlaylistsToCopy As List(Of String)           ' list of files on PC to load. If project uses scheduler, it
    '                                                   ' can have only one playlist for multiple zones.
  End Class

  Public Class args_set_time_zone
    Public players As List(Of PlayerObj)
    Public timezoneID As String = ""
  End Class

  ''' <summary>
  ''' One command name with its value; args_set_item carries a list of these.
  ''' </summary>
  Public Class SetItemCommand
    Public Command As String = ""
    Public Value As String = ""

    Public Sub New(ByVal Command As String, ByVal Value As String)
      Me.Command = Command
      Me.Value = Value
    End Sub
  End Class

  Public Class args_get_item
    Public player As PlayerObj
    Public commands As New List(Of String)
  End Class
  Public Class args_set_item
    Public player As PlayerObj
    Public commands As New List(Of SetItemCommand)
  End Class

  ''' <summary>
  ''' Arguments read by run_dumb_load. sourceDir must contain the six subfolders scanned there,
  ''' tirggerStartup enables the two startup commands, and debugWindow is the value sent with the
  ''' first of them.
  ''' </summary>
  Public Class args_dumb_load
    Public players As List(Of PlayerObj)
    Public sourceDir As String = ""
    Public tirggerStartup As Boolean = False
    Public debugWindow As Boolean = False
  End Class

  Public Class ct_update_firmware
    Public bUpdateAvailable As Boolean = False
    Public PlayerVersion As Integer = 0
    Public NewVersion As Integer = 0

    Public Sub New(ByVal UpdateAvailable As Boolean, ByVal playerV As Integer, ByVal newV As Integer)
      bUpdateAvailable = UpdateAvailable
      PlayerVersion = playerV
      NewVersion = newV
    End Sub
  End Class

  Public Class ed_smart_get_files
    Public inSync As Boolean            ' inendeed, in sync with DB calculation
    Public mac As String                ' used for debugging
    Public filesOnPlayer As SmartFileList  ' return of player status
    Public freeSpace As Long            ' return of player status in kiobytes
  End Class

  Public Class ed_quick_delete_files
    Public deletedFiles As New SmartFileList
    Public failedFiles As New SmartFileList
  End Class

  Public Class ed_get_time
    Public playerTime As DateTime
    Public timezone As Integer
  End Class

  Public Class ed_get_modulator
    Public modulatorPresent As Boolean = False
    Public modulatorEnabled As Boolean = False
    Public modulatorChannel As Integer = 0
    Public outputControl As Integer = 0
    Public modulatorSettings As String = ""
  End Class

  '*****  Event Data *****************************************************
  Public Class ed_command_progress
    Public progressPercent As Integer = 0
  End Class

  ''' <summary>
  ''' Result of the Android file-listing helper: one MediaFiles entry per reported media list, each
  ''' with its own file list, free space and error text. run_dumb_load uses the first entry whose
  ''' mediaTypeIndex is 2 or 3.
  ''' </summary>
  Public Class ed_smart_get_files_700
    Public Class MediaFiles
      Public haveError As Boolean = False
      Public errMsg As String = ""
      Public filesOnPlayer As New SmartFileList
      Public freeSpace As Long = 0
      ''' <summary>
      ''' -1 marks an entry whose media type was not set; run_dumb_load's test for index 2 or 3
      ''' never selects it.
      ''' </summary>
      Public mediaTypeIndex As Integer = -1
      Public mediaTypeName As String = ""
    End Class
    Public inSync As Boolean = True       ' inendeed, in sync with DB calculation
    Public mac As String = ""             ' used for debugging
    Public mediaLists As New List(Of MediaFiles)
  End Class

  Public Class ed_get_sync_results
    Public syncResults As List(Of SyncResult) = Nothing ' return of player status
  End Class

  Public Class ed_set_sync_results
    Public setSyncResults As List(Of SyncResult) = Nothing
    Public getSyncResults As List(Of SyncResult) = Nothing ' return of player status
  End Class

  Public Class PlayerStatus
    Public BrowserPlaying As Boolean
    Public BrowserURL As String
    Public VideoPlaying As Boolean
    Public VideoFile As String
  End Class

  ''' <summary>
  ''' Payload of the completion event; the two-argument constructor leaves CommandName as unknown
  ''' and Tag as Nothing. run_dumb_load passes (1, True) on cancellation and the collected error
  ''' count with False at the end.
  ''' </summary>
  Public Class CompleteStatus
    Public errorCount As Integer = 0
    Public Canceled As Boolean = False
    Public CommandName As String = "unknown"
    Public Tag As Object = Nothing

    Public Sub New(ByVal errCount As Integer, ByVal iscanceled As Boolean)
      errorCount = errCount
      Canceled = iscanceled
    End Sub

    Public Sub New(ByVal errCount As Integer, ByVal iscanceled As Boolean, ByVal cmdName As String, ByVal Tag As Object)
      errorCount = errCount
      Canceled = iscanceled
      CommandName = cmdName
      Me.Tag = Tag
    End Sub
  End Class

  Public Class ProgressCounterData
    Public HumanReadableBytes As String
    Public Percent As String
    ''' <summary>
    ''' Formats the byte count through Utilities.FormatBigNumber, and the percentage as text with a
    ''' trailing percent sign; for example, pct 42 gives 42%.
    ''' </summary>
    Public Sub New(ByVal downloaded_size As Long, ByVal pct As Integer)
      HumanReadableBytes = Utilities.FormatBigNumber(downloaded_size)
      Percent = pct.ToString() & "%"
    End Sub
  End Class

  Public Class ResolutionSet
    Public NewResolution As Integer
  End Class

  '*****  Player Status **************************************************************
  Public Class IdleStatus
    Public PlayerState As TLPlayerState
    Public BrowserPlaying As Boolean = False
    Public BrowserURL As String = ""
    Public VideoPlaying As Boolean = False
    Public VideoFile As String = ""
    Public Schedule As String = ""
    Public SchedulePL As String = ""
    Public ScheduleLayout As String = ""
  End Class

  '***************************************************************************************
  Public Class TLEventObj
    Public EventType As TLEventType
    ' Use Player Properties to set events without a player.
    Public PlayerIP As String   ' backward compatibility
    Public PlayerName As String ' used by Me.Player if Player = Nothing
    ' optionally set player object.
    Public Player As PlayerObj
    Public TimeStamp As DateTime
    Public EventTypeData As Object
    Public Message As String            ' optional log message passed
    Public PlayerMACAddress As String   ' optional
  End Class

  Public Class args_load_button_config_MP7XX
    Public player As PlayerObj
    Public serverPort As Integer
    Public bAutoDetectServerIP As Boolean = True
    Public serverIP As String
    Public configFile As String = ""
    Public MediaFilesToDownload As SmartFileList
  End Class

  Private Class CurrentItemData
    Public Valid As Boolean
    Public PlaylistFileName As String
    Public PlayListName As String
    Public StateText As String
    Public ItemName As String
    Public StateCode As Integer
  End Class

  Public Class StatusData
    Public players As List(Of PlayerObj)
  End Class

  Public Class AutoModeData
    Public players As List(Of PlayerObj)
    Public serverFilePath As String
    Public serverPort As Integer
    Public serverIP As String
    Public serverCopyFiles As Boolean
  End Class

  Public Class DownloadData
    Public players As List(Of PlayerObj)
    Public serverFilePath As String
    Public serverPort As Integer
    Public serverIP As String
    Public serverCopyFiles As Boolean
    Public bAutoDetectServerIP As Boolean
    Public bDeleteFilesNotInPlayList As Boolean = False
    Public bDoNotLoop As Boolean = False
  End Class

  Public Class UpgradeData
    Public players As List(Of PlayerObj)
    Public serverPort As Integer
    Public IsFirmware As Boolean = True
    Public fileName As String
    Public bAutoDetectServerIP As Boolean = True
    Public serverIP As String
  End Class

  Public Class IdleLoopData
    Public players As List(Of PlayerObj)
    Public hotPlayerIP As String
  End Class

  Private Class IdleStateData
    Public players As New List(Of PlayerObj)
    Public currentPlayerIndex As Integer
    Public pingTimeCounter As Integer
    Public pingTime As Integer
    Public HotPlayerIndex As Integer
    Public bCheckHotPlayer As Boolean
  End Class

  Public Class DeleteFileData
    Public players As List(Of PlayerObj)
  End Class

  Public Class ResolutionData
    Public players As List(Of PlayerObj)
    Public NewResolution As Integer
    Public bReboot As Boolean = True
  End Class

  Public Class args_set_browser_resolution
    Public players As List(Of PlayerObj)
    Public NewBrowserResolution As Integer
    Public bReboot As Boolean = True
    Public Tag As Object = Nothing
  End Class

  Private Class CommandObj
    Public cmd As String
    Public arg As Object
  End Class

  Public Class StorageDevices
    Public HasUSB As Boolean = False
    Public HasSD As Boolean = False
    Public HasHDD As Boolean = False
  End Class

  Private Class QSFileDef
    Public Property typeIndex As Integer
    Public Property fileName As String
    Public Property fileSize As Long
  End Class

  ''' <summary>
  ''' Holds a file list and a free-space figure. The files setter casts the value to List(Of
  ''' QSFileDef), so assigning any other IList implementation throws InvalidCastException.
  ''' </summary>
  Private Class MyFileList
    Private m_files As New List(Of QSFileDef)
    Private _freeSpace As Long

    Public Sub New()
      ' Sets the property rather than the field; either way, the figure starts at 0.
      freeSpace = 0
    End Sub

    Public Property files As IList(Of QSFileDef)
      Get
        Return m_files
      End Get
      Set(ByVal value As IList(Of QSFileDef))
        m_files = CType(value, List(Of QSFileDef))
      End Set
    End Property

    Public Property freeSpace As Long
      Get
        Return _freeSpace
      End Get
      Set(ByVal value As Long)
        _freeSpace = value
      End Set
    End Property
  End Class

  ''' <summary>
  ''' One player's outcome: gotError marks a failure, and ResultMessage and ErrorMessage default to
  ''' empty strings.
  ''' </summary>
  Public Class SyncResult
    Public pobj As PlayerObj = Nothing
    Public gotError As Boolean
    Public ResultMessage As String = ""
    Public ErrorMessage As String = ""
  End Class

  ''' <summary>
  ''' Pairs a player with a results queue. The constructor stores the caller's queue object itself,
  ''' so results enqueued through it appear in the caller's queue.
  ''' </summary>
  Private Class SyncData
    Public pobj As PlayerObj = Nothing
    Public syncQueue As ConcurrentQueue(Of SyncResult) = Nothing

    Public Sub New(ByVal pobj As PlayerObj, ByRef syncQueue As ConcurrentQueue(Of SyncResult))
      Me.pobj = pobj
      Me.syncQueue = syncQueue
    End Sub
  End Class

#End Region
End Class
