''' <summary>
''' What WebsiteCreator.GenerateWebSite makes of a canvas: the player type, file names, output size
''' and offsets, page options and the zones shown in edit mode.
''' </summary>
Public Class WebsiteDef
    Public wsType As WebsiteCreator.WebSiteTypes = WebsiteCreator.WebSiteTypes.WEBSITE_ANDROID
    Public baseName As String = ""
    Public PageName As String = ""
    Public TemplateName As String = ""
    Public HtmlTitle As String = ""
    Public Width As Integer = 1920
    Public Height As Integer = 1080
    Public LeftXOffset As Integer = 0
    Public TopYOffset As Integer = 0
    Public SharedOverlay As Boolean = False
    Public HideScrollbars As Boolean = True
    Public DisableTextSelection As Boolean = True
    Public UseFontFace As Boolean = True
    Public UseZoneName As Boolean = True
    Public EditModeAllZones As Boolean = False
    Public EditModeZones As New List(Of String)
    Public BrowserOptions As Integer = 0
    Public LayoutOption As WebsiteCreator.WebsiteLayoutOptions = WebsiteCreator.WebsiteLayoutOptions.ABSOLUTE_POSITIONING

    Public Function Copy() As WebsiteDef
        Dim rv As WebsiteDef = DirectCast(MemberwiseClone(), WebsiteDef)
        rv.EditModeZones = New List(Of String)(EditModeZones)
        Return rv
    End Function
End Class
