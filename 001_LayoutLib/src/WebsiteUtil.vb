Imports System.Text.RegularExpressions

''' <summary>
''' Names and CSS for the generated pages.
''' </summary>
Public Class WebsiteUtil
    ''' <summary>Bits of WebsiteDef.BrowserOptions that change how zones write their CSS.</summary>
    Public Enum BoptsEnum
        ''' <summary>
        ''' Has the same value as WebsiteCreator.BrowserOptions.IE_VERTICAL_ALIGN, so one bit of the
        ''' boptsMask that zones receive means the same thing in both enums.
        ''' </summary>
        removeVertAlign = WebsiteCreator.BrowserOptions.IE_VERTICAL_ALIGN
    End Enum

    ''' <summary>
    ''' A name usable as file name and HTML id: letters and digits stay, a space becomes "_", any
    ''' other character becomes "-" and its four hex digits. FromWebSafeName reverses it.
    ''' </summary>
    Public Shared Function WebSafeName(ByVal name As String) As String
        ' The literal "_" and "-" are themselves encoded (as -005F and -002D), so in the output
        ' "_" only ever stands for a space and "-" only starts a code. That keeps FromWebSafeName
        ' unambiguous. For example, "My zone!" becomes "My_zone-0021".
        Dim sb As New Text.StringBuilder()
        For Each c As Char In name
            If c Like "[A-Za-z0-9]" Then
                sb.Append(c)
            ElseIf c = " "c Then
                sb.Append("_"c)
            Else
                ' AscW gives one UTF-16 code unit, so four hex digits always suffice; a character
                ' outside the BMP becomes two codes, one per surrogate.
                sb.AppendFormat("-{0:X4}", AscW(c))
            End If
        Next
        Return sb.ToString()
    End Function

    Public Shared Function FromWebSafeName(ByVal name As String) As String
        ' Matches either "_" (back to a space) or "-" plus four uppercase hex digits (back to that
        ' character), so "My_zone-0021" gives "My zone!". Lowercase hex is left as it is, which
        ' agrees with the {0:X4} format above.
        Return Regex.Replace(name, "_|-([0-9A-F]{4})", Function(m) If(m.Value = "_", " ", ChrW(Convert.ToInt32(m.Groups(1).Value, 16)).ToString()))
    End Function

    Public Shared Function IsAndroidOrMP700(ByVal wsType As WebsiteCreator.WebSiteTypes) As Boolean
        Return wsType = WebsiteCreator.WebSiteTypes.WEBSITE_ANDROID OrElse wsType = WebsiteCreator.WebSiteTypes.WEBSITE_MP700
    End Function

    Public Shared Function MakeCSSPaddingStyle(ByVal p As LayoutPadding) As String
        ' CSS shorthand order is top, right, bottom, left, so Left goes last: LayoutPadding(1, 2,
        ' 3, 4) writes "padding: 2px 3px 4px 1px;".
        Return String.Format(" padding: {0}px {1}px {2}px {3}px;{4}", p.Top, p.Right, p.Bottom, p.Left, vbCrLf)
    End Function

    Public Shared Function MakeCSSBorderBoxSizing() As String
        ' The prefixed forms come first and the standard property last, so where a browser knows
        ' it, the standard declaration is the one that takes effect.
        Return KVPListToCSS({KVP("-webkit-box-sizing", "border-box"), KVP("-moz-box-sizing", "border-box"), KVP("box-sizing", "border-box")})
    End Function

    Public Shared Function MakeCSSBackgroundWithImageStyle(ByVal url As String, ByVal bgColor As LayoutColor, ByVal padding As LayoutPadding, ByVal options As LayoutImageOptions) As String
        Return KVPListToCSS(MakeCSSBackgroundWithImageStyleKVPList(url, bgColor, padding, options))
    End Function

    ''' <summary>
    ''' The image over the background colour, offset by the padding and sized by the resize option
    ''' (stretched, contained or covering).
    ''' </summary>
    Public Shared Function MakeCSSBackgroundWithImageStyleKVPList(ByVal url As String, ByVal bgColor As LayoutColor, ByVal padding As LayoutPadding, ByVal options As LayoutImageOptions) As List(Of KeyValuePair(Of String, String))
        ' Indexed by the ResizingOptions value, so its order must follow the enum: NoResize gives
        ' auto, ResizeToFit gives 100% 100%, MaintainRatio gives contain, MaintainRatioCrop gives
        ' cover.
        Dim size() As String = {"auto", "100% 100%", "contain", "cover"}
        Return New List(Of KeyValuePair(Of String, String)) From {
            KVP("background-color", bgColor.ToHTMLHex()), KVP("background-image", "url(" & url & ")"), KVP("background-repeat", "no-repeat"),
            KVP("background-position", String.Format("{0}px {1}px", padding.Left, padding.Top)), KVP("background-size", size(options.ResizingOption))}
    End Function

    Public Shared Function MakeCSSBackgroundStyle(ByVal gradient As LayoutGradient) As String
        ' The plain first colour is written before the gradient, so a browser that rejects
        ' linear-gradient ignores that later declaration and keeps the solid colour.
        Return KVPListToCSS({KVP("background", gradient.FirstColor.ToHTMLHex())}) & KVPListToCSS(MakeCSSBackgroundStyleKVPList(gradient))
    End Function

    Public Shared Function MakeCSSBackgroundStyleKVPList(ByVal gradient As LayoutGradient) As List(Of KeyValuePair(Of String, String))
        Return New List(Of KeyValuePair(Of String, String)) From {KVP("background", gradient.ToCSS())}
    End Function

    Public Shared Function MakeCSSBackgroundStyle(ByVal c As LayoutColor) As String
        Return KVPListToCSS(MakeCSSBackgroundStyleKVPList(c))
    End Function

    Public Shared Function MakeCSSBackgroundStyleKVPList(ByVal c As LayoutColor) As List(Of KeyValuePair(Of String, String))
        Return New List(Of KeyValuePair(Of String, String)) From {KVP("background-color", c.ToHTMLHex())}
    End Function

    ''' <summary>A JavaScript object literal for jQuery .css(): {'key':'value',...}.</summary>
    Public Shared Function KVPListToJavascriptObject(ByVal list As List(Of KeyValuePair(Of String, String))) As String
        Return "{" & String.Join(",", list.Select(Function(kv) String.Format("'{0}':'{1}'", kv.Key, kv.Value))) & "}"
    End Function

    Private Shared Function KVP(ByVal key As String, ByVal value As String) As KeyValuePair(Of String, String)
        Return New KeyValuePair(Of String, String)(key, value)
    End Function

    Private Shared Function KVPListToCSS(ByVal list As IEnumerable(Of KeyValuePair(Of String, String))) As String
        ' Each pair becomes its own " key: value;" line ending in CRLF, the same layout the zones
        ' use for the rest of their style blocks.
        Return String.Concat(list.Select(Function(kv) String.Format(" {0}: {1};{2}", kv.Key, kv.Value, vbCrLf)))
    End Function
End Class

Public Class ToolBox
    Public Shared Function MakeHTMLSafeText(ByVal text As String) As String
        Return Net.WebUtility.HtmlEncode(text)
    End Function
End Class
