Imports System.IO

Public Class TempFolder

  ''' <summary>
  ''' Returns the path of an empty folder with the given name under the user's temp directory: the
  ''' folder is created if it is absent and emptied if it exists. On failure it returns an empty
  ''' string and sets errmsg; on success errmsg is left as it was.
  ''' </summary>
  Public Shared Function CreateEmptyTempFolder(ByVal name As String, ByRef errmsg As String) As String
    Dim basename As String = name
    Dim tempdir As String = Path.GetTempPath()

    If name.Length = 0 Then
      errmsg = "Invalid name for folder"
      Return ""
    Else
      ' GetTempPath ends with a directory separator, so plain concatenation yields a valid child
      ' path.
      Dim folderPath As String = String.Format("{0}{1}", tempdir, basename)

      If Not Directory.Exists(folderPath) Then
        Try
          Directory.CreateDirectory(folderPath)
        Catch ex As Exception
          errmsg = "Failed to create temp directory"
          folderPath = ""
        End Try
      Else
        ' An existing folder is returned only when DeleteAllSubDirsAndFiles reports success.
        If Not DeleteAllSubDirsAndFiles(folderPath) Then
          errmsg = "Could not delete files from temp directory"
          folderPath = ""
        End If
      End If

      Return folderPath
    End If

  End Function

  Public Shared Function CreateEmptyRandomTempFolder(ByRef errmsg As String) As String
    ' GetRandomFileName makes a clash with an existing folder unlikely, so this normally creates a
    ' fresh folder; the delete branch covers the rare clash.
    Dim basename As String = Path.GetRandomFileName()
    Dim tempdir As String = Path.GetTempPath()
    Dim folderPath As String = String.Format("{0}{1}", tempdir, basename)

    If Not Directory.Exists(folderPath) Then
      Try
        Directory.CreateDirectory(folderPath)
      Catch ex As Exception
        errmsg = "Failed to create temp directory"
        folderPath = ""
      End Try
    Else
      If Not DeleteAllSubDirsAndFiles(folderPath) Then
        errmsg = "Could not delete files from temp directory"
        folderPath = ""
      End If
    End If

    Return folderPath
  End Function

End Class
