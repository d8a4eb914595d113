Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' Keeps preview thumbnails as PNG files in the preview folder. A preview's id is its file name
''' without the extension (32 characters, the width of the tables' preview_id columns). Video frames
''' and media durations come from the FFmpeg program at FFmpegPath.
''' </summary>
Public Class PreviewManager

    Private Shared mInstance As New PreviewManager
    Private mPreviewDir As String = ""
    Private mInUse As New List(Of String)
    Private mCache As New Dictionary(Of String, Bitmap)

    Public FFmpegPath As String = ""
    Public MPlayerPath As String = ""
    Public NoPreviewImage As Bitmap
    Public ReadOnly NoPreviewID As String = "nopreview"

    Private Const ThumbWidth As Integer = 112
    Private Const ThumbHeight As Integer = 63

    Public Shared Function Instance() As PreviewManager
        Return mInstance
    End Function

    Public Sub Initialize(ByVal previewDir As String, ByVal noPreviewFile As String, ByVal mplayer As String)
        ' The folder is also handed to FFmpeg, which needs the system's own separators.
        mPreviewDir = previewDir.Replace("\"c, Path.DirectorySeparatorChar)
        Directory.CreateDirectory(mPreviewDir)
        NoPreviewImage = LoadBitmap(noPreviewFile)
        MPlayerPath = mplayer
    End Sub

    ''' <summary>
    ''' Registers a preview still in use; Cleanup keeps only registered previews.
    ''' </summary>
    Public Sub AddPreview(ByVal id As String)
        If id.Length <> 0 AndAlso Not mInUse.Contains(id) Then mInUse.Add(id)
    End Sub

    ''' <summary>
    ''' Deletes the preview files that no table row refers to.
    ''' </summary>
    Public Sub Cleanup()
        For Each f As String In Directory.GetFiles(mPreviewDir, "*.png")
            If Not mInUse.Contains(Path.GetFileNameWithoutExtension(f)) Then
                Try
                    File.Delete(f)
                Catch ex As Exception
                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' The preview's image, or NoPreviewImage itself when the id names no preview file.
    ''' </summary>
    Public Function GetPreview(ByVal id As String) As Bitmap
        If String.IsNullOrEmpty(id) OrElse id = NoPreviewID Then Return NoPreviewImage
        If Not mCache.ContainsKey(id) Then
            Dim f As String = PreviewFile(id)
            If Not File.Exists(f) Then Return NoPreviewImage
            mCache(id) = LoadBitmap(f)
        End If
        Return mCache(id)
    End Function

    Public Sub DeletePreview(ByVal id As String)
        If String.IsNullOrEmpty(id) OrElse id = NoPreviewID Then Return
        mCache.Remove(id)
        mInUse.Remove(id)
        Try
            File.Delete(PreviewFile(id))
        Catch ex As Exception
        End Try
    End Sub

    Public Function GeneratePreviewFromBitMap(ByVal bmp As Bitmap) As String
        If IsNothing(bmp) Then Return NoPreviewID
        Return SavePreview(bmp)
    End Function

    Public Function GenerateImagePreview(ByVal imageFile As String) As String
        Try
            Using img As Bitmap = LoadBitmap(imageFile)
                Return SavePreview(img)
            End Using
        Catch ex As Exception
            Return NoPreviewID
        End Try
    End Function

    ''' <summary>
    ''' Makes a preview from the frame at the given second (the first frame when the video is
    ''' shorter) and returns the video's duration in whole seconds.
    ''' </summary>
    Public Function AutoGenerateOnePreview(ByVal videoFile As String, ByVal seconds As Integer, ByRef duration As Integer) As String
        Dim id As String = Guid.NewGuid().ToString("N")
        Dim outFile As String = PreviewFile(id)
        Dim output As String = RunFFmpeg(String.Format("-y -ss {0} -i ""{1}"" -frames:v 1 -vf scale={2}:{3}:force_original_aspect_ratio=decrease ""{4}""", seconds, NativePath(videoFile), ThumbWidth, ThumbHeight, outFile))
        duration = ParseDuration(output)
        If Not File.Exists(outFile) AndAlso seconds <> 0 Then
            RunFFmpeg(String.Format("-y -i ""{0}"" -frames:v 1 -vf scale={1}:{2}:force_original_aspect_ratio=decrease ""{3}""", NativePath(videoFile), ThumbWidth, ThumbHeight, outFile))
        End If
        If Not File.Exists(outFile) Then Return NoPreviewID
        AddPreview(id)
        Return id
    End Function

    Public Function GetMP3Duration(ByVal mp3File As String) As Integer
        Return ParseDuration(RunFFmpeg(String.Format("-i ""{0}""", NativePath(mp3File))))
    End Function

    Private Function SavePreview(ByVal img As Image) As String
        Dim scale As Double = Math.Min(ThumbWidth / img.Width, ThumbHeight / img.Height)
        Dim id As String = Guid.NewGuid().ToString("N")
        Using thumb As Bitmap = Util.ScaleImage(scale, img)
            thumb.Save(PreviewFile(id), Imaging.ImageFormat.Png)
        End Using
        AddPreview(id)
        Return id
    End Function

    Private Function PreviewFile(ByVal id As String) As String
        Return Path.Combine(mPreviewDir, id & ".png")
    End Function

    Private Shared Function NativePath(ByVal p As String) As String
        Return p.Replace("\"c, Path.DirectorySeparatorChar)
    End Function

    ''' <summary>
    ''' Reads the file into memory, so the file is not held open while the image is shown.
    ''' </summary>
    Private Shared Function LoadBitmap(ByVal f As String) As Bitmap
        Return New Bitmap(New MemoryStream(File.ReadAllBytes(f)))
    End Function

    ''' <summary>
    ''' Runs FFmpeg and returns what it wrote to its error stream, where it reports the input's
    ''' duration; empty when the program cannot be started.
    ''' </summary>
    Private Function RunFFmpeg(ByVal args As String) As String
        Try
            Dim psi As New ProcessStartInfo(FFmpegPath, args)
            psi.UseShellExecute = False
            psi.CreateNoWindow = True
            psi.RedirectStandardError = True
            Using p As Process = Process.Start(psi)
                Dim output As String = p.StandardError.ReadToEnd()
                p.WaitForExit()
                Return output
            End Using
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Shared Function ParseDuration(ByVal ffmpegOutput As String) As Integer
        Dim m As Match = Regex.Match(ffmpegOutput, "Duration: (\d+):(\d\d):(\d\d)")
        If Not m.Success Then Return 0
        Return CInt(m.Groups(1).Value) * 3600 + CInt(m.Groups(2).Value) * 60 + CInt(m.Groups(3).Value)
    End Function

End Class
