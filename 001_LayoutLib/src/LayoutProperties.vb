Public Enum ResizingOptions
    NoResize
    ResizeToFit
    MaintainRatio
    MaintainRatioCrop
End Enum

Public Class LayoutImage
    Public FileName As String = ""

    Public Sub New()
    End Sub

    Public Sub New(ByVal fileName As String)
        Me.FileName = fileName
    End Sub
End Class

Public Class LayoutImageOptions
    Public ResizingOption As ResizingOptions = ResizingOptions.ResizeToFit
End Class

''' <summary>
''' Text alignment and font. The enum names are the CSS values they stand for.
''' </summary>
Public Class LayoutTextProperties
    Public Enum HorizontalAlignments
        left
        center
        right
        justify
    End Enum
    Public Enum VerticalAlignments
        top
        middle
        bottom
    End Enum

    Public AlignHoriz As HorizontalAlignments = HorizontalAlignments.center
    Public AlignVert As VerticalAlignments = VerticalAlignments.middle
    Public FontFamily As String = "Arial"
    Public FontSize As Integer = 24
    Public FontWeight As String = "normal"
    Public FontStyle As String = "normal"

    Public Function ConvertCoordinates(ByVal cc As CoordConvert) As LayoutTextProperties
        Dim rv As LayoutTextProperties = DirectCast(MemberwiseClone(), LayoutTextProperties)
        rv.FontSize = cc.ConvertHeight(FontSize)
        Return rv
    End Function

    ''' <summary>Quotes a family name that holds a space, for a CSS font-family value.</summary>
    Public Shared Function htmlSafeFontFamily(ByVal fontFamily As String) As String
        Return If(fontFamily.Contains(" "), "'" & fontFamily & "'", fontFamily)
    End Function
End Class

''' <summary>
''' One action of a button or a page list: the script it runs when it fires. ClearEOFHandler and
''' ClearExternalEOFHandler ask the page to put the default end-of-file handlers back.
''' </summary>
Public Class LayoutClickAction
    Public Script As String = ""
    Public ClearEOFHandler As Boolean = False
    Public ClearExternalEOFHandler As Boolean = False

    Public Function CreateOnClickCode() As String
        Return Script
    End Function

    ''' <summary>Script components the action needs on the page besides its own code.</summary>
    Public Function GetJSComponents() As List(Of JSComponent)
        Return New List(Of JSComponent)
    End Function
End Class

''' <summary>
''' How a button looks while pressed (or hovered): each Apply flag switches one change on.
''' </summary>
Public Class LayoutButtonState
    Public ApplyBackgroundImage As Boolean = False
    Public ApplyGradient As Boolean = False
    Public ApplyBackgroundColor As Boolean = False
    Public ApplyForegroundColor As Boolean = False
    Public ApplyBorderColor As Boolean = False
    Public ApplyOpacity As Boolean = False
    Public ApplyShift As Boolean = False
    Public ApplyBackgroundOverlay As Boolean = False
    Public BackgroundImage As New LayoutImage()
    Public BackgroundImageOptions As New LayoutImageOptions()
    Public GradientFirstColor As New LayoutColor(Color.Black)
    Public GradientLastColor As New LayoutColor(Color.White)
    Public GradientMode As LayoutGradient.LayoutGradientMode = LayoutGradient.LayoutGradientMode.Horizontal
    Public BackgroundColor As New LayoutColor(Color.Gray)
    Public ForegroundColor As New LayoutColor(Color.White)
    Public BorderColor As New LayoutColor(Color.Black)
    Public OverlayColor As New LayoutColor(Color.Black)
    Public Opacity As Double = 1
    Public OverlayOpacity As Double = 0.5
    Public RightShift As Integer = 0
    Public DownShift As Integer = 0
End Class
