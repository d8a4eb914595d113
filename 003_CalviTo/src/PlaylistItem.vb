''' <summary>
''' Holds one playlist entry: file name, kind, duration and channel data, with defaults of empty
''' strings, video kind and zero duration. Copy duplicates all four fields so a list slot can be
''' replaced without sharing the object, and ToString gives a display label for the kind.
''' </summary>
Public Class PlaylistItem
    Public FileName As String = ""
    Public Type As PlaylistItemType = PlaylistItemType.pliVideo
    Public Duration As Integer = 0
    Public channelData As String = ""

    Public Function Copy() As PlaylistItem
        Dim pi As New PlaylistItem
        pi.FileName = Me.FileName
        pi.Type = Me.Type
        pi.Duration = Me.Duration
        pi.channelData = Me.channelData

        Return pi
    End Function

    Enum PlaylistItemType
        pliVideo = 0
        pliImage = 1
        pliChannelTuner = 2
        pliChannelStream = 3
        pliChannelBrowser = 4
        pliMusic = 5
        pliPlaylist = 6
        pliProgram = 7
        pliConference = 8
        pliClock = 9
        pliCC = 10
    End Enum

    ''' <summary>
    ''' Only six kinds have labels; the playlist, program, conference, clock and CC kinds show as
    ''' "Unknown".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim s As String
        s = "Unknown"
        Select Case Me.Type
            Case PlaylistItemType.pliVideo
                s = "Video"
            Case PlaylistItemType.pliImage
                s = "Image"
            Case PlaylistItemType.pliChannelTuner
                s = "Channel - Tuner"
            Case PlaylistItemType.pliChannelStream
                s = "Channel - Stream"
            Case PlaylistItemType.pliChannelBrowser
                s = "Channel - Browser(http)"
            Case PlaylistItemType.pliMusic
                s = "Music"
        End Select

        Return s
    End Function

End Class
