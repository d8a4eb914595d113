Imports System.Xml.Serialization

''' <summary>
''' Base of every zone on a layout canvas: its name, position and size in canvas coordinates.
''' The XmlInclude list names the zone kinds a serialized canvas may hold.
''' </summary>
<XmlInclude(GetType(LZButton)), XmlInclude(GetType(LZChangeArea)), XmlInclude(GetType(LZMultiZone)),
 XmlInclude(GetType(LZImage)), XmlInclude(GetType(LZVideoMP700)), XmlInclude(GetType(LZSharedOverlay))>
Public MustInherit Class LayoutZone
    Public Name As String = ""
    Public LeftX As Integer = 0
    Public TopY As Integer = 0
    Public Width As Integer = 0
    Public Height As Integer = 0
    Public ZoneSetClass As String = ""
    Public BackgroundColor As LayoutColor = LayoutColor.TransparentColor
    Public ForegroundColor As New LayoutColor(Color.Black)
    Public VideoOverlay As Boolean = False
    Public IsTemplate As Boolean = False

    Public Overridable Sub AdjustCoordinates(ByVal cc As CoordConvert)
        LeftX = cc.ConvertX(LeftX)
        TopY = cc.ConvertY(TopY)
        Width = cc.ConvertWidth(Width)
        Height = cc.ConvertHeight(Height)
    End Sub
End Class
