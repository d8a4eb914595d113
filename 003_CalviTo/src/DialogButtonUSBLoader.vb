''' <summary>
''' Exports a MP500ButtonConfiguration to disk. RunDialog keeps the configuration in mConfiguration
''' and shows the form, and btnBrowse fills the folder box. btnWrite then publishes into that
''' folder, copies the listed media into subfolders and lists every error in tbMessages.
''' </summary>
Public Class DialogButtonUSBLoader
    Private mConfiguration As MP500ButtonConfiguration

    ''' <summary>
    ''' Writes the configuration's files, and the media they use, to a chosen folder or USB drive.
    ''' </summary>
    Public Shared Sub RunDialog(ByVal configuration As MP500ButtonConfiguration)
        Dim dlg As New DialogButtonUSBLoader
        dlg.mConfiguration = configuration
        dlg.ShowDialog()
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim fdlg As New FolderBrowserDialog
        fdlg.ShowNewFolderButton = True
        If fdlg.ShowDialog(Me) = DialogResult.OK Then tbFolder.Text = fdlg.SelectedPath
    End Sub

    ''' <summary>
    ''' ButtonUtil.DoPublish writes the configuration files and names the media to copy, which go
    ''' into the Video, Image and Music folders beside them.
    ''' </summary>
    Private Sub btnWrite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWrite.Click
        Dim folder As String = tbFolder.Text
        tbMessages.Clear()
        ' Checked first, so DoPublish never runs against an empty or missing folder, and nothing
        ' is written.
        If folder.Length = 0 OrElse Not IO.Directory.Exists(folder) Then
            tbMessages.AppendText("Please choose an existing folder." & vbCrLf)
            Return
        End If

        Dim videos As New List(Of String)
        Dim images As New List(Of String)
        Dim music As New List(Of String)
        Dim errs As New List(Of String)
        ButtonUtil.DoPublish(mConfiguration, folder, videos, images, music, errs)

        ' For example, with folder E:\ a video listed as C:\clips\a.mp4 is copied to
        ' E:\Video\a.mp4, replacing any file of that name.
        Dim copies As New Dictionary(Of String, List(Of String)) From {{"Video", videos}, {"Image", images}, {"Music", music}}
        For Each kv As KeyValuePair(Of String, List(Of String)) In copies
            Dim dest As String = IO.Path.Combine(folder, kv.Key)
            For Each f As String In kv.Value
                Try
                    ' Created per file, so a subfolder appears only when it gets a file. A failed
                    ' copy is logged and the rest still go.
                    IO.Directory.CreateDirectory(dest)
                    IO.File.Copy(f, IO.Path.Combine(dest, IO.Path.GetFileName(f)), True)
                Catch ex As Exception
                    errs.Add("Failed to copy " & f & ": " & ex.Message)
                End Try
            Next
        Next

        For Each s As String In errs
            tbMessages.AppendText(s & vbCrLf)
        Next
        ' Shown only when neither publishing nor copying reported an error.
        If errs.Count = 0 Then tbMessages.AppendText("Button configuration written to " & folder & vbCrLf)
    End Sub
End Class
