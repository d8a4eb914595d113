''' <summary>
''' Lists the files on one player and deletes the checked ones, through the shared loader. Loader
''' events arrive on the loader's thread and are posted to the UI thread.
''' </summary>
Public Class DialogFileManager
    ''' <summary>
    ''' The player every loader command targets. ShowFileManager must set it before showing the
    ''' form, because the Shown handler uses it at once.
    ''' </summary>
    Private mPlayer As PlayerObj

    Public Shared Sub ShowFileManager(ByVal player As PlayerObj, ByVal title As String, ByVal message As String)
        Dim dlg As New DialogFileManager
        dlg.mPlayer = player
        dlg.Text = title
        dlg.tbMessages.Text = message
        dlg.ShowDialog()
    End Sub

    ''' <summary>
    ''' Runs on first showing and on Refresh. The list is emptied here and refilled by the
    ''' ET_smart_get_files_700 event.
    ''' </summary>
    Private Sub GetFiles(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown, btnRefresh.Click
        lvFiles.Items.Clear()
        RunLoader(TNETLoader.Commands.smart_get_files_700, New TNETLoader.args_smart_get_files With {.player = mPlayer, .mac = mPlayer.MACAddress})
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim files As New SmartFileList
        For Each item As ListViewItem In lvFiles.CheckedItems
            files.Add(CType(item.Tag, SmartFileItem))
        Next
        ' With nothing checked no command is sent, so the buttons stay enabled.
        If files.Count = 0 Then Return
        ' quick_delete_files takes the files from the player's Tag.
        mPlayer.Tag = files
        RunLoader(TNETLoader.Commands.quick_delete_files, New TNETLoader.args_quick_delete_files With {.player = mPlayer})
    End Sub

    Private Sub RunLoader(ByVal command As TNETLoader.Commands, ByVal args As Object)
        ' Both stay disabled until ETOperationComplete, so a second command cannot start while one
        ' is running.
        btnRefresh.Enabled = False
        btnDelete.Enabled = False
        ' Set before each action, so this form receives the shared loader's events.
        Main.TNETLoader.SetTLEventHandler(AddressOf TLEventHandler)
        Main.TNETLoader.PerformAction(command, args)
    End Sub

    Private Sub TLEventHandler(ByVal eo As TNETLoader.TLEventObj)
        ' Before any control is touched, BeginInvoke runs this method again on the UI thread with
        ' the same event.
        If InvokeRequired Then
            BeginInvoke(New TNETLoader.TLEventHandler(AddressOf TLEventHandler), eo)
            Return
        End If
        Select Case eo.EventType
            Case TNETLoader.TLEventType.ETMessage, TNETLoader.TLEventType.ETError
                tbMessages.AppendText(eo.Message & vbCrLf)
            Case TNETLoader.TLEventType.ET_smart_get_files_700
                Dim ed As TNETLoader.ed_smart_get_files_700 = eo.EventTypeData
                For Each mf As TNETLoader.ed_smart_get_files_700.MediaFiles In ed.mediaLists
                    For Each f As SmartFileItem In mf.filesOnPlayer.List
                        Dim item As New ListViewItem(New String() {f.Name, CType(f.Tag, ExistingListObj.MP500FileTypes).ToString, Utilities.FormatBigNumber(f.Size)})
                        item.Tag = f
                        lvFiles.Items.Add(item)
                    Next
                    ' One summary line per media list. freeSpace is multiplied by 1000 before
                    ' formatting, so 2500 is passed as 2500000.
                    tbMessages.AppendText(String.Format("{0} files, free space {1}", mf.filesOnPlayer.Count, Utilities.FormatBigNumber(mf.freeSpace * 1000)) & vbCrLf)
                Next
            Case TNETLoader.TLEventType.ET_quick_delete_files
                Dim ed As TNETLoader.ed_quick_delete_files = eo.EventTypeData
                Dim deleted As List(Of String) = ed.deletedFiles.List.ConvertAll(Function(f) f.Name)
                ' Goes backwards so RemoveAt does not shift items still to be visited. Only
                ' checked items whose name is in the deleted list go, so items that failed to
                ' delete stay listed and checked.
                For i As Integer = lvFiles.Items.Count - 1 To 0 Step -1
                    If lvFiles.Items(i).Checked AndAlso deleted.Contains(lvFiles.Items(i).Text) Then lvFiles.Items.RemoveAt(i)
                Next
            Case TNETLoader.TLEventType.ETOperationComplete
                tbMessages.AppendText(eo.Message & vbCrLf)
                btnRefresh.Enabled = True
                btnDelete.Enabled = True
        End Select
    End Sub
End Class
