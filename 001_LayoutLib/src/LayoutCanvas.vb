''' <summary>
''' A layout: the canvas size and background, its zones, the page-level action lists, the
''' inactivity timer and dynamic data. Serialize/DeSerialize store it as XML.
''' </summary>
Public Class LayoutCanvas
    Public CanvasName As String = ""
    Public CanvasWidth As Integer = 1920
    Public CanvasHeight As Integer = 1080
    Public BackgroundColor As New LayoutColor(Color.Black)
    Public BackgroundImage As New LayoutImage()
    Public BackgroundImagePadding As New LayoutPadding(0)
    Public ValidOrientations As String = ""
    Public ResizeBGImageToFit As Boolean = True
    Public FontFaceDefs As New List(Of FontFaceDef)
    Public PortraitMode As Boolean = False
    Public RotationClockwise As Boolean = True
    Public BackgroundTileMode As Boolean = False
    Public BackgroundTileScale As Boolean = False
    Public BackgroundTileSize As New LayoutSize()
    Public dynamicDataInterval As Integer = 0
    Public enableDynamicData As Boolean = False
    Public dynamicData As New DynamicData()
    Public ActionList As New List(Of LayoutClickAction)
    Public EOFActionList As New List(Of LayoutClickAction)
    Public ExternalEOFActionList As New List(Of LayoutClickAction)
    Public enableInactivityTimer As Boolean = False
    Public InactivityTimeoutActionList As New List(Of LayoutClickAction)
    ''' <summary>In seconds.</summary>
    Public inactivityTimerDuration As Integer = 60
    ''' <summary>"page" starts the timer when the page loads, "manual" when a button starts it.</summary>
    Public inactivityStartMode As String = "page"
    Public LayoutZones As New List(Of LayoutZone)
    Public AdditionalHeaderText As String = ""

    Public Function Serialize() As String
        Return ObjectSerializer.Serialize(Me, "LayoutCanvas")
    End Function

    ''' <summary>
    ''' Nothing when the text is not a serialized canvas.
    ''' </summary>
    Public Shared Function DeSerialize(ByVal xmlString As String) As LayoutCanvas
        Return TryCast(ObjectSerializer.DeSerialize(GetType(LayoutCanvas), xmlString, "LayoutCanvas"), LayoutCanvas)
    End Function
End Class

''' <summary>
''' A font shipped with the page: written as an @font-face rule naming the font file.
''' </summary>
Public Class FontFaceDef
    Public FontFamily As String = ""
    Public FontFile As String = ""

    Public Function CreateCSS3Code(ByVal prefix As String) As String
        Return String.Format("@font-face {{ font-family: '{0}'; src: url('{1}{2}'); }}", FontFamily, prefix, IO.Path.GetFileName(FontFile))
    End Function
End Class

''' <summary>
''' The data feeds a page polls; the page script reads them as a JSON array of URLs.
''' </summary>
Public Class DynamicData
    Public Sources As New List(Of String)

    Public Function ConvertToJSONArray() As String
        Return "[" & String.Join(",", Sources.Select(Function(s) """" & s & """")) & "]"
    End Function
End Class
