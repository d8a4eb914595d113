''' <summary>
''' Turns a remembered folder path into one that exists by walking up through its parents until an
''' existing directory is found. It falls back to the input when no parent exists or the path cannot
''' be parsed.
''' </summary>
Public Class LastFolderSupport

    Public Shared Function GetLastFolder(ByVal suggestedFolder As String) As String
        If IsNothing(suggestedFolder) Then
            Return ""

        ElseIf suggestedFolder = String.Empty Then
            Return ""

        End If
        ' Drive roots such as "D:\" are returned as given, even if they do not exist.
        If IO.Directory.Exists(suggestedFolder) OrElse suggestedFolder.EndsWith(":\") Then
            Return suggestedFolder
        End If
        Dim outerudone As Boolean = False
        Dim tryDir As String = suggestedFolder
        Dim udir As String = suggestedFolder
        Dim recentFolder As String = suggestedFolder ' in case of last resort return of original value, we may not want to split the last segment
        Do
            Try
                If tryDir.EndsWith("\") Then
                    udir = tryDir.Remove(suggestedFolder.Length - 1)
                End If
                ' Example: for C:\a\missing\x the loop tries C:\a\missing, then C:\a, and returns
                ' the first one that exists.
                tryDir = IO.Path.GetDirectoryName(udir)

                If Not IsNothing(tryDir) Then
                    If IO.Directory.Exists(tryDir) Then
                        suggestedFolder = tryDir
                        outerudone = True
                    ElseIf tryDir = udir Then
                        suggestedFolder = udir
                        outerudone = True
                    Else
                        udir = tryDir
                    End If
                Else
                    ' GetDirectoryName gives Nothing at a root, so the unchanged input is
                    ' returned.
                    outerudone = True
                End If
            Catch ex As Exception
                suggestedFolder = recentFolder
                outerudone = True
            End Try
        Loop Until outerudone
        Return suggestedFolder
    End Function

End Class
