Public Class LayoutSize
    Public Width As Integer = 0
    Public Height As Integer = 0

    Public Sub New()
    End Sub

    Public Sub New(ByVal width As Integer, ByVal height As Integer)
        Me.Width = width
        Me.Height = height
    End Sub
End Class

''' <summary>
''' Padding (or a border) per side, in pixels. All is the common value, or -1 when the sides differ.
''' </summary>
Public Class LayoutPadding
    Public Left As Integer = 0
    Public Top As Integer = 0
    Public Right As Integer = 0
    Public Bottom As Integer = 0

    Public Sub New()
    End Sub

    Public Sub New(ByVal all As Integer)
        Me.New(all, all, all, all)
    End Sub

    Public Sub New(ByVal left As Integer, ByVal top As Integer, ByVal right As Integer, ByVal bottom As Integer)
        Me.Left = left : Me.Top = top : Me.Right = right : Me.Bottom = bottom
    End Sub

    Public ReadOnly Property All As Integer
        Get
            Return If(Left = Top AndAlso Top = Right AndAlso Right = Bottom, Left, -1)
        End Get
    End Property

    Public Function ConvertCoordinates(ByVal cc As CoordConvert) As LayoutPadding
        Return cc.ConvertPadding(Me)
    End Function
End Class

''' <summary>
''' Scales coordinates from the canvas size to the output (website) size.
''' </summary>
Public Class CoordConvert
    Private ReadOnly sx As Double
    Private ReadOnly sy As Double

    Public Sub New(ByVal fromSize As LayoutSize, ByVal toSize As LayoutSize)
        sx = toSize.Width / fromSize.Width
        sy = toSize.Height / fromSize.Height
    End Sub

    Public Function ConvertX(ByVal x As Integer) As Integer
        Return CInt(Math.Round(x * sx))
    End Function

    Public Function ConvertY(ByVal y As Integer) As Integer
        Return CInt(Math.Round(y * sy))
    End Function

    Public Function ConvertWidth(ByVal w As Integer) As Integer
        Return ConvertX(w)
    End Function

    Public Function ConvertHeight(ByVal h As Integer) As Integer
        Return ConvertY(h)
    End Function

    ''' <summary>Scales by the smaller of the two factors, for sizes that must keep their shape (radii, borders).</summary>
    Public Function ConvertMaintainRatio(ByVal v As Integer) As Integer
        Return CInt(Math.Round(v * Math.Min(sx, sy)))
    End Function

    Public Function ConvertPadding(ByVal p As LayoutPadding) As LayoutPadding
        Return New LayoutPadding(ConvertX(p.Left), ConvertY(p.Top), ConvertX(p.Right), ConvertY(p.Bottom))
    End Function
End Class
