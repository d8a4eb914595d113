''' <summary>
''' Holds one snapshot of a player's layers (video, base web page, overlay web page and top
''' website), parsed from a comma-separated status string. createFromString needs at least nine
''' fields and otherwise returns Nothing: fields 0 to 8 give the video state, file type and item,
''' the base state and item, the overlay state and item, and then the playlist file and name.
''' Fifteen or more fields add the video, base and overlay names plus the top layer's state, item
''' and name. A numeric field that fails to parse becomes STATE_ERROR, or FILE_TYPE_NONE for the
''' file type, while absent optional fields keep their empty or zero defaults. A non-empty playlist
''' name goes to ParseSchedulerName, which splits it on '*' and fills the schedule, playlist and
''' layout names only when exactly four pieces result, so "*A*B*C" gives A, B and C; any other count
''' blanks all three.
''' </summary>
Public Class AndroidPlaybackState

    Public Const FILE_TYPE_NONE As Integer = 0
    Public Const FILE_TYPE_VIDEO As Integer = 1
    Public Const FILE_TYPE_STREAM As Integer = 2
    Public Const FILE_TYPE_IMAGE As Integer = 3

    Public Const STATE_IDLE As Integer = 0
    Public Const STATE_ACTIVE As Integer = 1
    Public Const STATE_ERROR As Integer = 2
    Public Const STATE_PAUSED As Integer = 3

    Public webBaseState As Integer = 0
    Public webBaseItem As String = ""
    Public webOverlayState As Integer = 0
    Public webOverlayItem As String = ""
    Public videoState As Integer = 0
    Public videoFileType As Integer = 0
    Public videoItem As String = ""
    Public playListFile As String = ""
    Public playListName As String = ""
    Public ScheduleName As String = ""
    Public SchedulePlaylistName As String = ""
    Public ScheduleLayoutName As String = ""

    Public videoName As String = ""
    Public webBaseName As String = ""
    Public webOverlayName As String = ""
    Public websiteTopState As Integer = 0
    Public websiteTopItem As String = ""
    Public websiteTopName As String = ""

    Public Shared Function createFromString(ByVal state As String) As AndroidPlaybackState
        Dim a As AndroidPlaybackState = New AndroidPlaybackState()
        Dim field As String() = state.Split(","c)
        If (field.Length >= 9) Then
            If (Integer.TryParse(field(0), a.videoState) = False) Then a.videoState = STATE_ERROR
            If (Integer.TryParse(field(1), a.videoFileType) = False) Then a.videoFileType = FILE_TYPE_NONE
            a.videoItem = field(2)
            If (Integer.TryParse(field(3), a.webBaseState) = False) Then a.webBaseState = STATE_ERROR
            a.webBaseItem = field(4)
            If (Integer.TryParse(field(5), a.webOverlayState) = False) Then a.webOverlayState = STATE_ERROR
            a.webOverlayItem = field(6)
            a.playListFile = field(7)
            a.playListName = field(8)
            If (a.playListName.Length <> 0) Then
                ParseSchedulerName(a.playListName, a.ScheduleName, a.SchedulePlaylistName, a.ScheduleLayoutName)
            End If
            If (field.Length >= 15) Then
                a.videoName = field(9)
                a.webBaseName = field(10)
                a.webOverlayName = field(11)
                If (Integer.TryParse(field(12), a.websiteTopState) = False) Then a.websiteTopState = STATE_ERROR
                a.websiteTopItem = field(13)
                a.websiteTopName = field(14)
            End If
            Return a
        End If
        Return Nothing
    End Function

    'Scheduler Playlist name is separated into 3 different strings by * fields. The text between the * fields should be displayed.
    '*Schedule Name*Playlist name*Layout name*
    Private Shared Function ParseSchedulerName(ByVal plNameField As String, ByRef sched As String, ByRef pl As String, ByRef layout As String) As Boolean
        Dim onechar() As Char = New Char(0) {"*"c}
        Dim field() As String = plNameField.Split(onechar)
        If (field.Count <> 4) Then
            sched = ""
            pl = ""
            layout = ""
            Return False
        End If
        sched = field(1)
        pl = field(2)
        layout = field(3)
        Return True
    End Function



End Class
