''' <summary>
''' A group of zones shown together; LZChangeArea holds several of them.
''' </summary>
Public Class LZMultiZone
    Inherits LayoutZone
    Public LayoutZones As New List(Of LayoutZone)
End Class

''' <summary>
''' A video zone of an MP700/Android player. The player draws the video itself; the page keeps
''' the area. Its transition image becomes the shared overlay image (WebsiteCreator).
''' </summary>
Public Class LZVideoMP700
    Inherits LayoutZone
    Public TransitionImageEnable As Boolean = False
    Public BackgroundImage As New LayoutImage()
    Public TransitionImageLeftXOffset As Integer = 0
    Public TransitionImageTopYOffset As Integer = 0
End Class

''' <summary>
''' An image zone: a div showing the image, scaled to the zone or to its custom rectangle
''' (offsets inside the zone).
''' </summary>
Public Class LZImage
    Inherits LayoutZone
    Implements IWebsiteCreator
    Public ImageFile As New LayoutImage()
    Public UseCustomPositioning As Boolean = False
    Public CustomLeftX As Integer = 0
    Public CustomTopY As Integer = 0
    Public CustomWidth As Integer = 0
    Public CustomHeight As Integer = 0

    Public Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        Dim rv As New WebsiteComponents()
        Dim x As Integer = LeftX, y As Integer = TopY, w As Integer = Width, h As Integer = Height
        If UseCustomPositioning Then
            x += CustomLeftX : y += CustomTopY : w = CustomWidth : h = CustomHeight
        End If
        Dim id As String = WebsiteUtil.WebSafeName(Name)
        rv.htmlText = String.Format("    <div id=""{0}""></div>{1}", id, vbCrLf)
        rv.styles = String.Format("div#{0}{1}{{{1} position: absolute;{1} left: {2}px;{1} top: {3}px;{1} width: {4}px;{1} height: {5}px;{1}",
                                  id, vbCrLf, cc.ConvertX(x), cc.ConvertY(y), cc.ConvertWidth(w), cc.ConvertHeight(h)) & WebsiteUtil.MakeCSSBackgroundStyle(BackgroundColor)
        If ImageFile.FileName.Length > 0 Then
            Dim destFN As String = outputFilePrefix & IO.Path.GetFileName(ImageFile.FileName)
            rv.styles &= String.Format(" background-image: url('{0}');{1} background-repeat: no-repeat;{1}", destFN, vbCrLf)
            rv.AdditionalFiles.Add(WebFile.CreateResizableImageWebFile(ImageFile.FileName, destFN, cc.ConvertHeight(h), cc.ConvertWidth(w), ResizingOptions.ResizeToFit))
        End If
        rv.styles &= "}" & vbCrLf
        Return rv
    End Function
End Class

''' <summary>
''' Stands for the shared overlay page on an MP700 background page: a transparent frame showing
''' OverlayFileName over the whole canvas.
''' </summary>
Public Class LZSharedOverlay
    Inherits LayoutZone
    Implements IWebsiteCreator
    Public OverlayFileName As String = ""

    Public Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        Dim rv As New WebsiteComponents()
        rv.htmlText = String.Format("    <iframe id=""{0}"" src=""{1}"" allowtransparency=""true"" style=""position: absolute; left: 0px; top: 0px; width: {2}px; height: {3}px; border: 0px; background: transparent;""></iframe>{4}",
                                    WebsiteUtil.WebSafeName(Name), OverlayFileName, cc.ConvertWidth(Width), cc.ConvertHeight(Height), vbCrLf)
        Return rv
    End Function
End Class
