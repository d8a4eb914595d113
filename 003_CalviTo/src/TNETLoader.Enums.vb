' Declares the loader's shared vocabulary: result codes, FTP upload states, event kinds, numeric
' command identifiers and player states, along with the delegate signatures its events and command
' callbacks use. DoXMCommandArgs and DoXMCommandResult both carry the same callback and user-data
' fields. That lets a caller's DoXMCommandCallback and its opaque user data pass from the outgoing
' command (IP plus command text) to the returned result (message, error flag, error text).
Partial Public Class TNETLoader
    Public Enum TNETLoaderResults
        TNETLoaderOK = 0
        TNETLoaderError = 1
    End Enum

    ''' <summary>
    ''' No explicit values are given, so the members are numbered 0 to 3 in declaration order.
    ''' </summary>
    Public Enum FTPUploadStates As Integer
        FTPWaiting
        FTPUploadInProgress
        FTPUploadComplete
        FTPUploadCompleteWithError
    End Enum

    ''' <summary>
    ''' Members are numbered implicitly from 0, so inserting one mid-list shifts the integer value
    ''' of every member after it.
    ''' </summary>
    Enum TLEventType As Integer
        ETPlayerStatus
        ETState
        ETMessage
        ETError
        ETFilesOnPlayer
        ETIdleStatus
        ETResolutionSet
        ETPlayListLoaded
        ETOperationComplete
        ETProgressCounter
        ET_smart_get_files
        ET_quick_delete_files
        ET_layout_loaded
        ET_run_load_progress
        ET_player_loaded
        ET_command_progress
        ET_get_time
        ET_get_modulator
        ET_smart_get_files_700
        ET_get_tuner
        ET_get_channel_scan_table
        ET_get_sync_results
        ET_set_sync_results
    End Enum

    ''' <summary>
    ''' Values are explicit, so reordering members keeps each command's number (e.g. get_time stays
    ''' 5).
    ''' </summary>
    Enum Commands As Integer
        quick_delete_files = 0
        load_play = 1
        stop_play = 2
        show_identify_screen = 3
        set_time = 4
        get_time = 5
        upload_files = 6
        smart_get_files_700 = 7
        set_browser_resolution = 8
        load_scheduler = 9
        load_button_configuration = 10
        get_player_sync_mode = 11
        set_player_sync_mode = 12
        get_item = 13
        set_item = 14
        update_player_app = 15
        player_play_pl = 16
        load_project = 17
        set_time_zone = 18
        dumb_load = 19
    End Enum

    ''' <summary>
    ''' Numbering starts at 2, so a default-initialized variable of this type holds 0, which matches
    ''' no named member.
    ''' </summary>
    Enum TLPlayerState As Integer
        PSUnknown = 2
        PSNoComm = 3
        PSVideoOn = 4
        PSVideoOff = 5
    End Enum

    Public Delegate Sub IdleLoopStatusHandler(ByVal eo As TLEventObj)
    Public Delegate Sub LoaderClosed()
    Public Delegate Sub SNMPResultEventHandler(ByVal SNMPError As Boolean, ByVal SNMPResult As String)
    Public Delegate Sub TLEventHandler(ByVal eo As TLEventObj)

    ''' <summary>
    ''' The callback receives the result text, an error flag and error text, plus the user data
    ''' passed in with the command.
    ''' </summary>
    Private Delegate Sub DoXMCommandCallback(ByVal resultMessage As String, ByVal gotError As Boolean, ByVal errorMessage As String, ByVal userData As Object)

    Private Class DoXMCommandArgs
        Public ip As String
        Public xmCommand As String
        Public UserCallBack As DoXMCommandCallback
        Public UserData As Object

        ''' <summary>
        ''' The strings start empty rather than Nothing; UserCallBack and UserData stay Nothing
        ''' until set.
        ''' </summary>
        Sub New()
            Me.ip = ""
            Me.xmCommand = ""
        End Sub
    End Class


    Private Class DoXMCommandResult

        Public resultMessage As String
        Public GotError As Boolean
        Public errorMessage As String
        Public UserCallBack As DoXMCommandCallback
        Public UserData As Object

        ''' <summary>
        ''' Result text and error text start empty and GotError starts False, so a result counts as
        ''' success unless something sets it otherwise.
        ''' </summary>
        Sub New()
            Me.resultMessage = ""
            GotError = False
            Me.errorMessage = ""
        End Sub
    End Class


End Class
