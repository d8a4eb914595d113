''' <summary>
''' Draws a layout preview; with no canvas on it, the preview is the background colour alone.
''' </summary>
Public Class LayoutGraphicsPanel
    Public ReadOnly PanelSize As Size

    Public Sub New(ByVal width As Integer, ByVal height As Integer)
        PanelSize = New Size(width, height)
    End Sub

    Public Function GenerateBitmapImage(ByVal width As Integer, ByVal height As Integer, ByVal background As Color) As Bitmap
        Dim bm As New Bitmap(width, height)
        Using g As Graphics = Graphics.FromImage(bm)
            g.Clear(background)
        End Using
        Return bm
    End Function
End Class
