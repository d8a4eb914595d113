''' <summary>
''' Lets the user add media files to the video, image or music table chosen by MediaType, and remove
''' them again. Files come from an OpenFileDialog or from a drop on the grid. Both routes pass a
''' path array to a DoAdd method, which checks the names, disables the main form behind a progress
''' dialog and calls the matching Add...Item once per file. Each Add...Item settles duplicates
''' through DialogAskOverwrite or the batch's to-all flags, writes the row and commits it with
''' ApplyChangesToDB, rejecting the changes on failure. Preview files are deleted only after the
''' commit outcome is known, both when adding and when clearing.
''' </summary>
Public Class UCVideoPanel

    ''' <summary>
    ''' Overwrite answers for the current batch. Yes to all or No to all in an Add...Item method
    ''' sets them, and each DoAdd method clears them at its start, so a to-all answer never carries
    ''' into the next batch.
    ''' </summary>
    Private bAlwaysOverwrite As Boolean = False
    Private bNeverOverwrite As Boolean = False

    ''' <summary>
    ''' These are reset together with the overwrite flags at the start of a video batch.
    ''' </summary>
    Private bAlwaysAutoRename As Boolean = False
    Private bNeverAutoRename As Boolean = False

    ''' <summary>
    ''' Selects which table the buttons and drops act on. ImagesAndVideos matches none of the If
    ''' branches in the handlers, so with it set the buttons do nothing and drops are refused.
    ''' </summary>
    Enum PanelMediaTypes
        ImagesOnly
        VideosOnly
        ImagesAndVideos
        MusicOnly
    End Enum

    ''' <summary>
    ''' Defaults to videos. Every handler reads mMediaType when its event fires, so a change takes
    ''' effect at the next click or drop.
    ''' </summary>
    Private mMediaType As PanelMediaTypes = PanelMediaTypes.VideosOnly
    Public Property MediaType() As PanelMediaTypes
        Get
            Return mMediaType
        End Get
        Set(ByVal value As PanelMediaTypes)
            mMediaType = value
        End Set
    End Property

    ''' <summary>
    ''' Routes to the dialog method for the current media type. Each dialog method ends in the same
    ''' DoAdd method that drag-and-drop uses.
    ''' </summary>
    Private Sub btnAddFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddFiles.Click
        If mMediaType = PanelMediaTypes.VideosOnly Then
            VideoAddFiles()
        ElseIf mMediaType = PanelMediaTypes.ImagesOnly Then
            ImageAddFiles()
        ElseIf mMediaType = PanelMediaTypes.MusicOnly Then
            MusicAddFiles()
        End If
    End Sub

    ''' <summary>
    ''' Both clear buttons ask for confirmation first. They remove table rows and, for videos and
    ''' images, the preview files, but never the media files themselves.
    ''' </summary>
    Private Sub btnClearSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearSelected.Click
        If mMediaType = PanelMediaTypes.VideosOnly Then
            VideoClearSelected()
        ElseIf mMediaType = PanelMediaTypes.ImagesOnly Then
            ImageClearSelected()
        ElseIf mMediaType = PanelMediaTypes.MusicOnly Then
            MusicClearSelected()
        End If
    End Sub

    Private Sub btnClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAll.Click
        If mMediaType = PanelMediaTypes.VideosOnly Then
            VideoClearAll()
        ElseIf mMediaType = PanelMediaTypes.ImagesOnly Then
            ImageClearAll()
        ElseIf mMediaType = PanelMediaTypes.MusicOnly Then
            MusicClearAll()
        End If
    End Sub

    Private Sub VideoAddFiles()
        Dim dlg As New OpenFileDialog
        Dim _files As List(Of String) = New List(Of String)
        ' The first filter entry lists the same extensions IsValidVideoExt accepts for drops, so a
        ' change here should be mirrored there. The All files entry lets any file through to
        ' DoAddVideoFiles.
        dlg.Filter = "Video files |*.mpg;*.wmv;*.ts;*.mpeg;*.avi;*.mp1;*.mp2;*.mp4;*.m1v;*.m2v;*.mov;*.mpa;*.mpv|All files|*.*"
        dlg.Multiselect = True
        dlg.RestoreDirectory = False
        ' Starts in the folder remembered from the last video batch. DoAddVideoFiles updates that
        ' setting afterwards.
        dlg.InitialDirectory = LastFolderSupport.GetLastFolder(My.Settings.LastFolder_Video)
        dlg.CheckPathExists = False 'disable auto correct paths
        ' Cancelling or closing the dialog ends here without touching the table or the settings.
        If dlg.ShowDialog() <> Windows.Forms.DialogResult.OK Then Return
        DoAddVideoFiles(dlg.FileNames)

    End Sub

    ''' <summary>
    ''' Runs one batch: name validation, then AddMediaItem for each file in array order, then
    ''' remembering the folder.
    ''' </summary>
    Private Sub DoAddVideoFiles(ByVal files() As String)

        ' If any name has a forbidden character, nothing from this batch is added, not even the
        ' valid files. The user sees the list and can retry after renaming.
        If Not ValidFileNameCheck(files) Then Exit Sub

        ' Repaints the panel before the loop below keeps the UI thread busy.
        Me.Refresh()

        ' The main form stays disabled while files are processed so no other command can act on
        ' the tables mid-batch. It is re-enabled only after the progress dialog closes.
        Main.Enabled = False
        DialogSimpleProgress.Show(Main)
        DialogSimpleProgress.ProgressBar1.Value = 0
        ' One step per file. For 5 files Maximum is 5, and each Increment runs before its file is
        ' handled, so the bar reads 1 of 5 during the first file.
        DialogSimpleProgress.ProgressBar1.Maximum = files.Length

        ' Forgets any to-all answer from an earlier batch so the first duplicate here prompts
        ' again.
        bAlwaysOverwrite = False
        bNeverOverwrite = False
        bAlwaysAutoRename = False
        bNeverAutoRename = False

        For Each f As String In files
            DialogSimpleProgress.ProgressBar1.Increment(1)
            ' The return value is ignored. A failing file shows its own error box and the loop
            ' moves on to the next file.
            AddMediaItem(f)
        Next
        DialogSimpleProgress.Close()

        ' Activate runs before Enabled = True so focus returns to the main form once the progress
        ' dialog is gone.
        Main.Activate()
        Main.Enabled = True


        ' Only the first file's folder is remembered: for C:\a\x.mpg and D:\b\y.mpg the setting
        ' becomes C:\a. An empty array, such as a drop with no matching files, skips this.
        ' Settings are saved only when the folder changed.
        If files.Count <> 0 Then
            Dim StoredDir As String = System.IO.Path.GetDirectoryName(files.ElementAt(0))
            If StoredDir <> My.Settings.LastFolder_Video Then
                My.Settings.LastFolder_Video = StoredDir
                My.Settings.Save()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same flow as VideoAddFiles, using the image filter and the image folder setting. The .jpg,
    ''' .png and .gif list matches IsValidImageExt.
    ''' </summary>
    Private Sub ImageAddFiles()
        Dim dlg As New OpenFileDialog
        Dim _files As List(Of String) = New List(Of String)
        dlg.Filter = "Image files |*.jpg;*.png;*.gif|All files|*.*"
        dlg.Multiselect = True
        dlg.RestoreDirectory = False
        dlg.InitialDirectory = LastFolderSupport.GetLastFolder(My.Settings.LastFolder_Image)
        dlg.CheckPathExists = False 'disable auto correct paths
        If dlg.ShowDialog() <> Windows.Forms.DialogResult.OK Then Return


        DoAddImages(dlg.FileNames)

    End Sub

    ''' <summary>
    ''' Image counterpart of DoAddVideoFiles. It resets only the two overwrite flags before calling
    ''' AddImageItem for each file.
    ''' </summary>
    Private Sub DoAddImages(ByVal files() As String)
        If Not ValidFileNameCheck(files) Then Exit Sub

        Me.Refresh()

        Main.Enabled = False
        DialogSimpleProgress.Show(Main)
        DialogSimpleProgress.ProgressBar1.Value = 0
        DialogSimpleProgress.ProgressBar1.Maximum = files.Length

        bAlwaysOverwrite = False
        bNeverOverwrite = False

        For Each f As String In files
            DialogSimpleProgress.ProgressBar1.Increment(1)
            AddImageItem(f)
        Next
        DialogSimpleProgress.Close()

        Main.Activate()
        Main.Enabled = True

        If files.Count <> 0 Then
            Dim StoredDir As String = System.IO.Path.GetDirectoryName(files.ElementAt(0))
            If StoredDir <> My.Settings.LastFolder_Image Then
                My.Settings.LastFolder_Image = StoredDir
                My.Settings.Save()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds or replaces one video row. It returns False only when the commit fails, and skipped
    ''' duplicates return True. It finds the row by file name, settles the overwrite choice, builds
    ''' a preview and writes columns 0, 1, 5, 9, 11 and 12. After committing, it deletes the old
    ''' preview following a successful replace, or the new preview following a failed commit.
    ''' </summary>
    Private Function AddMediaItem(ByVal filepath As String) As Boolean
        ' Uses the shared media table from Main.DataManager, while the clear methods work on the
        ' grid's CCMDT.
        Dim MyDT As DTMedia = Main.DataManager.DataTableMedia

        Dim ItemExists As Boolean = False

        Dim pm As PreviewManager = PreviewManager.Instance

        ' Duplicates are detected by file name only. D:\b\clip.mpg matches an existing row for
        ' C:\a\clip.mpg, and overwriting replaces that row's path.
        Dim fn As String = IO.Path.GetFileName(filepath)

        ' The name sits inside quotes in a DataTable.Select filter. ValidFileNameCheck has already
        ' rejected apostrophes, which would otherwise end the quoted literal early.
        Dim selstr As String = DTMedia.cIndex.file_name.ToString & "='" & fn & "'"
        Dim drs As DataRow() = MyDT.Table.Select(selstr)
        If drs.Length <> 0 Then
            'the entry has already been alerady files in table
            If bNeverOverwrite Then
                Return True
            Else
                If bAlwaysOverwrite Then
                    ItemExists = True
                Else
                    Dim msg As String = "File " & fn & " is already in table. Overwrite?"
                    DialogAskOverwrite.tbMessage.Text = msg
                    DialogAskOverwrite.ShowDialog(Main)
                    Me.Refresh() 'ensure hides dialog on close
                    ' Any result other than Yes or Yes to all, including Case Else, leaves the row
                    ' untouched and returns True so the batch continues. No to all also sets
                    ' bNeverOverwrite for later files.
                    Select Case DialogAskOverwrite.Result
                        Case DialogAskOverwrite.CustomResult.No
                            Return True
                        Case DialogAskOverwrite.CustomResult.Yes
                            ItemExists = True
                        Case DialogAskOverwrite.CustomResult.NoToall
                            bNeverOverwrite = True
                            Return True
                        Case DialogAskOverwrite.CustomResult.YesToAll
                            bAlwaysOverwrite = True
                            ItemExists = True
                        Case Else
                            Return True
                    End Select
                    '-----------------

                End If
            End If
        End If

        Dim dur As Integer = 0
        ' The preview is generated before the table changes, and whatever dur holds afterwards
        ' goes into column 12. If the commit later fails, this new preview file is deleted at the
        ' end.
        Dim f As String = pm.AutoGenerateOnePreview(filepath, 8, dur)
        Dim bError As Boolean = False


        ' ItemExists is True only when a matching row was found and the user or a to-all flag
        ' chose to overwrite it. Every skip path has already returned.
        If Not ItemExists Then
            'add new
            Dim row As DataRow = MyDT.Table.NewRow
            row.Item(0) = fn
            row.Item(1) = filepath
            ' GetFileSize reads FileInfo.Length, so the file must still exist at this point.
            Dim fs As Long = GetFileSize(filepath)
            row.Item(5) = fs
            row.Item(9) = Utilities.FormatBigNumber(fs)
            row.Item(11) = f
            row.Item(12) = dur
            ' Adding to Rows stages the insert for ApplyChangesToDB. On False, RejectChanges drops
            ' it, and any other uncommitted change in this table, from memory.
            MyDT.Table.Rows.Add(row)
            Dim msg As String = ""
            If Not MyDT.ApplyChangesToDB(msg) Then
                CodeProject.Dialog.MsgBox.Show(Me, "database error! " & msg, "")
                MyDT.Table.RejectChanges()
                bError = True
            End If
        Else
            'update existing
            Dim row0 As DataRow = drs(0)
            row0.Item(0) = fn
            row0.Item(1) = filepath
            Dim fs As Long = GetFileSize(filepath)
            row0.Item(5) = fs
            row0.Item(9) = Utilities.FormatBigNumber(fs)
            ' The old preview path is read before it is replaced so it can be deleted once the
            ' update is committed. It is kept on failure because RejectChanges restores the row
            ' that still points to it.
            Dim oldpreview As String = CStr(row0.Item(11))
            row0.Item(11) = f
            row0.Item(12) = dur
            Dim msg As String = ""
            If Not MyDT.ApplyChangesToDB(msg) Then
                CodeProject.Dialog.MsgBox.Show(Me, "database error! " & msg, "")
                MyDT.Table.RejectChanges()
                bError = True
            Else
                'delete old preview
                pm.DeletePreview(oldpreview)
            End If
        End If

        ' After a failed commit, no row refers to the freshly generated preview, so its file is
        ' removed.
        If bError Then pm.DeletePreview(f)
        Return Not bError
    End Function

    ''' <summary>
    ''' Size in bytes. FileInfo.Length raises FileNotFoundException when the path names no existing
    ''' file.
    ''' </summary>
    Private Function GetFileSize(ByVal MyFilePath As String) As Long
        Dim MyFile As New IO.FileInfo(MyFilePath)

        'Return the size in bytes.
        Return MyFile.Length
    End Function

    ''' <summary>
    ''' Removes the grid's selected rows after confirmation. Preview paths in column 11 are
    ''' collected before Delete because a deleted row's current values can no longer be read. The
    ''' preview files are removed only after the deletion is committed, so a rollback leaves each
    ''' restored row pointing to an existing preview.
    ''' </summary>
    Private Sub VideoClearSelected()
        Dim ListRows As List(Of DataRow) = Main.DGVVideos.GetSelectedRows()
        Dim MyDT As DTMedia = Main.DGVVideos.CCMDT

        If CodeProject.Dialog.MsgBox.Show(Me, "Are you sure you want to delete the selected item(s) from the table?  The actual file on computer will not be deleted.", "", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then Return


        Dim listPreviews As New List(Of String)
        For Each ds As DataRow In ListRows
            ' A row with a null preview column is still deleted but adds no file to remove.
            If Not IsDBNull(ds.Item(11)) Then listPreviews.Add(CStr(ds.Item(11)))
            ds.Delete()
        Next

        Dim msg As String = ""
        ' On failure, RejectChanges undoes the Delete calls and the method exits before any
        ' preview file is touched.
        If Not MyDT.ApplyChangesToDB(msg) Then
            CodeProject.Dialog.MsgBox.Show(Me, "database error! " & msg, "")
            MyDT.Table.RejectChanges()
            Exit Sub
        End If


        For Each p As String In listPreviews
            PreviewManager.Instance.DeletePreview(p)
        Next

    End Sub

    ''' <summary>
    ''' Same as VideoClearSelected, but over every row of the grid's table.
    ''' </summary>
    Private Sub VideoClearAll()

        Dim MyDT As DTMedia = Main.DGVVideos.CCMDT
        If CodeProject.Dialog.MsgBox.Show(Me, "Are you sure you want to delete all the files from the table?  The actual files on computer will not be deleted.", "", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then Return


        Dim listPreviews As New List(Of String)
        For Each ds As DataRow In MyDT.Table.Rows
            ' Each preview path is captured before its Delete call, for the same reason as in
            ' VideoClearSelected.
            If Not IsDBNull(ds.Item(11)) Then listPreviews.Add(CStr(ds.Item(11)))
            ds.Delete()
        Next

        Dim msg As String = ""
        If Not MyDT.ApplyChangesToDB(msg) Then
            CodeProject.Dialog.MsgBox.Show(Me, "database error! " & msg, "")
            MyDT.Table.RejectChanges()
            Exit Sub
        End If

        For Each p As String In listPreviews
            PreviewManager.Instance.DeletePreview(p)
        Next
    End Sub


    ''' <summary>
    ''' Image version of VideoClearSelected. Image rows keep their preview path in column 11, as
    ''' video rows do.
    ''' </summary>
    Private Sub ImageClearSelected()
        Dim ListRows As List(Of DataRow) = Main.DGVImages.GetSelectedRows()
        Dim MyDT As DTImages = Main.DGVImages.CCMDT

        If CodeProject.Dialog.MsgBox.Show(Me, "Are you sure you want to delete the selected item(s) from the table?  The actual file on computer will not be deleted.", "", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then Return


        Dim listPreviews As New List(Of String)
        For Each ds As DataRow In ListRows
            If Not IsDBNull(ds.Item(11)) Then listPreviews.Add(CStr(ds.Item(11)))
            ds.Delete()
        Next

        Dim msg As String = ""
        If Not MyDT.ApplyChangesToDB(msg) Then
            CodeProject.Dialog.MsgBox.Show(Me, "database error! " & msg, "")
            MyDT.Table.RejectChanges()
            Exit Sub
        End If


        For Each p As String In listPreviews
            PreviewManager.Instance.DeletePreview(p)
        Next
        Exit Sub

    End Sub

    ''' <summary>
    ''' Image version of VideoClearAll, with the same order: commit first, then delete the previews.
    ''' </summary>
    Private Sub ImageClearAll()

        Dim MyDT As DTImages = Main.DGVImages.CCMDT

        If CodeProject.Dialog.MsgBox.Show(Me, "Are you sure you want to delete all the files from the table?  The actual files on computer will not be deleted.", "", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then Return

        Dim listPreviews As New List(Of String)
        For Each ds As DataRow In MyDT.Table.Rows
            If Not IsDBNull(ds.Item(11)) Then listPreviews.Add(CStr(ds.Item(11)))
            ds.Delete()
        Next

        Dim msg As String = ""
        If Not MyDT.ApplyChangesToDB(msg) Then
            CodeProject.Dialog.MsgBox.Show(Me, "database error! " & msg, "")
            MyDT.Table.RejectChanges()
            Exit Sub
        End If

        For Each p As String In listPreviews
            PreviewManager.Instance.DeletePreview(p)
        Next
    End Sub

    ''' <summary>
    ''' Image counterpart of AddMediaItem, with the same overwrite handling and commit order. Here
    ''' the lookup is Rows.Find on the primary key and the preview comes from GenerateImagePreview.
    ''' No duration column is written.
    ''' </summary>
    Private Function AddImageItem(ByVal filepath As String) As Boolean
        Dim MyDT As DTImages = Main.DataManager.DataTableImages

        Dim ItemExists As Boolean = False
        Dim pm As PreviewManager = PreviewManager.Instance

        Dim fn As String = IO.Path.GetFileName(filepath)

        'check exists first

        Dim row As DataRow = MyDT.Table.Rows.Find(fn)
        ' Rows.Find matches fn against the table's primary key and returns Nothing when no row
        ' matches. Duplicates are therefore judged by file name alone, as in the video lookup.
        If Not IsNothing(row) Then
            'the entry has already been alerady files in table

            If bNeverOverwrite Then
                Return True
            Else
                If bAlwaysOverwrite Then
                    ItemExists = True
                Else
                    Dim msg As String = "File " & fn & " is already in table. Overwrite?"
                    DialogAskOverwrite.tbMessage.Text = msg
                    DialogAskOverwrite.ShowDialog(Main)
                    Me.Refresh() 'ensure hides dialog on close
                    Select Case DialogAskOverwrite.Result
                        Case DialogAskOverwrite.CustomResult.No
                            Return True
                        Case DialogAskOverwrite.CustomResult.Yes
                            ItemExists = True
                        Case DialogAskOverwrite.CustomResult.NoToall
                            bNeverOverwrite = True
                            Return True
                        Case DialogAskOverwrite.CustomResult.YesToAll
                            bAlwaysOverwrite = True
                            ItemExists = True
                        Case Else
                            Return True
                    End Select
                    '-----------------
                End If
            End If
        End If

        '-----------
        Dim f As String = pm.GenerateImagePreview(filepath)
        Dim bError As Boolean = False
        If Not ItemExists Then
            'add new
            Dim row2 As DataRow = MyDT.Table.NewRow
            row2.Item(0) = fn
            row2.Item(1) = filepath
            Dim fs As Long = GetFileSize(filepath)
            row2.Item(5) = fs
            row2.Item(9) = Utilities.FormatBigNumber(fs)
            row2.Item(11) = f
            MyDT.Table.Rows.Add(row2)
            Dim msg As String = ""
            If Not MyDT.ApplyChangesToDB(msg) Then
                CodeProject.Dialog.MsgBox.Show(Me, "database error! " & msg, "")
                MyDT.Table.RejectChanges()
                bError = True
            End If
        Else
            'update existing
            row(0) = fn
            ' Column 0 was just given the same name, so the row keeps its key, and only the path,
            ' sizes and preview change.
            row(1) = filepath
            Dim fs As Long = GetFileSize(filepath)
            row(5) = fs
            row(9) = Utilities.FormatBigNumber(fs)
            ' Kept so it can be removed after a successful commit, mirroring AddMediaItem.
            Dim oldpreview As String = CStr(row(11))
            row(11) = f
            Dim msg As String = ""
            If Not MyDT.ApplyChangesToDB(msg) Then
                CodeProject.Dialog.MsgBox.Show(Me, "database error! " & msg, "")
                MyDT.Table.RejectChanges()
                bError = True
            Else
                'delete old preview
                pm.DeletePreview(oldpreview)
            End If
        End If

        ' Removes the new preview when the commit failed, since no row refers to it.
        If bError Then pm.DeletePreview(f)

    End Function

    ''' <summary>
    ''' The music filter offers mp3, wav, ogg and aac only, with no All files entry, while drops
    ''' accept only .mp3.
    ''' </summary>
    Private Sub MusicAddFiles()
        Dim dlg As New OpenFileDialog
        Dim _files As List(Of String) = New List(Of String)
        dlg.Filter = "Music files (*.mp3,*.wav,*.ogg,*.aac)|*.mp3;*.wav;*.ogg;*.aac"
        dlg.Multiselect = True
        dlg.RestoreDirectory = False

        dlg.InitialDirectory = LastFolderSupport.GetLastFolder(My.Settings.LastFolder_Music)

        dlg.CheckPathExists = False 'disable auto correct paths

        If dlg.ShowDialog() <> Windows.Forms.DialogResult.OK Then Return

        DoAddMusicFiles(dlg.FileNames)
    End Sub


    ''' <summary>
    ''' Music batch with the same shape as DoAddImages, calling AddMusicItem for each file.
    ''' </summary>
    Private Sub DoAddMusicFiles(ByVal files() As String)

        If Not ValidFileNameCheck(files) Then Exit Sub

        Me.Refresh()
        Main.Enabled = False
        DialogSimpleProgress.Show(Main)
        DialogSimpleProgress.ProgressBar1.Value = 0
        DialogSimpleProgress.ProgressBar1.Maximum = files.Length
        bAlwaysOverwrite = False
        bNeverOverwrite = False
        For Each f As String In files
            DialogSimpleProgress.ProgressBar1.Increment(1)
            AddMusicItem(f)
        Next
        DialogSimpleProgress.Close()

        Main.Activate()
        Main.Enabled = True

        If files.Count <> 0 Then
            Dim StoredDir As String = System.IO.Path.GetDirectoryName(files.ElementAt(0))
            If StoredDir <> My.Settings.LastFolder_Music Then
                My.Settings.LastFolder_Music = StoredDir
                My.Settings.Save()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Music counterpart of AddMediaItem. No preview is generated: column 11 gets an empty string
    ''' and column 12 the duration from GetMP3Duration, which is called for every file that reaches
    ''' this point, whatever its extension.
    ''' </summary>
    Private Function AddMusicItem(ByVal filepath As String) As Boolean
        Dim MyDT As DTMusic = Main.DataManager.DataTableMusic

        Dim ItemExists As Boolean = False
        Dim pm As PreviewManager = PreviewManager.Instance

        Dim fn As String = IO.Path.GetFileName(filepath)

        Dim row As DataRow = MyDT.Table.Rows.Find(fn)
        If Not IsNothing(row) Then
            'the entry has already been alerady files in table

            If bNeverOverwrite Then
                Return True
            Else
                If bAlwaysOverwrite Then
                    ItemExists = True
                Else
                    Dim msg As String = "File " & fn & " is already in table. Overwrite?"
                    DialogAskOverwrite.tbMessage.Text = msg
                    DialogAskOverwrite.ShowDialog(Main)
                    Me.Refresh() 'ensure hides dialog on close
                    Select Case DialogAskOverwrite.Result
                        Case DialogAskOverwrite.CustomResult.No
                            Return True
                        Case DialogAskOverwrite.CustomResult.Yes
                            ItemExists = True
                        Case DialogAskOverwrite.CustomResult.NoToall
                            bNeverOverwrite = True
                            Return True
                        Case DialogAskOverwrite.CustomResult.YesToAll
                            bAlwaysOverwrite = True
                            ItemExists = True
                        Case Else
                            Return True
                    End Select
                    '-----------------
                End If
            End If
        End If


        '-----------
        Dim dur As Integer = 0
        ' The duration is read before the table is touched, so a slow or failing read happens
        ' before anything is staged.
        dur = pm.GetMP3Duration(filepath)

        If Not ItemExists Then
            'add new
            Dim row2 As DataRow = MyDT.Table.NewRow
            row2.Item(0) = fn
            row2.Item(1) = filepath
            Dim fs As Long = GetFileSize(filepath)
            row2.Item(5) = fs
            row2.Item(9) = Utilities.FormatBigNumber(fs)
            ' An empty string rather than DBNull, so the clear methods and CStr reads of this
            ' column see text.
            row2.Item(11) = ""
            row2.Item(12) = dur
            MyDT.Table.Rows.Add(row2)
            Dim msg As String = ""
            ' On failure the staged row is rejected; there is no preview file to clean up.
            If Not MyDT.ApplyChangesToDB(msg) Then
                CodeProject.Dialog.MsgBox.Show(Me, "database error! " & msg, "")
                MyDT.Table.RejectChanges()
            End If
        Else
            'update existing
            row(0) = fn
            row(1) = filepath
            Dim fs As Long = GetFileSize(filepath)
            row(5) = fs
            row(9) = Utilities.FormatBigNumber(fs)
            Dim oldpreview As String = CStr(row(11))
            row(11) = ""
            row(12) = dur
            Dim msg As String = ""
            If Not MyDT.ApplyChangesToDB(msg) Then
                CodeProject.Dialog.MsgBox.Show(Me, "database error! " & msg, "")
                MyDT.Table.RejectChanges()
            End If
        End If

    End Function

    ''' <summary>
    ''' Music rows have no preview files, so after confirmation only the rows are deleted and
    ''' committed. On failure, RejectChanges restores them.
    ''' </summary>
    Private Sub MusicClearSelected()
        Dim ListRows As List(Of DataRow) = Main.DGVMusic.GetSelectedRows()
        Dim MyDT As DTMusic = Main.DGVMusic.CCMDT


        If CodeProject.Dialog.MsgBox.Show(Me, "Are you sure you want to delete the selected item(s) from the table?  The actual file on computer will not be deleted.", "", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then Return

        For Each ds As DataRow In ListRows
            ds.Delete()
        Next

        Dim msg As String = ""
        If Not MyDT.ApplyChangesToDB(msg) Then
            CodeProject.Dialog.MsgBox.Show(Me, "database error! " & msg, "")
            MyDT.Table.RejectChanges()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Same as MusicClearSelected, but for every row of the grid's music table.
    ''' </summary>
    Private Sub MusicClearAll()
        Dim MyDT As DTMusic = Main.DGVMusic.CCMDT

        If CodeProject.Dialog.MsgBox.Show(Me, "Are you sure you want to delete all the files from the table?  The actual files on computer will not be deleted.", "", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then Return

        For Each ds As DataRow In MyDT.Table.Rows
            ds.Delete()
        Next

        Dim msg As String = ""
        If Not MyDT.ApplyChangesToDB(msg) Then
            CodeProject.Dialog.MsgBox.Show(Me, "database error! " & msg, "")
            MyDT.Table.RejectChanges()
            Exit Sub
        End If
    End Sub


    ''' <summary>
    ''' Case-insensitive, so ".PNG" and ".png" both pass. An empty extension, from a file without
    ''' one, fails.
    ''' </summary>
    Private Function IsValidImageExt(ByVal ext As String)
        Dim lext As String = ext.ToLower
        If lext = ".jpg" OrElse lext = ".png" OrElse lext = ".gif" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same list as the video dialog filter. ext is lowered on each comparison, so ".MP4" matches
    ''' ".mp4", and an empty extension matches nothing.
    ''' </summary>
    Private Function IsValidVideoExt(ByVal ext As String)
        Dim exts As String() = New String() {".mpg", ".wmv", ".ts", ".mpeg", ".avi", ".mp1", ".mp2", ".mp4", ".m1v", ".m2v", ".mov", ".mpa", ".mpv"}
        For Each s As String In exts
            If s = ext.ToLower Then Return True
        Next
        Return False
    End Function

    Private Sub DataGridView1_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DataGridView1.DragOver

    End Sub

    ''' <summary>
    ''' Sets only the cursor effect: Copy if at least one dropped path has an extension accepted for
    ''' the current media type, otherwise None. Checking stops at the first match; DragDrop filters
    ''' the paths again.
    ''' </summary>
    Private Sub DataGridView1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DataGridView1.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim rfiles As String() = e.Data.GetData(DataFormats.FileDrop)

            Dim bOK As Boolean = False

            For Each rfile As String In rfiles
                Dim fi As IO.FileInfo = New System.IO.FileInfo(rfile)

                If mMediaType = PanelMediaTypes.VideosOnly Then
                    If IsValidVideoExt(fi.Extension) Then
                        bOK = True
                    End If
                ElseIf mMediaType = PanelMediaTypes.ImagesOnly Then
                    If IsValidImageExt(fi.Extension) Then
                        bOK = True
                    End If
                ElseIf mMediaType = PanelMediaTypes.MusicOnly Then
                    ' Music drops accept only .mp3, a narrower set than the music dialog filter.
                    If fi.Extension.ToLower = ".mp3" Then
                        bOK = True
                    End If
                End If
                If bOK Then Exit For
            Next

            If bOK Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.None
            End If
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub

    ''' <summary>
    ''' Keeps only the dropped paths accepted for the media type, in drop order, and passes them to
    ''' the same DoAdd method the dialog uses. For a.mp4, b.txt and c.avi on a video panel, the
    ''' batch is a.mp4 and c.avi. If nothing matches, an empty batch runs and leaves the table and
    ''' folder setting unchanged.
    ''' </summary>
    Private Sub DataGridView1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DataGridView1.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim rfiles As String() = e.Data.GetData(DataFormats.FileDrop)

            Dim files As List(Of String) = New List(Of String)

            For Each rfile As String In rfiles
                Dim fi As IO.FileInfo = New System.IO.FileInfo(rfile)

                If mMediaType = PanelMediaTypes.VideosOnly Then
                    If IsValidVideoExt(fi.Extension) Then
                        ' FullName gives an absolute path for the row's path column and for
                        ' DoAdd's folder memory.
                        files.Add(fi.FullName)
                    End If
                ElseIf mMediaType = PanelMediaTypes.ImagesOnly Then
                    If IsValidImageExt(fi.Extension) Then
                        files.Add(fi.FullName)
                    End If
                ElseIf mMediaType = PanelMediaTypes.MusicOnly Then
                    If fi.Extension.ToLower = ".mp3" Then
                        files.Add(fi.FullName)
                    End If
                End If
            Next

            If mMediaType = PanelMediaTypes.VideosOnly Then
                DoAddVideoFiles(files.ToArray)
            ElseIf mMediaType = PanelMediaTypes.ImagesOnly Then
                DoAddImages(files.ToArray)
            ElseIf mMediaType = PanelMediaTypes.MusicOnly Then
                DoAddMusicFiles(files.ToArray)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns False and shows one message when any file name, excluding its folder, contains
    ''' &amp;, ', ; or a comma. Offending full paths are listed until the tenth is found. Then "..."
    ''' is appended and scanning stops, so 12 bad names show 10 paths plus "...". An empty array
    ''' yields True.
    ''' </summary>
    Private Function ValidFileNameCheck(ByVal files() As String) As Boolean
        Dim _invalidFileNames As String = ""
        Dim cnt As Integer = 0
        For Each f As String In files
            Dim fn As String = IO.Path.GetFileName(f)
            If fn.IndexOfAny({"&"c, "'"c, ";"c, ","c}) >= 0 Then
                cnt += 1
                _invalidFileNames &= $"{f}{vbCrLf}"
                If cnt >= 10 Then
                    _invalidFileNames &= "..." & vbCrLf
                    Exit For
                End If
            End If
        Next

        ' Any non-zero length converts to True, meaning at least one bad name was found.
        If _invalidFileNames.Length Then
            Dim msg As String = ""
            msg = "One or more file names have unsupported characters, please rename." & vbCrLf
            msg &= "Ampersand(&), comma(,), semicolon(;) and apostrophe(') are not allowed." & vbCrLf & vbCrLf
            msg &= _invalidFileNames
            CodeProject.Dialog.MsgBox.Show(Main, msg)
            ' The result is set through the function name, so there is no early Return and the End
            ' Function returns it.
            ValidFileNameCheck = False
        Else
            ValidFileNameCheck = True
        End If

    End Function
End Class
