' Publishes a chosen kiosk project and its media into a folder the user picks, such as a removable
' drive. On load the combo box is filled with names built from the project table. The publish
' button warns when the destination already holds files, looks up the project row and starts a
' worker thread. The worker publishes the layout, writes playlist files and copies music, image
' and video files into subfolders, sending progress and the final error list back to the UI thread
' through Invoke. While the worker runs, the controls are disabled and the form refuses to close,
' and Cancel sets a shared flag that the worker checks between copies.
Imports System.IO
Imports System.Threading

Public Class DialogProjectPublish
    Private Const PL_DIR As String = "Playlist"
    Private Const HTML_DIR As String = "Html"
    Private Const VIDEO_DIR As String = "Video"
    Private Const PICTURE_DIR As String = "Image"
    Private Const MUSIC_DIR As String = "Music"
    Private Const MP7XX_CONFIG_DIR As String = "Config"

    ''' <summary>
    ''' False while a publish runs. FormClosing and the Cancel button read it to keep the dialog
    ''' open until the worker reports back.
    ''' </summary>
    Private mbAllowClose As Boolean = True
    ''' <summary>
    ''' Cancel flag shared with the worker thread and written through Interlocked. Zero means not
    ''' canceled and any other value means canceled.
    ''' </summary>
    Private m_bCancel As Integer = 0

    ''' <summary>
    ''' First-column key of the project to preselect. RunDialog sets it before the form loads.
    ''' </summary>
    Private initialProjectName As String = ""

    ''' <summary>
    ''' Folder that CopyFilesComplete deletes after a publish, but only when this is non-empty.
    ''' </summary>
    Private savedRandomDir As String = ""

    ' parms passed to thread 
    Private Class ThreadParms
        Public DestDir As String = ""
        Public projectName As String = ""
        Public projectFile As String = ""
        ''' <summary>
        ''' Evaluated when the object is created, which DoPublish does on the UI thread, so the
        ''' worker uses the data manager current at that moment.
        ''' </summary>
        Public dataManager As DataManagerQS = Main.DataManager

    End Class

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Always raises the cancel flag. The dialog closes only when no publish is running; otherwise
    ''' it stays open and the worker stops at its next check.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Cancel()

        If mbAllowClose Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' The match is recorded by value before sorting, so sorting does not lose it. If no row
    ''' matches, the requested name itself is kept, and only an empty requested name falls back to
    ''' the first item.
    ''' </summary>
    Private Sub FillComboBoxes()

        Dim dm As DataManagerQS = Main.DataManager

        Dim initialProjectNameRequested As String = initialProjectName
        Dim initialProjectNameFound As String = initialProjectNameRequested

        Dim friendlyNameList As New List(Of String)
        Dim initialProjectNameIsValid As Boolean = False

        initialProjectNameIsValid = False

        cboxProjects.Items.Clear()
        friendlyNameList.Clear()
        For Each row As DataRow In dm.DataTableKioskProjectInfo.Table.Rows
            Dim friendlyName As String = MakeFriendlyLayoutName(dm.DataTableKioskProjectInfo, row)

            ' fill friendlyNameList
            friendlyNameList.Add(friendlyName)

            ' Only the first matching row is used.
            If Not initialProjectNameIsValid AndAlso initialProjectName = row(0) Then
                initialProjectNameFound = friendlyName
                initialProjectNameIsValid = True
            End If
        Next
        friendlyNameList.Sort()
        cboxProjects.Items.AddRange(friendlyNameList.ToArray())

        ' A non-zero length counts as True here.
        If initialProjectNameFound.Length Then
            cboxProjects.SelectedItem = initialProjectNameFound
        ElseIf cboxProjects.Items.Count > 0 Then
            cboxProjects.SelectedIndex = 0
        End If

    End Sub

    '' Make a "friendly name" for the project, if the template name is "Project1" and the
    '' layout name is "SimpleSign", return "SimpleSign - Project1".

    Private Function MakeFriendlyLayoutName(ByVal dtp As DTKioskProjectInfo, ByVal templateRow As DataRow) As String

        ' Column 0 is the project key that GetPLNameFromFriendlyName later recovers. Column 1 is
        ' appended only when non-empty, so such a row shows just its key.
        Dim layoutName As String = CStr(dtp.GetData(templateRow, 0, "?"))
        Dim templateName As String = CStr(dtp.GetData(templateRow, 1, "?"))

        If templateName.Length > 0 Then
            layoutName += " - " + templateName
        End If

        Return layoutName

    End Function

    ''' <summary>
    ''' The chosen folder is saved as the new default once DoPublish returns. That happens as soon
    ''' as the worker starts, or after a failed lookup, so it is saved whether or not the copy later
    ''' succeeds.
    ''' </summary>
    Private Sub btnPublish_Click(sender As Object, e As EventArgs) Handles btnPublish.Click

#Region "findDestDir"
        Dim folderDlg As System.Windows.Forms.FolderBrowserDialog = _
             New System.Windows.Forms.FolderBrowserDialog
        folderDlg.ShowNewFolderButton = True
        folderDlg.Description = "Select a Folder, SD Card , or USB Flash Drive where the prohject files and assoicated media files are to be copied."
        folderDlg.SelectedPath = LastFolderSupport.GetLastFolder(My.Settings.LastFolder_ProjectPublish)

        ' Cancelling the folder dialog leaves the saved default unchanged.
        If folderDlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If

        Dim topDir = New System.IO.DirectoryInfo(folderDlg.SelectedPath)
        Dim subFiles As FileInfo() = Nothing
        Try
            ' Subfolders that cannot be read are skipped. Only files are
            ' counted, so a destination holding nothing but empty folders gives no warning.
            Dim foundFiles As New List(Of FileInfo)
            AddAccessibleFiles(topDir, foundFiles)
            subFiles = foundFiles.ToArray()
        Catch ex As Exception
            ' Reached for errors other than access denial, which AddAccessibleFiles absorbs, for
            ' example a folder that does not exist.
            JWMsgBox.ShowMsgBox(Me, String.Format("Error! {0}", ex.Message))
            Exit Sub
        End Try

        If subFiles.Length Then
            If CodeProject.Dialog.MsgBox.Show(Me, "Warning! Destination contains files. Some files may be overwritten.", "", MessageBoxButtons.OKCancel) = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
        End If

        DoPublish(folderDlg.SelectedPath)

        If My.Settings.LastFolder_ProjectPublish <> folderDlg.SelectedPath Then
            My.Settings.LastFolder_ProjectPublish = folderDlg.SelectedPath
            My.Settings.Save()
        End If
#End Region

    End Sub

    ''' <summary>
    ''' Walks the tree depth first, adding each folder's files before descending. An access failure
    ''' ends only that folder's walk: files already added from it stay, and none of its subfolders
    ''' are visited.
    ''' </summary>
    Private Sub AddAccessibleFiles(dir As DirectoryInfo, files As List(Of FileInfo))
        Try
            files.AddRange(dir.GetFiles("*.*"))
            For Each subDir As DirectoryInfo In dir.GetDirectories()
                AddAccessibleFiles(subDir, files)
            Next
        Catch ex As UnauthorizedAccessException
        End Try
    End Sub

    ''' <summary>
    ''' Both early exits happen before EnableItems(False), so the dialog stays usable after an error
    ''' message. Rows.Find matches on the table's primary key.
    ''' </summary>
    Private Sub DoPublish(topDir As String)

        Dim projectName As String = GetPLNameFromFriendlyName(cboxProjects.Text)
        Dim dtpl = Main.DataManager.DataTableKioskProjectInfo
        Dim row As DataRow = dtpl.Table.Rows.Find(projectName)

        If IsNothing(row) Then
            JWMsgBox.ShowMsgBox(Main, "Project not found!")
            Exit Sub
        End If

        Dim projectFile As String = CStr(dtpl.GetData(row, 2, ""))
        If projectFile = String.Empty Then
            JWMsgBox.ShowMsgBox(Main, "Project file not found!")
            Exit Sub
        End If

        ' The worker reports 10 after its preparation steps, then scales copies from 10 up to 100.
        ProgressBar1.Value = 0
        ProgressBar1.Maximum = 100

        EnableItems(False)

        Dim parms As New ThreadParms()
        parms.projectName = projectName
        parms.projectFile = projectFile
        parms.DestDir = topDir

        ' Cleared before each run, so a Cancel pressed while idle does not stop this publish.
        m_bCancel = 0

        Dim myThread As System.Threading.Thread = _
                    New System.Threading.Thread(AddressOf CopyFilesThread)
        ' The worker runs in a single-threaded apartment.
        myThread.SetApartmentState(Threading.ApartmentState.STA)
        myThread.Start(parms)

    End Sub


    ''' <summary>
    ''' Returns the text before the first " - ". For "SimpleSign - Project1" the separator is at
    ''' index 10, giving "SimpleSign". Text with no separator, or with one at index 0, is returned
    ''' unchanged.
    ''' </summary>
    Private Function GetPLNameFromFriendlyName(ByVal FriendlyName As String) As String

        ' in friendly name: projectfile - layoutname 
        Dim projectNameLen = FriendlyName.IndexOf(" - ")
        Dim projectName = FriendlyName
        If projectNameLen > 0 Then
            projectName = FriendlyName.Remove(projectNameLen)
        End If

        Return projectName
    End Function


    Private Sub EnableLayouts(ByVal enable As Boolean)

        cboxProjects.Enabled = enable
        lblTemplate.Enabled = enable
    End Sub

#Region "Copy files"

    Private Delegate Sub UpdateProgressDelgate(ByVal percent As Integer)
    ''' <summary>
    ''' Callable from any thread. On the worker it re-enters itself on the UI thread through Invoke,
    ''' which blocks the worker until the bar is set. Values must stay within the 0 to 100 range set
    ''' in DoPublish.
    ''' </summary>
    Sub UpdateProgress(percent As Integer)

        If Me.InvokeRequired Then
            Me.Invoke(New UpdateProgressDelgate(AddressOf UpdateProgress), percent)
        Else
            ProgressBar1.Value = percent
        End If
    End Sub

    Private Delegate Sub CopyFilesCompleteDelegate(ByVal errList As List(Of String))
    ''' <summary>
    ''' Runs on the UI thread, marshalled like UpdateProgress. It reopens the dialog for input and
    ''' closing, then shows every collected error, one per line. Any non-empty list counts as
    ''' failure, including one holding only the cancel note.
    ''' </summary>
    Sub CopyFilesComplete(ByVal errList As List(Of String))
        If Me.InvokeRequired Then
            Me.Invoke(New CopyFilesCompleteDelegate(AddressOf CopyFilesComplete), errList)
        Else
            EnableItems(True)

            ' write error if one or more
            If errList.Count Then
                Dim msg As String = ""
                For Each s In errList
                    msg += s + vbCrLf
                Next
                JWMsgBox.ShowMsgBox(Me, "Publish failed :" + vbCrLf + msg)
            Else
                JWMsgBox.ShowMsgBox(Me, "Publish successful!")
            End If

            ' delete existing project dir
            If savedRandomDir <> String.Empty Then
                Util.DeleteDirAndSubDirs(savedRandomDir)
            End If


        End If

    End Sub


    ''''''''''''''''''''''''''''''''
    ' copy files worker thread   '
    ''''''''''''''''''''''''''''''''

    Private Sub CopyFilesThread(args As ThreadParms)

        ' init output vars
        Dim errList As New List(Of String)

        ' publish project
        Dim options As New LayoutDesigner.LayoutCanvasConversion.PublishOptionsProject
        ' Each early exit and the normal end call CopyFilesComplete, which is what re-enables the
        ' dialog. A failed publish, media processing or playlist step ends the run at once, while
        ' folder and per-file errors are only recorded.
        options.LayoutName = args.projectName
        options.HtmlTitle = args.projectName
        options.PlaylistName = "" ' unused
        options.PublishFolder = args.DestDir ' local copy 
        options.PublishType = "MP80" ' non-empty disables TimeAndWeather tags
        Dim mpInfo As New LayoutDesigner.LayoutCanvasConversion.PublishResults
        Dim path As String = ""
        ' path is used here only in the failure message.
        If Not LayoutDesigner.LayoutCanvasConversion.PublishProject(args.projectFile, options, mpInfo, path) Then
            errList.Add(String.Format("Failed to publish  project for loading: {0}", path))
            CopyFilesComplete(errList)
            Exit Sub
        End If
        Dim folderErr As String = ""
        PublishUtil.MakePublishFolders(args.DestDir, folderErr)
        ' The run goes on after a folder error, so the final message reports failure even if every
        ' copy succeeds.
        If folderErr.Length Then errList.Add("Failed to create folders: " & folderErr)

        ' No check happens during the publish call above, so a cancel pressed then takes effect
        ' here.
        If IsCanceled() Then
            errList.Add("Operation canceled")
            CopyFilesComplete(errList)
            Exit Sub
        End If

        ' init data info lists
        Dim HtmlList As New List(Of String)
        Dim videoList As New List(Of String)
        Dim pictureList As New List(Of String)
        Dim musicList As New List(Of String)
        Dim playlist As New List(Of String)

        ' process the list returned buy publish call
        If Not PublishUtil.ProcessMediaItemList(args.dataManager, mpInfo.MediaItems, videoList, pictureList, musicList, playlist, errList) Then
            CopyFilesComplete(errList)
            Exit Sub
        End If

        ' make NOWPLaying.tnet
        Dim plPath = IO.Path.Combine(args.DestDir, PL_DIR)

        ' create playlist files 
        If Not PublishUtil.CreateTNETPlaylistFiles(args.dataManager, playlist, plPath, errList) Then
            CopyFilesComplete(errList)
            Exit Sub
        End If

        ' Preparation takes up the first tenth of the bar.
        UpdateProgress(10)

#Region "copy media files"
        ' copy music files
        Dim totalFiles As Integer = musicList.Count + pictureList.Count + videoList.Count
        Dim filecount As Integer = 0

        For Each srcPath As String In musicList

            ' error if file not here to start with
            If Not New IO.FileInfo(srcPath).Exists Then
                errList.Add($"File not found, {srcPath}")
                Continue For
            End If

            Dim toPath = String.Format("{0}\{1}\{2}", args.DestDir, MUSIC_DIR, IO.Path.GetFileName(srcPath))
            Try
                ' Files with the same name from different source folders overwrite each other,
                ' and the last one wins.
                IO.File.Copy(srcPath, toPath, True)
            Catch ex As Exception
                errList.Add($"Failed to copy, {srcPath} to {toPath}")
                Continue For
            End Try

            filecount += 1
            ' The result is a Double that is rounded when passed as Integer, so 1 of 7 files gives
            ' 23. This scale continues from 10 up to 100. Missing or failed files are not counted,
            ' so the bar can stop short of 100 before the final update.
            UpdateProgress(10 + filecount * 90 / totalFiles)
            ' Cancel is checked only after a successful copy, so a run of missing or failing files
            ' is not interrupted.
            If IsCanceled() Then
                errList.Add("Operation canceled")
                CopyFilesComplete(errList)
                Exit Sub
            End If

        Next

        ' copy image files
        For Each srcPath As String In pictureList

            ' error if file not here to start with
            If Not New IO.FileInfo(srcPath).Exists Then
                errList.Add($"File not found, {srcPath}")
                Continue For
            End If

            Dim toPath = String.Format("{0}\{1}\{2}", args.DestDir, PICTURE_DIR, IO.Path.GetFileName(srcPath))
            Try
                IO.File.Copy(srcPath, toPath, True)
            Catch ex As Exception
                errList.Add($"Failed to copy, {srcPath} to {toPath}")
                Continue For
            End Try

            filecount += 1
            ' The count carries across all three lists. With 4 files in all, the second copied
            ' gives 10 + 2 * 90 / 4 = 55.
            UpdateProgress(10 + filecount * 90 / totalFiles)
            If IsCanceled() Then
                errList.Add("Operation canceled")
                CopyFilesComplete(errList)
                Exit Sub
            End If

        Next

        ' copy video files
        For Each srcPath As String In videoList

            ' error if file not here to start with
            If Not New IO.FileInfo(srcPath).Exists Then
                errList.Add($"File not found, {srcPath}")
                Continue For
            End If

            Dim toPath = String.Format("{0}\{1}\{2}", args.DestDir, VIDEO_DIR, IO.Path.GetFileName(srcPath))
            Try
                IO.File.Copy(srcPath, toPath, True)
            Catch ex As Exception
                errList.Add($"Failed to copy, {srcPath} to {toPath}")
                Continue For
            End Try

            filecount += 1
            UpdateProgress(10 + filecount * 90 / totalFiles)
            If IsCanceled() Then
                errList.Add("Operation canceled")
                CopyFilesComplete(errList)
                Exit Sub
            End If

        Next
#End Region

        ' Sets the bar to 100 even when files were skipped.
        UpdateProgress(100)
        CopyFilesComplete(errList)

    End Sub


    ''' <summary>
    ''' Disabling the controls also clears mbAllowClose, so locking input and blocking the close
    ''' always go together.
    ''' </summary>
    Private Sub EnableItems(ByVal enable As Boolean)

        cboxProjects.Enabled = enable
        lblTemplate.Enabled = enable
        tbHelp.Enabled = enable
        EnableLayouts(enable)

        btnPublish.Enabled = enable

        mbAllowClose = enable
    End Sub

    Private Sub DialogPublish_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Blocks every close while a publish runs, including the window's own close button.
        If Not mbAllowClose Then e.Cancel = True

    End Sub

    Sub Cancel()
        ' True is stored as -1 in the Integer field.
        Interlocked.Exchange(m_bCancel, True)
    End Sub

    Function IsCanceled() As Boolean
        ' The Integer field is widened into a Long copy for this ByRef call. A non-zero result
        ' converts to True.
        If Interlocked.Read(m_bCancel) Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

    Private Sub btnHelp_Click(sender As Object, e As EventArgs)
    End Sub

    Public Overloads Shared Function RunDialog(projectName As String) As System.Windows.Forms.DialogResult

        Dim dlg As New DialogProjectPublish()
        ' Set before ShowDialog so the Load handler's FillComboBoxes can preselect it.
        dlg.initialProjectName = projectName
        Return dlg.ShowDialog()

    End Function

    Private Sub DialogProjectPublish_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        FillComboBoxes()

        ProgressBar1.Value = 0


    End Sub

    Private Sub btnPickLayout_Click(sender As Object, e As EventArgs) Handles btnPickLayout.Click
        Dim projectName As String = ""
        ' The picker receives the current friendly name. If it is not confirmed, or no item's key
        ' matches the returned name, the selection stays as it was.
        If DialogPickLayout.ShowKioskProjectPicker(cboxProjects.SelectedItem, projectName) = Windows.Forms.DialogResult.OK Then
            For i As Integer = 0 To cboxProjects.Items.Count - 1
                If GetPLNameFromFriendlyName(cboxProjects.Items(i)) = projectName Then
                    cboxProjects.SelectedIndex = i
                    Exit For
                End If
            Next

        End If
    End Sub
End Class
