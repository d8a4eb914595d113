''' <summary>
''' Holds one action bound to a kiosk GPIO input: an action name and an ordered list of name/value
''' parameters. The GPIO_ constants are the action names defined here, and
''' KioskJSONConfig.GPIOConfig keeps eight of these objects.
''' </summary>
Public Class KioskGPIOAction

    Public Const GPIO_VOLUME_UP As String = "volume_up"
    Public Const GPIO_VOLUME_DOWN As String = "volume_down"
    Public Const GPIO_MUTE As String = "mute"
    Public Const GPIO_PREVIOUS As String = "previous"
    Public Const GPIO_NEXT As String = "next"
    Public Const GPIO_REWIND As String = "rewind"
    Public Const GPIO_PAUSE As String = "pause"
    Public Const GPIO_SKIP_FORWARD As String = "skip_forward"
    Public Const GPIO_SKIP_BACKWARD As String = "skip_backward"
    Public Const GPIO_PLAY_PLAYLIST As String = "play_playlist"
    Public Const GPIO_PLAY_QS_LAYOUT As String = "play_qs_layout"
    Public Const GPIO_PLAY_FILE As String = "play_file"
    Public Const GPIO_STOP_ALL As String = "stop_all"

    Public action As String = ""
    ''' <summary>
    ''' Starts empty. Entries keep the order in which they are added.
    ''' </summary>
    Public parameters As New List(Of Parameter)
    Public Class Parameter
        Public name As String = ""
        Public value As String = ""
        Public Sub New(name As String, value As String)
            Me.name = name
            Me.value = value
        End Sub
    End Class
End Class
