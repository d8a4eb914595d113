Imports System.Net
Imports System.Threading
Imports System.IO
Imports CCMServerLib.TPlayer
Imports CelabsCloudAPI
Imports System.Web
Imports System.Net.NetworkInformation
Imports System.Threading.Thread
Imports System.Collections.Concurrent
Imports System.Security.Cryptography
Imports ICSharpCode.SharpZipLib.Zip

Partial Public Class TNETLoader

    Public Event IdleLoopStatus As IdleLoopStatusHandler  'Idle status events
    Public Event TLEvent As TLEventHandler   'Loader status events
    Public Event SNMPResultEvent As SNMPResultEventHandler 'Result of SNMP query

    Private Const TNET300_idleDetect As String = "10"
    Private Const TNET300_defaultIdlePlaylist As String = "F0"

    Private Const MINIMUM_IDLE_PING_TIME As Integer = 1 'must be at least 1

    Private IdleLoopLock As New Object
    Private IdleLoopCompleteEvent As New ManualResetEvent(False)

    Private m_threadBGLoader As Thread              'Background loader thread
    ''' <summary>
    ''' Interlocked.Exchange with True stores -1 in these Integer flags. Readers must test zero
    ''' versus non-zero only, never compare with 1.
    ''' </summary>
    Private m_bCancel As Integer                    'background resource -- must use Interlocked to access
    Private m_bBusy As Integer                      'background resource -- must use Interlocked to access
    Private m_bExitIdleLoop As Integer = 0          'background resource -- must use Interlocked to access
    Private m_IdleLoopComplete As Integer = 0       'background resource -- must use Interlocked to access

    Private CommandQueue As BlockingQueue

    Private m_bServerDownloadActive As Integer      'true if TNET300 is downloading it's player application

    Private m_FilePath As String                    'file path to local server when m_bServerDownloadActive = true
    Private m_ServerPort As Integer                 'port to local server when m_bServerDownloadActive = true

    Private m_lastFilePath As String                'Most recently used file path
    Private m_lastServerPort As Integer             'Most recently used server port

    Private m_bAutoMode As Boolean                  'When true do not dismiss message boxes on errors and use Auto-server
    Private m_bIdleLoopEnabled As Boolean = False   'When true auto idle play/download will occur

    Private m_IdleStateData As IdleStateData

    Private Sub ParseCurrentItemString(ByVal status_string As String, ByRef cid1 As CurrentItemData, ByRef cid2 As CurrentItemData)

        Dim trimChars(3) As Char
        trimChars(0) = """"c
        trimChars(1) = " "c
        trimChars(2) = ControlChars.Cr
        trimChars(3) = ControlChars.Lf
        Dim trimmed As String = status_string.Trim(trimChars)

        ' Both results start invalid, so any status whose field count is not exactly 10 leaves
        ' both Valid = False. Only a 10-field status fills both items.
        cid1.Valid = False
        cid2.Valid = False

        Dim fields() As String = trimmed.Split(","c)

        If fields.Length = 10 Then
            cid1.Valid = True
            cid1.PlaylistFileName = fields(0)
            cid1.PlayListName = fields(1)
            cid1.StateText = fields(2)
            cid1.ItemName = fields(3)
            cid1.StateCode = 0
            ' A state field that is not a plain integer but starts with "26" is taken as state 26
            ' and the item name gets a "Tuner " prefix. For example "26x" with item "5" gives
            ' StateCode 26 and "Tuner 5". A plain "26" parses to 26 and leaves the name unchanged.
            ' Any other non-numeric value leaves StateCode at 0.
            If fields(4).Length <> 0 AndAlso Not Integer.TryParse(fields(4), cid1.StateCode) AndAlso fields(4).StartsWith("26") Then
                cid1.StateCode = 26
                cid1.ItemName = String.Format("Tuner {0}", fields(3))
            End If

            cid2.Valid = True
            cid2.PlaylistFileName = fields(5)
            cid2.PlayListName = fields(6)
            cid2.StateText = fields(7)
            cid2.ItemName = fields(8)
            cid2.StateCode = 0
            If fields(9).Length <> 0 AndAlso Not Integer.TryParse(fields(9), cid2.StateCode) AndAlso fields(9).StartsWith("26") Then
                cid2.StateCode = 26
                cid2.ItemName = String.Format("Tuner {0}", fields(8))
            End If
        End If

    End Sub

    Private lastIdleLoopStatusHandler As IdleLoopStatusHandler
    ''' <summary>
    ''' Only the handler set through this method is replaced. Handlers added to the event by other
    ''' means stay attached.
    ''' </summary>
    Public Sub SetIdleLoopStatusHandler(idleStatusHandler As IdleLoopStatusHandler)

        If lastIdleLoopStatusHandler IsNot Nothing Then
            RemoveHandler IdleLoopStatus, lastIdleLoopStatusHandler
        End If
        lastIdleLoopStatusHandler = idleStatusHandler
        AddHandler IdleLoopStatus, idleStatusHandler

    End Sub

    Private lastTLEventHandler As TLEventHandler
    Public Sub SetTLEventHandler(TLEventHandler As TLEventHandler)

        If lastTLEventHandler IsNot Nothing Then
            RemoveHandler TLEvent, lastTLEventHandler
        End If
        lastTLEventHandler = TLEventHandler
        AddHandler TLEvent, TLEventHandler

    End Sub

    Private Function PreChecks(ByVal Action As String, ByVal ActionData As Object)

        If IsBusy() Then
            ' A rejected call reports through the same completion event a finished command uses,
            ' and PerformAction returns False.
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "ERROR: Loader is busy", New CompleteStatus(TNETLoaderResults.TNETLoaderError, False))
            Return False
        End If

        Dim bOK As Boolean = True

        ' Names listed here, including the empty cases, are accepted. Case Else is the only
        ' rejection path. INT_EXIT_THREAD never comes through here, because StopBackGroundProcess
        ' queues it directly.
        Select Case Action
            Case Commands.stop_play.ToString, "START_IDLE_LOOP", "STOP_IDLE_LOOP", "SET_HOT_PLAYER", "DELETE_INFO_SCREEN"
            Case Commands.quick_delete_files.ToString
            Case Commands.load_play.ToString
            Case Commands.show_identify_screen.ToString
            Case Commands.set_time.ToString
            Case Commands.get_time.ToString
            Case Commands.upload_files.ToString
            Case Commands.smart_get_files_700.ToString
            Case Commands.set_browser_resolution.ToString
            Case Commands.load_scheduler.ToString
            Case Commands.load_button_configuration.ToString
            Case Commands.get_player_sync_mode.ToString
            Case Commands.set_player_sync_mode.ToString
            Case Commands.get_item.ToString
            Case Commands.set_item.ToString
            Case Commands.update_player_app.ToString
            Case Commands.player_play_pl.ToString
            Case Commands.load_project.ToString
            Case Commands.set_time_zone.ToString
            Case Commands.dumb_load.ToString
            Case Else
                RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "ERROR: Invalid request", New CompleteStatus(TNETLoaderResults.TNETLoaderError, False))
                bOK = False
        End Select

        Return bOK

    End Function

    Public Function PerformAction(ByVal Action As String, ByVal ActionData As Object) As Boolean

        If Not PreChecks(Action, ActionData) Then
            Return False
        End If

        ' The worker is started on the first accepted action. A Thread can be started only once,
        ' so no action can run after Close has ended the worker.
        StartBackGroundProcess()
        PushCommand(Action, ActionData)
        Return True

    End Function

    Public Function PerformAction(ByVal Action As Commands, ByVal ActionData As Object) As Boolean

        If Not PreChecks(Action.ToString, ActionData) Then
            Return False
        End If

        StartBackGroundProcess()
        PushCommand(Action.ToString, ActionData)
        Return True

    End Function

    Public Sub Close(ByVal callback As LoaderClosed)
        StopBackGroundProcess(callback)
    End Sub

    Private Sub StartBackGroundProcess()

        'this is not thread safe... but calls to this method are also not expected to be thread safe

        If m_threadBGLoader.IsAlive = False Then
            m_threadBGLoader.Start()
        End If

    End Sub

    Public Sub StopBackGroundProcess(ByVal callback As LoaderClosed)
        mClosedCallback = callback
        ' Setting this first stops idle status events at once. INT_EXIT_THREAD is queued behind
        ' any pending commands, so those still run before the worker exits.
        Interlocked.Exchange(m_bExitIdleLoop, True)
        PushCommand("INT_EXIT_THREAD", 0)
        ' A worker that was never started still has to run, to end and call back.
        If (m_threadBGLoader.ThreadState And Threading.ThreadState.Unstarted) <> 0 Then m_threadBGLoader.Start()
    End Sub

    Private Sub BGLoaderThread()

        Dim cd As CommandObj

        Dim m_bExitThread As Boolean = False

        Do
            cd = PopCommand()

            'While running, we use a manual reset event instead of monitor.enter/exit, so late comers would literally have
            'to wait for the idleloop exit which is probably a bad idea if the late command was Set_Idle_Hot_Player, only
            'take the lock after we the idle loop has exited and we are out of the initialization pass.

            SyncLock (IdleLoopLock)
                ' Busy is set only while a command executes under the lock, until it reports
                ' completion. Commands already queued still run in order, and PreChecks rejects
                ' new actions only during execution.
                Interlocked.Exchange(m_bBusy, True)

                ' A Cancel that arrived before this command was dequeued skips the stop entirely
                ' and reports it as canceled.
                Try
                If cd.cmd = Commands.stop_play.ToString Then
                    If IsCanceled() Then
                        RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Stop operation canceled", New CompleteStatus(TNETLoaderResults.TNETLoaderError, True))
                    Else
                        RunStop(CType(cd.arg, StatusData))
                    End If
                ElseIf cd.cmd.Equals("START_IDLE_LOOP") Then
                    m_bIdleLoopEnabled = True
                    'START_IDLE_LOOP might be idempotent (which might be OK) but only do it if the thread is not alive otherwise we could hose the one currently alive
                    InitializeIdleStateData(CType(cd.arg, IdleLoopData))
                    ' State is reinitialized on every START_IDLE_LOOP, but the idle thread is
                    ' started only if it is not already running.
                    If m_threadIdleLoop.IsAlive = False Then
                        m_threadIdleLoop.Start()
                    End If
                ElseIf cd.cmd.Equals("STOP_IDLE_LOOP") Then
                    m_bIdleLoopEnabled = False
                ElseIf cd.cmd.Equals("INT_EXIT_THREAD") Then
                    m_bExitThread = True
                ElseIf cd.cmd.Equals("SET_RESOLUTION") Then
                    RunSetResolution(CType(cd.arg, ResolutionData))
                ElseIf cd.cmd.Equals("SET_HOT_PLAYER") Then
                    InternalSetIdleStateHotPlayer(cd.arg)
                ElseIf cd.cmd.Equals(Commands.quick_delete_files.ToString) Then
                    run_quick_delete_files(CType(cd.arg, args_quick_delete_files))

                ElseIf cd.cmd = Commands.load_play.ToString Then
                    run_load_play_700(CType(cd.arg, args_load_play))
                ElseIf cd.cmd = Commands.show_identify_screen.ToString Then
                    run_show_identify_screen(CType(cd.arg, args_show_identify_screen))

                ElseIf cd.cmd = Commands.set_time.ToString Then
                    run_set_time(CType(cd.arg, args_set_time))
                ElseIf cd.cmd = Commands.get_time.ToString Then
                    run_get_time(CType(cd.arg, args_get_time))
                ElseIf cd.cmd = Commands.smart_get_files_700.ToString Then
                    run_smart_get_files_700(CType(cd.arg, args_smart_get_files))
                ElseIf cd.cmd = Commands.load_scheduler.ToString Then
                    run_load_scheduler(CType(cd.arg, args_load_scheduler))
                ElseIf cd.cmd = Commands.load_button_configuration.ToString Then
                    run_load_button_configuration(CType(cd.arg, args_load_button_configuration))
                ElseIf cd.cmd = Commands.get_player_sync_mode.ToString Then
                    run_get_player_sync_mode(CType(cd.arg, args_get_player_sync_mode))
                ElseIf cd.cmd = Commands.set_player_sync_mode.ToString Then
                    run_set_player_sync_mode(CType(cd.arg, args_set_player_sync_mode))
                ElseIf cd.cmd = Commands.get_item.ToString Then
                    run_get_item(CType(cd.arg, args_get_item))
                ElseIf cd.cmd = Commands.set_item.ToString Then
                    run_set_item(CType(cd.arg, args_set_item))
                ElseIf cd.cmd = Commands.update_player_app.ToString() Then
                    run_update_player_app(CType(cd.arg, args_update_player_app))
                ElseIf cd.cmd = Commands.player_play_pl.ToString Then
                    run_play_player_pl(CType(cd.arg, args_play_player_pl))
                ElseIf cd.cmd = Commands.load_project.ToString Then
                    run_load_project(CType(cd.arg, args_load_project))
                ElseIf cd.cmd = Commands.set_time_zone.ToString Then
                    run_set_time_zone(CType(cd.arg, args_set_time_zone))

                ElseIf cd.cmd = Commands.dumb_load.ToString() Then
                    run_dumb_load(CType(cd.arg, args_dumb_load))
                ElseIf cd.cmd = Commands.upload_files.ToString OrElse cd.cmd = Commands.set_browser_resolution.ToString Then
                    ' Accepted by PreChecks, but no command runs them: they complete with an error.
                    RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "ERROR: Invalid request", New CompleteStatus(TNETLoaderResults.TNETLoaderError, False))

                End If
                Catch ex As Exception
                    ' A command that fails unexpectedly (e.g. a missing publish folder) completes with
                    ' an error instead of ending the program from this thread.
                    RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "ERROR: " & ex.Message, New CompleteStatus(TNETLoaderResults.TNETLoaderError, False))
                End Try

                ' The cancel flag is cleared after every command. So a Cancel affects only the
                ' command in progress, or the next one dequeued if nothing was running.
                Interlocked.Exchange(m_bCancel, False)
                Interlocked.Exchange(m_bBusy, False)
            End SyncLock

        Loop While (Not m_bExitThread)

        'wait on idle loop if it is still running... this would only happen if the bg thread has not received REAL commands in a
        'while and we are exiting.
        If m_threadIdleLoop.IsAlive Then IdleLoopCompleteEvent.WaitOne(10000, False)

        'cleanup callback
        If IsNothing(mClosedCallback) = False Then
            ' This runs on the worker thread after waiting up to 10 seconds for the idle loop,
            ' whether or not it completed. Windows Forms handlers must marshal to the UI thread.
            mClosedCallback.Invoke()
        End If

    End Sub

    Private Sub RunStop(ByVal SD As StatusData)

        Dim plist As List(Of PlayerObj) = SD.players

        For Each po As PlayerObj In plist

            RaiseTLEvent(TLEventType.ETMessage, po, "Stopping player " & po.PlayerName & " (" & po.IPAddress & ") ...", Nothing)

            Dim errmsg As String = ""

            ' A failed stop is reported and the loop moves on to the next player.
            If (StopAll(po, errmsg) = False) Then
                RaiseTLEvent(TLEventType.ETError, po, "ERROR: failed to stop " & po.PlayerName & "(" & po.IPAddress & ")", Nothing)
            End If

            ' Cancel is checked after each player. Returning here skips the idle loop reset and
            ' the final OK completion event.
            If IsCanceled() Then
                RaiseTLEvent(TLEventType.ETOperationComplete, po, "ERROR: Operation Canceled" & vbCrLf, New CompleteStatus(TNETLoaderResults.TNETLoaderError, True))
                Return
            End If

            RaiseTLEvent(TLEventType.ETMessage, po, "Stopped player " & po.PlayerName & " (" & po.IPAddress & ")", Nothing)

        Next 'po

        ' A single-player stop points the idle loop at that player with a 2-second wait. Otherwise
        ' only the ping counter is reset, and an empty list takes that branch too.
        If plist.Count = 1 Then
            ResetIdleLoop(plist(0).IPAddress, 2)
        Else
            ResetIdleLoop()
        End If

        RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Stop operation complete", New CompleteStatus(TNETLoaderResults.TNETLoaderOK, False))

    End Sub

    Private Sub InitializeIdleStateData(ByVal id As IdleLoopData)
        'create our idle state data structure
        'find the index to our "hot" player id
        m_IdleStateData.HotPlayerIndex = -1
        Dim pc As Integer = 0
        ' The first player whose IP matches becomes the hot player. HotPlayerIndex stays -1 when
        ' none match.
        For Each p As PlayerObj In id.players
            If p.IPAddress = id.hotPlayerIP Then
                m_IdleStateData.HotPlayerIndex = pc
                Exit For
            End If
            pc = pc + 1
        Next
        m_IdleStateData.players = id.players
        m_IdleStateData.currentPlayerIndex = 0  'always start with player index 0
        m_IdleStateData.pingTime = MINIMUM_IDLE_PING_TIME    'could dynamically adjust ping time if we start a zillion backround threads, should not do this here
        m_IdleStateData.pingTimeCounter = 0
        m_IdleStateData.bCheckHotPlayer = True

    End Sub

    Private Sub ResetIdleLoop()
        'used for time outs
        m_IdleStateData.pingTimeCounter = 0

    End Sub

    Private Sub ResetIdleLoop(ByVal ip As String, ByVal WaitSeconds As Integer)
        'ResetIdleLoop... set currentIdlePlayer ptr to player by ip and reset ping counter to WaitSeconds
        Dim pi As Integer = 0
        For Each po As PlayerObj In m_IdleStateData.players
            ' There is no Exit For, so if several players share the IP the last match wins. If
            ' none match, the current index is kept but the counter is still set.
            If po.IPAddress = ip Then
                m_IdleStateData.currentPlayerIndex = pi
            End If
            pi += 1
        Next

        m_IdleStateData.pingTimeCounter = WaitSeconds

    End Sub


#Region "Private load functions"

    Private Function MakeDownloadList(ByVal fl As SmartFileList) As String

        'DEBUG FUNCTION

        Dim dlist As String = ""

        If (fl.Count = 0) Then
            dlist = "Files to be loaded: <none>" & vbCrLf
        Else
            dlist = "Files to be loaded:" & vbCrLf

            'list files
            For Each li As SmartFileItem In fl.List
                dlist = dlist & String.Format("{0}, {1:d}", li.Name, li.Size) & " (" & Utilities.FormatBigNumber(li.Size) & ")" & vbCrLf
            Next
        End If

        'list total downlaod size
        dlist = dlist & vbCrLf & "Total size of files to be loaded: " & fl.TotalFileSize & " (" & Utilities.FormatBigNumber(fl.TotalFileSize) & ")" & vbCrLf

        Return dlist

    End Function

    Private Function MakePlayList(ByVal fl As SmartFileList) As String

        'DEBUG FUNCTION

        Dim dlist As String = ""

        If (fl.Count = 0) Then
            dlist = "Playlist: <none>" & vbCrLf
        Else
            dlist = "Playlist:" & vbCrLf

            'list files
            For Each li As SmartFileItem In fl.List
                dlist = dlist & li.Name & vbCrLf
            Next
        End If

        'list total number of files
        dlist = dlist & vbCrLf & "Total number of files in Playlist: " & fl.Count & vbCrLf

        Return dlist

    End Function

#End Region

    ''' <summary>
    ''' The function returns True whether or not detection worked. Callers can tell failure only by
    ''' an empty IPString.
    ''' </summary>
    Private Function AutoDetectServerIP(ByVal PlayerIP As String, ByRef IPString As String) As Boolean

        Dim s As String = NetworkUtils.DetermineLocalIP(PlayerIP)

        If (s.Length) Then
            IPString = s
            Return True
        End If

        'errors were already reported

        IPString = ""
        Return True ' returning true in error case too...

    End Function

    Private Function DoAutoModePause(ByVal seconds As Integer) As Boolean
        ' The loop runs seconds + 1 times, checking for cancel once a second. For example 5 gives
        ' about 6 seconds, and 0 still sleeps one second. It returns False as soon as a cancel is
        ' seen.
        For i As Integer = 0 To seconds
            Thread.Sleep(1000)
            If IsCanceled() Then
                Return False
            End If
        Next
        Return True

    End Function

    Private Function GetServerAddress() As String

        Dim localIPs = Dns.GetHostEntry(Dns.GetHostName)

        ' The URL uses the local host name rather than an IP address and carries no port.
        Return "http://" & localIPs.HostName

    End Function

#Region "Cancel Support Routines"

    Public Sub Cancel()
        Interlocked.Exchange(m_bCancel, True)
    End Sub

    Public Function IsBusy() As Boolean
        If Interlocked.Read(m_bBusy) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function IsCanceled() As Boolean
        If Interlocked.Read(m_bCancel) Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region


#Region "Command Queue Routines"

    Private Sub PushCommand(ByVal Command As String, ByVal Arg As Object)
        Dim CO As New CommandObj
        CO.cmd = Command
        CO.arg = Arg
        CommandQueue.Enqueue(CO)
    End Sub

    Private Function PopCommand() As CommandObj
        'this can return nothing if there are no more objects on the queue
        Return CType(CommandQueue.Dequeue, CommandObj)
    End Function

    Private Sub ClearCommandQueue()
        CommandQueue.Clear()
    End Sub

    Private Function CommandQueueCount() As Integer
        Return CommandQueue.Count
    End Function

#End Region


#Region "Event Callback Routines"

    Private Sub RaiseIdleLoopStatus(ByVal po As PlayerObj, ByVal IStatus As IdleStatus)

        Dim tle As New TLEventObj
        tle.EventType = TLEventType.ETIdleStatus
        tle.Message = ""
        tle.PlayerIP = po.IPAddress
        tle.PlayerName = po.PlayerName
        tle.EventTypeData = IStatus
        tle.PlayerMACAddress = po.MACAddress

        ' Once StopBackGroundProcess has set the exit flag, no further idle status events are
        ' raised.
        If (Interlocked.Read(m_bExitIdleLoop) = False) Then
            RaiseEvent IdleLoopStatus(tle)
        End If

    End Sub

    Private Sub RaiseTLEvent(ByVal eparms As EventParms)
        RaiseTLEvent(eparms.et, eparms.po, eparms.msg, eparms.EventData)
    End Sub

#End Region


#Region "Constructors, Member and Module Variables"

    Public UseSendFile As Boolean = False

    Public g_altmode As Boolean = True

    Private mClosedCallback As LoaderClosed = Nothing

    'player related constants

    'This is the browser PL, every player project uses it so we don't explicitly resource it
    Private Const MP700_BROWSER_PL As String = "h4"
    Private Const MP700_PL_NAME As String = "h4"
    Public Const FOREVER_DURATION As String = "999999999"
    Public Const BROWSER_FOREVER_DURATION As String = "99999999"

    Private m_threadIdleLoop As Thread

    Private ftpPlayer As PlayerObj

    ''' <summary>
    ''' Both threads are created here but not started. They are background threads, so they do not
    ''' keep the process alive.
    ''' </summary>
    Public Sub New()
        m_threadBGLoader = New Thread(AddressOf BGLoaderThread)
        m_threadBGLoader.IsBackground = True
        CommandQueue = New BlockingQueue
        m_bBusy = 0
        m_bCancel = 0
        m_bAutoMode = False
        m_IdleStateData = New IdleStateData
        m_threadIdleLoop = New Thread(AddressOf NewRunIdleLoop)
        m_threadIdleLoop.IsBackground = True
    End Sub

#End Region

#Region "SendFile Member and Module Variables"

    'Shared Data's
    Private m_FTPUploadState As Integer

    Private ProgressTimerElapsed As Boolean = True

    Private m_TotalBytesThisFile As Long = 0
    Private m_FTPFileCount As Integer = 0
    Private m_FTPMaxProgress As Integer = 0

    Private sendFileEvent As System.Threading.ManualResetEvent = New System.Threading.ManualResetEvent(False)
    Private SendFilePlayer As PlayerObj
    Private SendFileError As Boolean = False

    Private SendFileErrorMessage As String = ""

    Private syncCommandEvent As System.Threading.CountdownEvent = Nothing

#End Region

End Class
