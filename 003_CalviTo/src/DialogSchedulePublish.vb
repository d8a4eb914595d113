Imports System.IO

''' <summary>
''' Publishes a schedule to a folder, SD card or USB drive: SchedulerUtil.DoPublish2 writes the
''' schedule, its playlists and layouts (Config, Playlist, Html), then the media files are copied
''' into Video, Image and Music.
''' </summary>
Public Class DialogSchedulePublish
    ''' <summary>
    ''' Key of the schedule row, set by RunDialog. PublishTo looks the row up again by this key on
    ''' every run.
    ''' </summary>
    Private mScheduleName As String = ""

    ''' <summary>
    ''' Clears the messages and progress left by an earlier run before the dialog is shown.
    ''' </summary>
    Public Function RunDialog(ByVal scheduleName As String) As DialogResult
        mScheduleName = scheduleName
        lblSchedule.Text = scheduleName
        tbMessages.Clear()
        ProgressBar1.Value = 0
        Return ShowDialog()
    End Function

    Private Sub btnCopyToFlashDrive_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCopyToFlashDrive.Click
        Dim folderDlg As New FolderBrowserDialog()
        folderDlg.ShowNewFolderButton = True
        folderDlg.Description = "Select a Folder, SD Card, or USB Flash Drive where the schedule is to be published."
        folderDlg.SelectedPath = LastFolderSupport.GetLastFolder(My.Settings.LastFolder_SchedulePublish)
        If folderDlg.ShowDialog() <> DialogResult.OK Then Return
        ' Settings are written only when the chosen folder differs from the remembered one.
        If My.Settings.LastFolder_SchedulePublish <> folderDlg.SelectedPath Then
            My.Settings.LastFolder_SchedulePublish = folderDlg.SelectedPath
            My.Settings.Save()
        End If
        ' The button stays disabled while PublishTo runs on the UI thread.
        btnCopyToFlashDrive.Enabled = False
        PublishTo(folderDlg.SelectedPath)
        btnCopyToFlashDrive.Enabled = True
    End Sub

    ''' <summary>
    ''' Publishes the schedule into destDir, reporting each error in the message box; True when
    ''' there was none.
    ''' </summary>
    Friend Function PublishTo(ByVal destDir As String) As Boolean
        tbMessages.Clear()
        ProgressBar1.Value = 0
        Dim dt As DTScheduleInfo2 = Main.DataManager.DataTableScheduleInfo2
        ' Rows.Find needs the table's primary key, which must be the schedule name. A missing row,
        ' or a column 2 that does not deserialize, stops the publish with a single message.
        Dim row As DataRow = dt.Table.Rows.Find(mScheduleName)
        Dim wlp As WebLoaderProject2 = Nothing
        If row IsNot Nothing Then wlp = WebLoaderProject2.DeSerialize(dt.GetData(row, 2, ""))
        If wlp Is Nothing Then
            tbMessages.AppendText("Schedule not found: " & mScheduleName & vbCrLf)
            Return False
        End If
        Dim videos As New List(Of String), images As New List(Of String), music As New List(Of String)
        Dim errList As New List(Of String)
        ' DoPublish2 fills the three lists with the media files and errList with its errors. Media
        ' files are copied only when it returns True, but its errors are shown either way.
        If SchedulerUtil.DoPublish2(mScheduleName, wlp, destDir, videos, images, music, errList) Then
            Dim copies As New List(Of String())
            copies.AddRange(videos.Select(Function(f) {f, "Video"}))
            copies.AddRange(images.Select(Function(f) {f, "Image"}))
            copies.AddRange(music.Select(Function(f) {f, "Music"}))
            For i As Integer = 0 To copies.Count - 1
                ' Each file goes into a subfolder of destDir named after its kind, which is
                ' created when missing. A file of the same name is overwritten, and a failed copy
                ' is logged while the other copies go on.
                Dim folder As String = Path.Combine(destDir, copies(i)(1))
                Try
                    Directory.CreateDirectory(folder)
                    File.Copy(copies(i)(0), Path.Combine(folder, Path.GetFileName(copies(i)(0))), True)
                Catch ex As Exception
                    errList.Add(String.Format("Unable to copy {0}: {1}", copies(i)(0), ex.Message))
                End Try
                ' Whole-number percentage of files done: with 3 files the bar reads 33, 66 and
                ' then 100. With no files the loop never runs, so nothing is divided by zero.
                ' Refresh repaints the bar while the loop keeps the UI thread busy.
                ProgressBar1.Value = (i + 1) * 100 \ copies.Count
                ProgressBar1.Refresh()
            Next
        End If
        For Each s As String In errList
            tbMessages.AppendText(s & vbCrLf)
        Next
        ' Only a run without errors is reported as complete; this also sets the bar to 100 when
        ' there was nothing to copy.
        If errList.Count = 0 Then
            ProgressBar1.Value = 100
            tbMessages.AppendText("Publish complete." & vbCrLf)
        End If
        Return errList.Count = 0
    End Function

End Class
