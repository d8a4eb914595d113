Imports System.Drawing.Drawing2D
Imports System.IO

''' <summary>
''' Resizes images for the page. The file versions keep the source file's format.
''' </summary>
Public Class ImageScaler
    Public Shared Function ResizeImage(ByVal width As Integer, ByVal height As Integer, ByVal source As Bitmap) As Bitmap
        Dim bm As New Bitmap(width, height)
        Using g As Graphics = Graphics.FromImage(bm)
            g.InterpolationMode = InterpolationMode.HighQualityBicubic
            g.DrawImage(source, 0, 0, width, height)
        End Using
        Return bm
    End Function

    ''' <summary>Stretches the image to width x height.</summary>
    Public Shared Function ScaleImageMaintainFormat(ByVal sourceFile As String, ByVal destFile As String, ByVal width As Integer, ByVal height As Integer) As Boolean
        Return Scale(sourceFile, destFile, width, height, False, False)
    End Function

    ''' <summary>
    ''' Keeps the aspect ratio: without crop the image fits inside width x height (the result may be
    ''' smaller on one side); with crop it fills width x height and the overflow is cut off evenly.
    ''' </summary>
    Public Shared Function ScaleImageMaintainFormatAndAspectRatio(ByVal sourceFile As String, ByVal destFile As String, ByVal width As Integer, ByVal height As Integer, ByVal crop As Boolean) As Boolean
        Return Scale(sourceFile, destFile, width, height, True, crop)
    End Function

    Private Shared Function Scale(ByVal sourceFile As String, ByVal destFile As String, ByVal width As Integer, ByVal height As Integer, ByVal keepRatio As Boolean, ByVal crop As Boolean) As Boolean
        Try
            Using ms As New MemoryStream(File.ReadAllBytes(sourceFile)), img As Image = Image.FromStream(ms)
                Dim sw As Integer = width, sh As Integer = height
                If keepRatio Then
                    Dim r As Double = If(crop, Math.Max(width / img.Width, height / img.Height), Math.Min(width / img.Width, height / img.Height))
                    sw = CInt(Math.Round(img.Width * r))
                    sh = CInt(Math.Round(img.Height * r))
                    If Not crop Then width = sw : height = sh
                End If
                Using bm As Bitmap = New Bitmap(width, height), g As Graphics = Graphics.FromImage(bm), fs As New FileStream(destFile, FileMode.Create)
                    g.InterpolationMode = InterpolationMode.HighQualityBicubic
                    g.DrawImage(img, (width - sw) \ 2, (height - sh) \ 2, sw, sh)
                    bm.Save(fs, img.RawFormat)
                End Using
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
