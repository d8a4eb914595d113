''' <summary>
''' Copies a list of files into one folder on a thread-pool thread and reports through events.
''' DoCopy packs the inputs into ThreadParms and queues CopyFilesThread. That method first sizes the
''' existing sources, then streams each one in chunks, raising ProgressUpdate per chunk and
''' CopyComplete once at the end. Cancel sets a shared flag that is checked after every chunk and
''' every file. Events fire on the worker thread.
''' </summary>
Public Class FileCopier
    Private Class ThreadParms
        Public Sources As List(Of String)
        Public DestDir As String
    End Class
    Public Event ProgressUpdate(ByVal filename As String, ByVal overallProgressPct As Integer, ByVal fileProgressPct As Integer)
    Public Event CopyComplete(ByVal success As Boolean, ByVal errlist As List(Of String))
    Private m_bCancel As Integer = 0
    Public Sub DoCopy(ByVal SourceFiles As List(Of String), ByVal destFolder As String)
        Dim tp As New ThreadParms
        tp.DestDir = destFolder
        tp.Sources = SourceFiles
        ' Resets the flag so that a Cancel from an earlier run does not stop this one.
        m_bCancel = 0
        Threading.ThreadPool.QueueUserWorkItem(New Threading.WaitCallback(AddressOf CopyFilesThread), tp)
    End Sub
    Public Sub ClearCancel()
        Threading.Interlocked.Exchange(m_bCancel, False)
    End Sub
    Public Sub Cancel()
        Threading.Interlocked.Exchange(m_bCancel, True)
    End Sub
    Private Function IsCanceled() As Boolean
        If Threading.Interlocked.Read(m_bCancel) Then
            Return True
        End If
        Return False
    End Function


    Private Sub CopyFilesThread(ByVal args As ThreadParms)
        Dim errlist As New List(Of String)
        Dim DestDir As String = args.DestDir
        Dim fqueue As New List(Of String)
        Dim tobecopied As Long = 0
        Dim alreadyCopied As Long = 0
        If Not IO.Directory.Exists(DestDir) Then
            errlist.Add("Destination directory does not exist: " & DestDir)
            RaiseEvent CopyComplete(False, errlist)
            Exit Sub
        End If
        ' Missing sources are recorded as errors but do not stop the run. tobecopied sums only
        ' files that exist, so the overall percentage is measured against bytes that can be
        ' copied.
        For Each filespec In args.Sources
            Dim fi As New IO.FileInfo(filespec)
            If Not fi.Exists Then
                errlist.Add("File not found, " & filespec)
            Else
                tobecopied += fi.Length
                fqueue.Add(filespec)
            End If
        Next
        For Each filespec In fqueue
            Dim destspec As String = DestDir & "\" & IO.Path.GetFileName(filespec)
            Dim destShortName As String = IO.Path.GetFileName(destspec)
            Dim fileCopyProgress As Long = 0
            Dim source As IO.FileStream = Nothing
            Dim dest As IO.FileStream = Nothing
            Try
                source = New IO.FileStream(filespec, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
                ' FileMode.Create overwrites any same-named file in the destination folder.
                dest = New IO.FileStream(destspec, IO.FileMode.Create)
                Dim sourceLen As Long = source.Length
                Dim readChunk(10240) As Byte
                While source.Position < sourceLen
                    Dim chunkRead As Integer = source.Read(readChunk, 0, 10240)
                    dest.Write(readChunk, 0, chunkRead)
                    fileCopyProgress += chunkRead
                    alreadyCopied += chunkRead

                    ' Example: 5,000 of 20,000 bytes gives 25. Empty files skip this loop and
                    ' raise no progress event.
                    Dim FileProgress As Integer = fileCopyProgress * 100 / sourceLen
                    Dim AllProgress As Integer = alreadyCopied * 100 / tobecopied

                    RaiseEvent ProgressUpdate(destShortName, AllProgress, FileProgress)
                    ' Cancelling mid-file leaves a partial destination file. The check after the
                    ' Try then ends the whole run.
                    If IsCanceled() Then
                        Exit While
                    End If
                End While
                dest.Flush()
                dest.Close()
                source.Close()
            Catch ex As Exception
                errlist.Add("Failed to copy, " & filespec & " to " & destspec)
                ' Finally still closes both streams. Continue For skips the per-file cancel check
                ' below for this file.
                Continue For
            Finally
                If source IsNot Nothing Then source.Close()
                If dest IsNot Nothing Then
                    Try
                        dest.Close()
                    Catch
                    End Try
                End If
            End Try

            If IsCanceled() Then
                errlist.Add("Copying operation canceled")
                Exit For
            End If
        Next
        ' Success requires an empty error list, so a missing source or a cancel reports False.
        ' errlist is passed either way.
        If errlist.Count Then
            RaiseEvent CopyComplete(False, errlist)
        Else
            RaiseEvent CopyComplete(True, errlist)
        End If
    End Sub
End Class
