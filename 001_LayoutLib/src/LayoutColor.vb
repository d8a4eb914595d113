''' <summary>
''' A colour kept as ARGB so it serializes; written to CSS as #RRGGBB, or "transparent" when its
''' alpha is 0.
''' </summary>
Public Class LayoutColor
    Public Argb As Integer = Color.Black.ToArgb()

    Public Sub New()
    End Sub

    Public Sub New(ByVal c As Color)
        Argb = c.ToArgb()
    End Sub

    Public Shared ReadOnly Property TransparentColor As LayoutColor
        Get
            Return New LayoutColor(Color.Transparent)
        End Get
    End Property

    Public Function ToSystemColor() As Color
        Return Color.FromArgb(Argb)
    End Function

    Public Function ToHTMLHex() As String
        Dim c As Color = ToSystemColor()
        If c.A = 0 Then Return "transparent"
        Return String.Format("#{0:X2}{1:X2}{2:X2}", c.R, c.G, c.B)
    End Function
End Class

''' <summary>
''' A two-colour linear gradient, written to CSS by WebsiteUtil.MakeCSSBackgroundStyle.
''' </summary>
Public Class LayoutGradient
    Public Enum LayoutGradientMode
        Horizontal
        Vertical
        ForwardDiagonal
        BackwardDiagonal
    End Enum

    Public FirstColor As New LayoutColor()
    Public LastColor As New LayoutColor()
    Public Mode As LayoutGradientMode = LayoutGradientMode.Horizontal

    Public Shared Function CreateLayoutGradient(ByVal first As Color, ByVal last As Color, ByVal mode As LayoutGradientMode) As LayoutGradient
        Return New LayoutGradient() With {.FirstColor = New LayoutColor(first), .LastColor = New LayoutColor(last), .Mode = mode}
    End Function

    ''' <summary>The CSS linear-gradient() value.</summary>
    Friend Function ToCSS() As String
        Dim direction() As String = {"to right", "to bottom", "to bottom right", "to bottom left"}
        Return String.Format("linear-gradient({0}, {1}, {2})", direction(Mode), FirstColor.ToHTMLHex(), LastColor.ToHTMLHex())
    End Function
End Class
