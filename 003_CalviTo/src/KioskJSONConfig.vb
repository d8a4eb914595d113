''' <summary>
''' Holds one kiosk's settings. These are its name, what to play when idle (attract_action plus a
''' single parameter), attract looping, lockout and LED settings, and a GPIOConfig with one
''' KioskGPIOAction per slot. Every member is a public field with a default, so a new instance is
''' fully populated.
''' </summary>
Public Class KioskJSONConfig

    Public Const ATTRACT_NONE As String = ""
    Public Const ATTRACT_PLAY_PLAYLIST As String = "play_playlist"
    Public Const ATTRACT_PLAY_QS_LAYOUT As String = "play_qs_layout"

    Public name As String = ""
    Public attract_action As String = ""        ' play playlist/layout when not active instead of showing landing page
    Public attract_parameter As String = ""
    Public gpio_config As New GPIOConfig
    Public attract_loop As Boolean = True
    Public attract_lockout As Boolean = False
    Public attract_led_state As String = ""
    ''' <summary>
    ''' Starts with eight "none" entries.
    ''' </summary>
    Public attract_led_array As String() = {"none", "none",
                                            "none", "none",
                                            "none", "none",
                                            "none", "none"}

    ''' <summary>
    ''' Sets the action and its parameter together so they always describe the same attract choice.
    ''' </summary>
    Public Sub setAttractAction(ByVal action As String, ByVal parameter As String)
        attract_action = action
        attract_parameter = parameter
    End Sub

    ''' <summary>
    ''' There are eight fixed slots, gpio0 to gpio7, and each is created up front so none is Nothing
    ''' on a new instance.
    ''' </summary>
    Public Class GPIOConfig
        Public gpio0 As New KioskGPIOAction
        Public gpio1 As New KioskGPIOAction
        Public gpio2 As New KioskGPIOAction
        Public gpio3 As New KioskGPIOAction
        Public gpio4 As New KioskGPIOAction
        Public gpio5 As New KioskGPIOAction
        Public gpio6 As New KioskGPIOAction
        Public gpio7 As New KioskGPIOAction
    End Class

End Class
