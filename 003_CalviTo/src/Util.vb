Imports System.IO

''' <summary>
''' Folder and image helpers used across the program.
''' </summary>
Public Module Util

    ''' <summary>
    ''' Deletes the folder with everything in it. A folder that does not exist counts as deleted.
    ''' </summary>
    Public Function DeleteDirAndSubDirs(ByVal dir As String) As Boolean
        Try
            If Directory.Exists(dir) Then
                Directory.Delete(dir, True)
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Empties the folder: its files and subfolders are deleted, the folder itself stays.
    ''' </summary>
    Public Function DeleteAllSubDirsAndFiles(ByVal topDir As String) As Boolean
        Dim retval As Boolean = True

        Try
            For Each f As String In Directory.GetFiles(topDir)
                File.Delete(f)
            Next
            For Each d As String In Directory.GetDirectories(topDir)
                Directory.Delete(d, True)
            Next
        Catch ex As Exception
            retval = False
        End Try

        Return retval
    End Function

    Public Sub CopyDirectory(ByVal sourceDir As String, ByVal destDir As String, ByVal overwrite As Boolean)
        My.Computer.FileSystem.CopyDirectory(sourceDir, destDir, overwrite)
    End Sub

    ''' <summary>
    ''' A new bitmap of the image resized by the factor, for example 0.7 gives 70% of each side.
    ''' </summary>
    Public Function ScaleImage(ByVal factor As Double, ByVal img As Image) As Bitmap
        Dim w As Integer = Math.Max(1, CInt(img.Width * factor))
        Dim h As Integer = Math.Max(1, CInt(img.Height * factor))
        Dim bmp As New Bitmap(w, h)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            g.DrawImage(img, 0, 0, w, h)
        End Using
        Return bmp
    End Function

End Module
