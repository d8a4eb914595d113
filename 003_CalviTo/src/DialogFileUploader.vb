''' <summary>
''' Sends chosen files to one player's storage through XmSendFile. Progress arrives on the
''' worker thread and is posted to the UI thread; completion arrives on the UI thread.
''' </summary>
Public Class DialogFileUploader

    ''' <summary>
    ''' Shown modally. The first type, video, starts selected, so cboxType.SelectedItem has a value
    ''' when Send is pressed.
    ''' </summary>
    Public Shared Sub RunDialog(ByVal owner As IWin32Window, ByVal ip As String)
        Dim dlg As New DialogFileUploader
        dlg.tbIP.Text = ip
        dlg.cboxType.Items.AddRange(New Object() {XmSendFile.SendFileTypes.video, XmSendFile.SendFileTypes.picture, XmSendFile.SendFileTypes.music,
                                                  XmSendFile.SendFileTypes.html, XmSendFile.SendFileTypes.playlist, XmSendFile.SendFileTypes.config})
        dlg.cboxType.SelectedIndex = 0
        dlg.ShowDialog(owner)
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim fdlg As New OpenFileDialog
        fdlg.Multiselect = True
        If fdlg.ShowDialog(Me) = DialogResult.OK Then lbFiles.Items.AddRange(fdlg.FileNames)
    End Sub

    ''' <summary>
    ''' A stored player with this IP is used, so its group prefix applies; any other address is
    ''' sent to as a bare player.
    ''' </summary>
    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
        ' Both an address and at least one file are needed; otherwise only a prompt appears.
        If tbIP.Text.Length = 0 OrElse lbFiles.Items.Count = 0 Then
            tbMessages.AppendText("Please enter the player IP and add files." & vbCrLf)
            Return
        End If
        Dim player As PlayerObj = PlayerDataObj.Instance.GetPlayerObjList.Find(Function(p) p.IPAddress = tbIP.Text)
        If player Is Nothing Then
            player = New PlayerObj
            player.IPAddress = tbIP.Text
        End If
        Dim files As New List(Of XmSendFile.SendFileItem)
        For Each f As String In lbFiles.Items
            ' Every file in one send gets the single type selected in cboxType, so mixed media
            ' needs separate sends.
            files.Add(New XmSendFile.SendFileItem(f, CType(cboxType.SelectedItem, XmSendFile.SendFileTypes)))
        Next
        ' Re-enabled only in SendComplete, so one send must finish before another can start.
        btnSend.Enabled = False
        ProgressBar1.Value = 0
        tbMessages.AppendText("Sending files to " & tbIP.Text & " ..." & vbCrLf)
        Dim sf As New XmSendFile
        ' Files go to the player's hdd storage. The progress and start-of-file callbacks are
        ' posted to the UI thread themselves.
        sf.SendFiles(player, files, AddressOf UpdateProgress, AddressOf SendComplete, AddressOf StartUpload, XmSendFile.SendFileStorageDevice.hdd)
    End Sub

    Private Function UpdateProgress(ByVal currentFile As String, ByVal currentFileProgress As Double, ByVal overallProgress As Double, ByVal pc As XmSendFile.ProgressCode) As Boolean
        ' Clamped because ProgressBar.Value throws outside 0..100. For example, -3 shows as 0, and
        ' 104.6 rounds to 105 and shows as 100.
        BeginInvoke(New Action(Sub() ProgressBar1.Value = Math.Max(0, Math.Min(100, CInt(overallProgress)))))
        Return True
    End Function

    Private Sub StartUpload(ByVal currentFile As String)
        BeginInvoke(New Action(Sub() tbMessages.AppendText("Uploading " & currentFile & vbCrLf)))
    End Sub

    Private Sub SendComplete(ByVal resultMessage As String, ByVal gotError As Boolean, ByVal errorMessage As String)
        ' When called off the UI thread, this re-posts itself there with the same three arguments
        ' before touching the text box and button.
        If InvokeRequired Then
            BeginInvoke(New XmSendFile.SendFileCompleteDelegate(AddressOf SendComplete), resultMessage, gotError, errorMessage)
            Return
        End If
        tbMessages.AppendText(If(gotError, "ERROR: " & errorMessage, "Upload complete") & vbCrLf)
        btnSend.Enabled = True
    End Sub
End Class
