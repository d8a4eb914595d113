''' <summary>
''' Holds fixed player definitions: a table of named video modes with their mode numbers, two index
''' enumerations and several integer constants. The shared constructor fills VideoModes once,
''' through PopulateVideoModes, when the class is first used. Three of those entries take their
''' numbers from the constants at the end of the class.
''' </summary>
Public Class MP700DEF

    ''' <summary>
    ''' Pairs a mode number with its display name.
    ''' </summary>
    Public Structure VideoMode
        Public Sub New(ByVal Num As Integer, ByVal Name As String)  'keep in this order
            modeNumber = Num
            modeName = Name
        End Sub
        ''' <summary>
        ''' Gives the same result as the other constructor with the arguments swapped. The two
        ''' overloads differ only in parameter types: a call passing an Integer and then a String
        ''' selects the first, and a String and then an Integer selects this one, which is the form
        ''' PopulateVideoModes uses.
        ''' </summary>
        Public Sub New(ByVal Name As String, ByVal Num As Integer)
            modeNumber = Num
            modeName = Name
        End Sub

        Public modeNumber As Integer
        Public modeName As String
    End Structure

    ''' <summary>
    ''' Members after VIDEO count up from 0, so AUDIO = 1, PICTURE = 2, PLAYLIST = 3 and BROWSER =
    ''' 4. Inserting or reordering members shifts these values.
    ''' </summary>
    Public Enum FileTypeIndexes
        VIDEO = 0
        AUDIO
        PICTURE
        PLAYLIST
        BROWSER
    End Enum
    ''' <summary>
    ''' The same implicit numbering gives FLASH = 0, USB = 1, SDCARD = 2 and HDRIVE = 3.
    ''' </summary>
    Public Enum ActiveMediaTypes
        FLASH = 0
        USB
        SDCARD
        HDRIVE
    End Enum

    ''' <summary>
    ''' A shared, mutable list kept in insertion order, not sorted by number. Every mode number
    ''' appears once, but several names, such as VESA_800x600x60, occur twice with different
    ''' numbers, so a lookup by name can match more than one entry.
    ''' </summary>
    Public Shared VideoModes As List(Of VideoMode) = New List(Of VideoMode)
    ''' <summary>
    ''' Runs once before the first access to any shared member of MP700DEF, so VideoModes is filled
    ''' before any caller reads it.
    ''' </summary>
    Shared Sub New()

        PopulateVideoModes()

    End Sub

    ''' <summary>
    ''' Appends 61 entries. The list is never cleared, so a second call would add duplicates.
    ''' </summary>
    Private Shared Sub PopulateVideoModes()

        VideoModes.Add(New VideoMode("HDMI_720p50", 13))
        VideoModes.Add(New VideoMode("RGB_1080i50", 6))
        VideoModes.Add(New VideoMode("HDMI_1080i50", 7))
        VideoModes.Add(New VideoMode("HDMI_1080p50", 34))
        VideoModes.Add(New VideoMode("HDMI_480p60", 11))
        VideoModes.Add(New VideoMode("HDMI_480i60", 12))
        VideoModes.Add(New VideoMode("HDMI_576p50", 14))
        VideoModes.Add(New VideoMode("640x480p59", 15))
        VideoModes.Add(New VideoMode("640x480p60", 16))
        VideoModes.Add(New VideoMode("HDMI_480p59", 17))
        VideoModes.Add(New VideoMode("HDMI_720p59", 18))
        VideoModes.Add(New VideoMode("HDMI_1080i59", 19))
        VideoModes.Add(New VideoMode("2880x240", 26))
        VideoModes.Add(New VideoMode("1440x480p59", 27))
        VideoModes.Add(New VideoMode("1440x480p60", 28))
        VideoModes.Add(New VideoMode("HDMI_1080p59", 29))
        VideoModes.Add(New VideoMode("720x288p", 30))
        VideoModes.Add(New VideoMode("2880x576i50", 31))
        VideoModes.Add(New VideoMode("HDMI_2880x288p50", 32))
        VideoModes.Add(New VideoMode("1440x576i50", 33))
        VideoModes.Add(New VideoMode("HDMI_1080p23", 35))
        VideoModes.Add(New VideoMode("1080p24", 36))
        VideoModes.Add(New VideoMode("1080p25", 37))
        VideoModes.Add(New VideoMode("1080p29", 38))
        VideoModes.Add(New VideoMode("1080p30", 39))
        VideoModes.Add(New VideoMode("2880x480p59", 40))
        VideoModes.Add(New VideoMode("2880x480p", 41))
        VideoModes.Add(New VideoMode("2880x576p50", 42))
        VideoModes.Add(New VideoMode("1080i50_1250", 43))
        VideoModes.Add(New VideoMode("1080i100", 44))
        VideoModes.Add(New VideoMode("720p100", 45))
        VideoModes.Add(New VideoMode("576p100", 46))
        VideoModes.Add(New VideoMode("576i100", 47))
        VideoModes.Add(New VideoMode("1080i119", 48))
        VideoModes.Add(New VideoMode("1080i120", 49))
        ' These three entries use the constants declared at the end of the class. Because they are
        ' compile-time constants, their position after this method does not matter.
        VideoModes.Add(New VideoMode("HDMI_CAV_1080p60", STANDARD_1080p_MODE_NUM))
        VideoModes.Add(New VideoMode("HDMI_CAV_1080i60", STANDARD_1080i_MODE_NUM))
        VideoModes.Add(New VideoMode("HDMI_CAV_720p60", STANDARD_720p_MODE_NUM))
        VideoModes.Add(New VideoMode("COMPONENT_480p60", 53))
        VideoModes.Add(New VideoMode("COMPONENT_1080p60", 50))
        VideoModes.Add(New VideoMode("COMPONENT_1080i60", 51))
        VideoModes.Add(New VideoMode("COMPONENT_720p60", 52))
        VideoModes.Add(New VideoMode("COMPONENT_1080p50", 60))
        VideoModes.Add(New VideoMode("COMPONENT_1080i50", 61))
        VideoModes.Add(New VideoMode("COMPONENT_720p50", 62))
        VideoModes.Add(New VideoMode("COMPONENT_576p50", 63))
        ' From here on, each VESA name appears twice with two distinct numbers, except the
        ' 1366x768 and 1600x1200 entries.
        VideoModes.Add(New VideoMode("VESA_1280x768x60", 3))
        VideoModes.Add(New VideoMode("VESA_1280x768x60", 22))
        VideoModes.Add(New VideoMode("VESA_1280x1024x60", 2))
        VideoModes.Add(New VideoMode("VESA_1280x1024x60", 23))
        VideoModes.Add(New VideoMode("VESA_800x600x60", 5))
        VideoModes.Add(New VideoMode("VESA_800x600x60", 20))
        VideoModes.Add(New VideoMode("VESA_1024x768x60", 4))
        VideoModes.Add(New VideoMode("VESA_1024x768x60", 21))
        VideoModes.Add(New VideoMode("VESA_1360x768x60", 1))
        VideoModes.Add(New VideoMode("VESA_1360x768x60", 24))
        VideoModes.Add(New VideoMode("VESA_1366x768x60", 80))
        VideoModes.Add(New VideoMode("VESA_1600x1200x60", 25))
        VideoModes.Add(New VideoMode("CVBS", 68))
        VideoModes.Add(New VideoMode("SPLIT_HdmiVcr_VgaMain", 90))
        VideoModes.Add(New VideoMode("SPLIT_HdmiVcr_1080p60_VgaMain", 91))

    End Sub

    Public Const XMPORT = 12889

    Public Const BROWSER_FULL_WIDTH = 1366
    Public Const BROWSER_FULL_HEIGHT = 768

    ''' <summary>
    ''' Mode numbers 8, 9 and 10 reach VideoModes only through these constants.
    ''' </summary>
    Public Const STANDARD_1080p_MODE_NUM As Integer = 8
    Public Const STANDARD_1080i_MODE_NUM As Integer = 9
    Public Const STANDARD_720p_MODE_NUM As Integer = 10

End Class
