''' <summary>
''' A file the page needs beside it: text, a bitmap, a copy (or resized copy) of an existing
''' file, or raw bytes. WebsiteCreator.GenerateWebSite writes it under OutputFileName.
''' </summary>
Public Class WebFile
    ''' <summary>
    ''' Each factory below sets the kind together with the one field that holds its content:
    ''' string_data with StringData, file with ExistingFileName, stream_data with StreamData.
    ''' </summary>
    Public Enum fileDataTypes
        string_data
        bitmap_object
        file
        stream_data
    End Enum

    Public FileDataType As fileDataTypes = fileDataTypes.string_data
    Public OutputFileName As String = ""
    Public ExistingFileName As String = ""
    Public StringData As String = ""
    Public BitmapObj As Bitmap = Nothing
    Public StreamData As Byte() = Nothing
    ''' <summary>
    ''' Only CreateResizableImageWebFile sets these three; every other factory leaves NoResize and
    ''' zero sizes.
    ''' </summary>
    Public ResizeOption As ResizingOptions = ResizingOptions.NoResize
    Public ResizeWidth As Integer = 0
    Public ResizeHeight As Integer = 0

    ''' <summary>
    ''' Takes height before width, unlike ImageScaler. LZImage passes its converted zone height and
    ''' then width in that order, and each lands by name in ResizeHeight and ResizeWidth, so
    ''' swapping the arguments at a call site would transpose the image.
    ''' </summary>
    Public Shared Function CreateResizableImageWebFile(ByVal sourceFile As String, ByVal destFile As String, ByVal height As Integer, ByVal width As Integer, ByVal resizeOption As ResizingOptions) As WebFile
        Return New WebFile() With {.FileDataType = fileDataTypes.file, .ExistingFileName = sourceFile, .OutputFileName = destFile,
                                   .ResizeOption = resizeOption, .ResizeWidth = width, .ResizeHeight = height}
    End Function

    Public Shared Function CreateWebFile(ByVal sourceFile As String, ByVal destFile As String) As WebFile
        Return New WebFile() With {.FileDataType = fileDataTypes.file, .ExistingFileName = sourceFile, .OutputFileName = destFile}
    End Function

    Public Shared Function CreateStringDataWebFile(ByVal destFile As String, ByVal data As String) As WebFile
        Return New WebFile() With {.FileDataType = fileDataTypes.string_data, .OutputFileName = destFile, .StringData = data}
    End Function

    Public Shared Function CreateStreamWebFile(ByVal destFile As String, ByVal data As Byte()) As WebFile
        Return New WebFile() With {.FileDataType = fileDataTypes.stream_data, .OutputFileName = destFile, .StreamData = data}
    End Function
End Class
