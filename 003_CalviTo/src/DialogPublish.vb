' Lets the user pick a saved playlist and a layout, then copies the media files they reference,
' along with generated playlist and startup files, into a chosen folder or removable drive.
' RunDialog shows one shared instance, Load fills both combo boxes, and the copy button checks the
' destination before DoCopy resolves the two selections against the data manager's tables. DoCopy
' passes the results in a ThreadParms to a background thread running CopyFilesThread, which
' creates subfolders, builds a map from source to destination paths and copies the files. That
' thread reports back only through UpdateProgress and CopyFilesComplete, which marshal onto the UI
' thread, and it polls a shared cancel flag that Cancel sets. While a copy runs, the controls are
' disabled and mbAllowClose stops the form from closing.
Imports System.IO

Public Class DialogPublish

    ''' <summary>
    ''' True while no copy is running. EnableItems sets it, FormClosing checks it to refuse closing,
    ''' and the Cancel button checks it to decide whether to close or only flag a cancel.
    ''' </summary>
    Private mbAllowClose As Boolean = True
    ''' <summary>
    ''' Held as an Integer so the Interlocked calls in Cancel and IsCanceled can update and read it
    ''' atomically across the UI thread and the copy thread. Any nonzero value means canceled.
    ''' </summary>
    Private m_bCancel As Integer = 0
    Private initialTemplatename As String = ""
    Private initialPlaylistName As String = ""
    ''' <summary>
    ''' The single shared instance that RunDialog reuses, so control state stays with this one form
    ''' between calls.
    ''' </summary>
    Private Shared DLG As New DialogPublish

    ''' <summary>
    ''' Carries everything the copy thread needs through Thread.Start, which accepts only one
    ''' argument object.
    ''' </summary>
    Private Class ThreadParms
        Public plo As PlayListObj
        Public DestDir As String = ""
        Public layoutName As String = ""
        Public ldfile As String = ""
        Public enableTemplate As Boolean
        Public dataManager As DataManagerQS

        Public Sub New()
            ' Captured in the constructor, which DoCopy runs on the UI thread, so the worker
            ' receives the data manager reference without reading Main itself.
            dataManager = Main.DataManager
        End Sub
    End Class

    ''' <summary>
    ''' Used by Invoke to re-enter these methods on the UI thread when they are called from the copy
    ''' thread.
    ''' </summary>
    Private Delegate Sub UpdateProgressDelgate(ByVal percent As Integer)
    Private Delegate Sub CopyFilesCompleteDelegate(ByVal errList As List(Of String))

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Raises the cancel flag first. During a copy mbAllowClose is False, so the click only
        ' asks the worker to stop at its next check, and the dialog stays open until
        ' CopyFilesComplete re-enables it.
        Cancel()
        If mbAllowClose Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Fills both combo boxes from the data manager's tables and preselects the entries whose key
    ''' in column 0 matches the names given to RunDialog. When no row matches, the first entry
    ''' (none, or fullscreen) is selected.
    ''' </summary>
    Private Sub FillComboBoxes()

        Dim dm As DataManagerQS = Main.DataManager

        'Playlists
        Dim initialFound As Boolean = False
        Me.cboxPlaylist.Items.Clear()
        Dim itemList As New List(Of String)
        Dim initialItem As String = ""

        For Each drow As System.Data.DataRow In dm.DataTablePlaylistInfo.Table.Rows
            Dim str As String = MakeFriendlyPLName(dm.DataTablePlaylistInfo, drow)
            itemList.Add(str)
            If Not initialFound Then
                ' Only the first matching row sets the initial item, and the friendly string is
                ' kept so it can be found again after sorting.
                If initialPlaylistName = drow.Item(0) Then
                    initialItem = str
                    initialFound = True
                End If
            End If
        Next

        ' The placeholder is inserted after sorting so it always stays at index 0.
        itemList.Sort()
        itemList.Insert(0, "<none>")
        Me.cboxPlaylist.Items.AddRange(itemList.ToArray)
        ' Length is used as a Boolean, so any nonzero length counts as true.
        If initialItem.Length Then
            Me.cboxPlaylist.SelectedItem = initialItem
        Else
            cboxPlaylist.SelectedIndex = 0
        End If

        'Layouts
        initialFound = False
        Me.cboxTemplate.Items.Clear()
        itemList.Clear()
        initialItem = ""

        For Each drow As System.Data.DataRow In dm.DataTableTemplateInfo.Table.Rows
            Dim str As String = MakeFriendlyLayoutName(dm.DataTableTemplateInfo, drow)
            itemList.Add(str)
            If Not initialFound Then
                If initialTemplatename = drow.Item(0) Then
                    initialItem = str
                    initialFound = True
                End If
            End If
        Next

        itemList.Sort()
        ' This entry has no matching template row, so DoCopy's lookup finds nothing and publishing
        ' runs without a layout.
        itemList.Insert(0, "Fullscreen (no layout)")
        Me.cboxTemplate.Items.AddRange(itemList.ToArray)
        If initialItem.Length Then
            Me.cboxTemplate.SelectedItem = initialItem
        Else
            cboxTemplate.SelectedIndex = 0
        End If


    End Sub

    Private Sub DialogPublish_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        FillComboBoxes()
        ProgressBar1.Value = 0
    End Sub

    ''' <summary>
    ''' Builds the displayed text as the name, followed by " - " and the description when the
    ''' description is not empty. GetPLNameFromFriendlyName reverses this by cutting at the first "
    ''' - ".
    ''' </summary>
    Private Function MakeFriendlyPLName(ByVal dtp As DTPlaylistInfo, ByVal plinfoRow As System.Data.DataRow) As String

        Dim str As String = dtp.GetData(plinfoRow, 0, "?") 'name
        Dim subtitle As String = dtp.GetData(plinfoRow, 1, "?") 'desription
        If subtitle.Length > 0 Then
            str = str + " - " & subtitle
        End If
        Return str
    End Function

    Private Function MakeFriendlyLayoutName(ByVal dtp As DTTemplateInfo, ByVal templateRow As System.Data.DataRow) As String

        Dim str As String = dtp.GetData(templateRow, 0, "?") 'name
        Dim subtitle As String = dtp.GetData(templateRow, 1, "?") 'desription
        If subtitle.Length > 0 Then
            str = str + " - " & subtitle
        End If
        Return str
    End Function

    Private Sub btnCopyToFlashDrive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyToFlashDrive.Click

        Dim folderDlg As New FolderBrowserDialog()
        folderDlg.ShowNewFolderButton = True
        folderDlg.Description = "Select a Folder, SD Card , or USB Flash Drive where video and layout files are to be copied."
        folderDlg.SelectedPath = LastFolderSupport.GetLastFolder(My.Settings.LastFolder_Publish)
        If folderDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

            Dim dInfo As New System.IO.DirectoryInfo(folderDlg.SelectedPath)
            Dim FilesInDir As System.IO.FileInfo() = Nothing
            ' Any other error while listing aborts the publish before anything is written.
            Try
                ' Scans the whole destination tree only to decide whether to warn. A folder that
                ' can't be read, such as a drive root's system folder, leaves FilesInDir Nothing and
                ' the warning is shown. Any other error while listing aborts the publish before
                ' anything is written.
                FilesInDir = dInfo.GetFiles("*.*", IO.SearchOption.AllDirectories)
            Catch ex As UnauthorizedAccessException
            Catch ex As Exception
                JWMsgBox.ShowMsgBox(Me, String.Format("Error! {0}", ex.Message))
                Exit Sub
            End Try

            'Warn on files
            If IsNothing(FilesInDir) OrElse FilesInDir.Length Then
                If CodeProject.Dialog.MsgBox.Show(Me, "Warning! Destination contains files. Some files may be overwritten.", "", MessageBoxButtons.OKCancel) = System.Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If
            End If

            ' DoCopy only starts the background copy and returns, so the folder is saved as the
            ' last used one before the copy finishes, whether it succeeds or not.
            DoCopy(folderDlg.SelectedPath)

            'Save path
            If Not My.Settings.LastFolder_Publish = folderDlg.SelectedPath Then
                My.Settings.LastFolder_Publish = folderDlg.SelectedPath
                My.Settings.Save()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Converts the combo selections into a PlayListObj and layout data on the UI thread, disables
    ''' the controls, and starts the copy thread. Choosing none leaves plo as a new, empty
    ''' PlayListObj.
    ''' </summary>
    Private Sub DoCopy(ByVal DestDir As String)

        Dim plSelected As String = GetPLNameFromFriendlyName(cboxPlaylist.Text)
        Dim templateSelected As String = GetPLNameFromFriendlyName(cboxTemplate.Text)

        'Get Playlist
        'Get playlist data
        Dim dtp As DTPlaylistInfo = Main.DataManager.DataTablePlaylistInfo
        ' Rows.Find searches the table's primary key, so the text before " - " must equal the row
        ' key. The none entry matches no row, and drow is then Nothing.
        Dim drow As System.Data.DataRow = dtp.Table.Rows.Find(plSelected)
        'if 'None' is selected then there is no PlayList
        Dim plo As New PlayListObj
        If Not IsNothing(drow) Then
            ' Column 2 holds the serialized playlist. When it is empty, plo stays the empty object
            ' created above.
            Dim plxml As String = dtp.GetData(drow, 2, "")
            If plxml.Length Then

                'Update any items that have been changed
                Dim dtm As DTMedia = Main.DataManager.DataTableMedia
                Dim dti As DTImages = Main.DataManager.DataTableImages
                Dim dttc As DTChannelInfo = Main.DataManager.DataTableChannelInfo
                Dim dtmusic As DTMusic = Main.DataManager.DataTableMusic

                ' Each entry is replaced with a new item whose file name comes from column 1 of
                ' the matching row, found by the original name. When no row is found, the original
                ' name is kept, so an entry that is not in the tables is still copied from its
                ' stored path.
                plo = PlayListObj.DeSerialize(plxml)
                For ndx As Integer = 0 To plo.PlayList.Count - 1
                    Dim plItem As PlaylistItem = plo.PlayList.Item(ndx)
                    Select Case (plItem.Type)
                        Case PlaylistItem.PlaylistItemType.pliImage
                            Dim origName As String = plItem.FileName
                            Dim drowImage As System.Data.DataRow = dti.Table.Rows.Find(origName)
                            Dim plItem2 As New PlaylistItem
                            plItem2.Type = PlaylistItem.PlaylistItemType.pliImage
                            plItem2.Duration = plItem.Duration
                            If Not IsNothing(drowImage) Then
                                plItem2.FileName = dtm.GetData(drowImage, 1, origName)
                                plo.PlayList.Item(ndx) = plItem2
                            Else
                                plItem2.FileName = origName
                                plo.PlayList.Item(ndx) = plItem2
                            End If

                        Case PlaylistItem.PlaylistItemType.pliVideo
                            Dim origName As String = plItem.FileName
                            Dim drowMedia As System.Data.DataRow = dtm.Table.Rows.Find(origName)
                            Dim plItem2 As New PlaylistItem
                            If Not IsNothing(drowMedia) Then
                                plItem2.FileName = dtm.GetData(drowMedia, 1, origName)
                                plo.PlayList.Item(ndx) = plItem2
                            Else
                                plItem2.FileName = origName
                                plo.PlayList.Item(ndx) = plItem2
                            End If

                        Case PlaylistItem.PlaylistItemType.pliMusic
                            Dim origName As String = plItem.FileName
                            Dim drowMusic As System.Data.DataRow = dtmusic.Table.Rows.Find(origName)
                            Dim plItem2 As New PlaylistItem
                            plItem2.Type = PlaylistItem.PlaylistItemType.pliMusic
                            If Not IsNothing(drowMusic) Then
                                plItem2.FileName = dtm.GetData(drowMusic, 1, origName)
                                plo.PlayList.Item(ndx) = plItem2
                            Else
                                plItem2.FileName = origName
                                plo.PlayList.Item(ndx) = plItem2
                            End If

                        Case PlaylistItem.PlaylistItemType.pliChannelTuner
                            ' Channel tuner entries are copied whole. CopyFilesThread skips them
                            ' when gathering files and lets them reach only the generated playlist
                            ' text.
                            Dim plItem2 As PlaylistItem = plItem.Copy
                            plo.PlayList.Item(ndx) = plItem2

                    End Select

                Next

            End If
        End If

        'Get template
        Dim enableTemplate As Boolean = False
        Dim dtt As DTTemplateInfo = Main.DataManager.DataTableTemplateInfo
        drow = dtt.Table.Rows.Find(templateSelected)

        Dim ldfileSelected As String = ""
        If IsNothing(drow) = False Then
            ' Column 3 of the template row gives the layout file path that PublishLayout later
            ' reads.
            ldfileSelected = dtt.GetData(drow, 3, "")
            enableTemplate = True
        End If

        ProgressBar1.Value = 0
        ProgressBar1.Maximum = 100
        ' Disabling the controls also sets mbAllowClose to False, so the dialog can't be closed
        ' until CopyFilesComplete runs.
        EnableItems(False)

        Dim tparms As New ThreadParms
        tparms.DestDir = DestDir
        tparms.enableTemplate = enableTemplate
        tparms.layoutName = templateSelected
        tparms.ldfile = ldfileSelected
        tparms.plo = plo

        ' Cleared before each run so that a cancel from an earlier run doesn't stop this one right
        ' away.
        m_bCancel = 0
        Dim ts As New System.Threading.Thread(AddressOf CopyFilesThread)
        ' The thread is set to single-threaded apartment before Start, because the apartment state
        ' can only be set before the thread starts.
        ts.SetApartmentState(Threading.ApartmentState.STA)
        ts.Start(tparms)
    End Sub

    ''' <summary>
    ''' Returns the text before the first " - ", for example "Lobby - Main floor" gives "Lobby". A
    ''' string with no separator, or one that starts with it (index 0), is returned whole.
    ''' </summary>
    Private Function GetPLNameFromFriendlyName(ByVal FriendlyName As String) As String

        'Returns first portion of string split by " - "
        Dim ndx As Integer = FriendlyName.IndexOf(" - ")
        Dim truncatedName As String = FriendlyName
        If ndx > 0 Then
            truncatedName = FriendlyName.Remove(ndx)
        End If
        Return truncatedName
    End Function


    Private Sub EnableLayouts(ByVal enable As Boolean)
        Me.cboxTemplate.Enabled = enable
        Me.lblTemplate.Enabled = enable
    End Sub

    ''' <summary>
    ''' Called from the copy thread. Invoke blocks the worker until the progress bar has been
    ''' updated on the UI thread.
    ''' </summary>
    Public Sub UpdateProgress(ByVal percent As Integer)
        If InvokeRequired Then
            Invoke(New UpdateProgressDelgate(AddressOf UpdateProgress), New Object() {percent})
        Else
            ProgressBar1.Value = percent
        End If
    End Sub

    Private savedRandomDir As String = ""
    ''' <summary>
    ''' Runs exactly once at the end of each copy, on every exit path of CopyFilesThread. It
    ''' restores the controls, and so the ability to close, then reports the collected errors or
    ''' success.
    ''' </summary>
    Public Sub CopyFilesComplete(ByVal errList As List(Of String))
        If InvokeRequired Then
            Invoke(New CopyFilesCompleteDelegate(AddressOf CopyFilesComplete), New Object() {errList})
        Else
            EnableItems(True)
            ' Count is used as a Boolean. Any recorded error, including a cancel message, is
            ' reported as a failed publish, with one error per line.
            If errList.Count Then
                Dim errStr As String = ""
                For Each errstr_iter As String In errList
                    errStr += errstr_iter & vbNewLine
                Next
                JWMsgBox.ShowMsgBox(Me, "Publish failed :" & vbNewLine & errStr)
            Else
                JWMsgBox.ShowMsgBox(Me, "Publish successful!")
            End If

            ' cleanup temp random directory
            If savedRandomDir <> String.Empty Then
                Util.DeleteDirAndSubDirs(savedRandomDir)
            End If

        End If

    End Sub


    ''' <summary>
    ''' Subfolder names created under the chosen destination root. The copy thread builds each
    ''' target path as root\name.
    ''' </summary>
    Private Const PL_DIR As String = "Playlist"
    Private Const HTML_DIR As String = "Html"
    Private Const VIDEO_DIR As String = "Video"
    Private Const PICTURE_DIR As String = "Image"
    Private Const MUSIC_DIR As String = "Music"
    Private Const MP7XX_CONFIG_DIR As String = "Config"

    'Expects dest dir checked
    'Expects path to ldf
    Private Sub CopyFilesThread(ByVal args As ThreadParms)

        Dim errList As New List(Of String)
        Dim errString As String = ""           'grows with failures

        Dim plo As PlayListObj = args.plo
        Dim destDir As String = args.DestDir
        Dim enableTemplate As Boolean = args.enableTemplate
        Dim playlistName As String = ""  'this gets the tnet playlist name

        ' For example, a playlist named "Spring Promo" becomes its web-safe form with ".pl" added.
        ' An empty name leaves playlistName empty.
        If plo.PlayListName.Length Then
            playlistName = String.Format("{0}.pl", LayoutLib.WebsiteUtil.WebSafeName(plo.PlayListName))
        End If

        'Verify destination exists
        Dim rootDir As String = args.DestDir
        If Directory.Exists(rootDir) = False Then
            errList.Add(String.Format("Destination not found: {0}", rootDir))
            CopyFilesComplete(errList)
            Exit Sub
        End If

        'Create subdiretories if they don't exist
        Dim videoDir As String = String.Format("{0}\{1}", rootDir, VIDEO_DIR)
        ' Each subfolder is created only if missing. If creating one fails, the publish stops
        ' before any file is written.
        If Directory.Exists(videoDir) = False Then
            Try
                Directory.CreateDirectory(videoDir)
            Catch ex As Exception
                errList.Add(String.Format("Failed to create folder: {0}", videoDir))
                CopyFilesComplete(errList)
                Exit Sub
            End Try
        End If

        Dim musicDir As String = String.Format("{0}\{1}", rootDir, MUSIC_DIR)
        If Directory.Exists(musicDir) = False Then
            Try
                Directory.CreateDirectory(musicDir)
            Catch ex As Exception
                errList.Add(String.Format("Failed to create folder: {0}", musicDir))
                CopyFilesComplete(errList)
                Exit Sub
            End Try
        End If

        Dim pictureDir As String = String.Format("{0}\{1}", rootDir, PICTURE_DIR)
        If Directory.Exists(pictureDir) = False Then
            Try
                Directory.CreateDirectory(pictureDir)
            Catch ex As Exception
                errList.Add(String.Format("Failed to create folder: {0}", pictureDir))
                CopyFilesComplete(errList)
                Exit Sub
            End Try
        End If

        Dim plDir As String = String.Format("{0}\{1}", rootDir, PL_DIR)
        If Directory.Exists(plDir) = False Then
            Try
                Directory.CreateDirectory(plDir)
            Catch ex As Exception
                errList.Add(String.Format("Failed to create folder: {0}", plDir))
                CopyFilesComplete(errList)
                Exit Sub
            End Try
        End If

        Dim htmlDir As String = String.Format("{0}\{1}", rootDir, HTML_DIR)
        If Directory.Exists(htmlDir) = False Then
            Try
                Directory.CreateDirectory(htmlDir)
            Catch ex As Exception
                errList.Add(String.Format("Failed to create folder: {0}", htmlDir))
                CopyFilesComplete(errList)
                Exit Sub
            End Try
        End If

        Dim mp7xxConfigDir As String = String.Format("{0}\{1}", rootDir, MP7XX_CONFIG_DIR)
        If Directory.Exists(mp7xxConfigDir) = False Then
            Try
                Directory.CreateDirectory(mp7xxConfigDir)
            Catch ex As Exception
                errList.Add(String.Format("Failed to create folder: {0}", mp7xxConfigDir))
                CopyFilesComplete(errList)
                Exit Sub
            End Try
        End If

        'Build dictionary of files to copy, with dest paths
        Dim copyMap As New Dictionary(Of String, String)

        'Dictionary of file to copy, with destination path
        'action -- all items are copied
        For Each plItem In plo.PlayList
            ' Cancel is checked once per playlist entry while the map is built.
            If IsCanceled() Then
                errList.Add("Operation canceled")
                CopyFilesComplete(errList)
                Exit Sub
            End If
            Dim origFileName As String = plItem.FileName
            Dim destPath As String = ""
            If plItem.Type = PlaylistItem.PlaylistItemType.pliImage Then
                destPath = String.Format("{0}\{1}", pictureDir, IO.Path.GetFileName(origFileName))
            ElseIf plItem.Type = PlaylistItem.PlaylistItemType.pliMusic Then
                destPath = String.Format("{0}\{1}", musicDir, IO.Path.GetFileName(origFileName))
            ElseIf plItem.Type = PlaylistItem.PlaylistItemType.pliVideo Then
                destPath = String.Format("{0}\{1}", videoDir, IO.Path.GetFileName(origFileName))
            Else
                ' Entries that are not image, music or video, such as channel tuners, have no file
                ' to copy.
                Continue For
            End If
            If copyMap.ContainsKey(origFileName) = False Then
                copyMap.Add(origFileName, destPath)
            End If
        Next

        ' The playlist file is written before any media is copied. A write failure is recorded,
        ' but publishing goes on.
        If plo.PlayList.Count Then
            'Create playlist
            Dim pltext As String = TNETLoader.MakeTNETPlayList(plo, 0, 0, 100, 100, False, playlistName)
            Dim plFilePath As String = String.Format("{0}\{1}", plDir, playlistName)
            If Not LayoutLib.FileUtils.StringToFile(pltext, plFilePath, errString) Then
                errList.Add("Failed to copy playlist")
            End If
        End If

        If IsCanceled() Then
            errList.Add("Operation canceled")
            CopyFilesComplete(errList)
            Exit Sub
        End If

        'Handle Layout
        If enableTemplate Then

            Dim popt As New LayoutDesigner.LayoutCanvasConversion.PublishOptionsLayout
            popt.LayoutName = args.layoutName
            popt.PlaylistName = playlistName
            ' The layout is published into the root folder. A failure is recorded, but processing
            ' goes on with whatever media items pubres holds.
            popt.PublishFolder = rootDir

            Dim pubres As New LayoutDesigner.LayoutCanvasConversion.PublishResults
            If Not LayoutDesigner.LayoutCanvasConversion.PublishLayout(args.ldfile,
                                         popt,
                                         pubres, errString) Then
                errList.Add(String.Format("Failed to publish layout: {0}", errString))
            End If

            Dim videoFileList As New List(Of String)
            Dim pictureFileList As New List(Of String)
            Dim musicFileList As New List(Of String)
            Dim plFilesList As New List(Of String)
            ' Sorts the layout's media items into video, picture, music and playlist lists. A
            ' failure here ends the publish using the errors it added.
            If Not PublishUtil.ProcessMediaItemList(args.dataManager, pubres.MediaItems,
                              videoFileList,
                              pictureFileList,
                              musicFileList,
                              plFilesList,
                              errList) Then
                CopyFilesComplete(errList)
                Exit Sub
            End If

            ' create playlist files 
            Dim plPath As String = String.Format("{0}\{1}", rootDir, PL_DIR)

            If Not System.IO.Directory.Exists(plPath) Then
                Try
                    System.IO.Directory.CreateDirectory(plPath)
                Catch ex As Exception
                    errList.Add("Error creating playlist folder!")
                    CopyFilesComplete(errList)
                    Exit Sub
                End Try
            End If

            ' Writes playlist files for the playlists that the layout refers to. A failure ends
            ' the publish.
            If Not PublishUtil.CreateTNETPlaylistFiles(args.dataManager, plFilesList, plPath, errList) Then
                CopyFilesComplete(errList)
                Exit Sub
            End If


            'Stage files for copy
            For Each videoFile As String In videoFileList
                If Not copyMap.ContainsKey(videoFile) Then
                    copyMap.Add(videoFile, String.Format("{0}\{1}", videoDir, IO.Path.GetFileName(videoFile)))
                End If
            Next
            For Each pictureFile As String In pictureFileList
                If Not copyMap.ContainsKey(pictureFile) Then
                    copyMap.Add(pictureFile, String.Format("{0}\{1}", pictureDir, IO.Path.GetFileName(pictureFile)))
                End If
            Next
            For Each musicFile As String In musicFileList
                If Not copyMap.ContainsKey(musicFile) Then
                    copyMap.Add(musicFile, String.Format("{0}\{1}", musicDir, IO.Path.GetFileName(musicFile)))
                End If
            Next

        End If 'enableTemplate

        'Copy files
        Dim fcount As Integer = copyMap.Count  'total number of files
        Dim fdone As Integer = 0  'number of files copied 
        For Each origFile In copyMap.Keys

            ' A missing source is recorded and skipped. It does not count toward fdone, so
            ' progress can stay below 90 before the final jump to 100.
            If Not New IO.FileInfo(origFile).Exists Then
                errList.Add(String.Format("File not found, {0}", origFile))
                Continue For
            End If

            Dim destFile As String = copyMap.Item(origFile)
            Try
                ' Existing files at the destination are overwritten, which is what the earlier
                ' warning about the destination refers to.
                File.Copy(origFile, destFile,
                            True)  'overwrite flag
            Catch ex As Exception
                errList.Add(String.Format("Failed to copy, {0} to {1}", origFile, destFile))
                Continue For
            End Try
            fdone += 1
            ' VB's / divides in floating point and the result is rounded to an Integer. For
            ' example, 1 of 7 files gives 12.86, so 13 percent, and 7 of 7 gives 90.
            Dim percent As Integer = (fdone * 90) / fcount
            UpdateProgress(percent)

        Next

        'Create startup.txt for 70x players
        Dim startupText As String = ""
        ' A startup file is written only when there is no layout and the playlist has entries. It
        ' names the playlist file so the player starts it, for example
        ' "StartupItem,Playlist,name.pl" followed by a line break.
        If enableTemplate = False AndAlso plo.PlayList.Count Then
            'Not using a layout file, just point to pl file in Playlist dir
            startupText = String.Format("StartupItem,Playlist,{0}{1}", playlistName, vbCrLf)
        End If
        If startupText.Length Then
            If Not LayoutLib.FileUtils.StringToFile(startupText, String.Format("{0}\{1}", mp7xxConfigDir, "startup.txt"),
                         errString) Then
                errList.Add("Failed to copy startup.txt file")
            End If
        End If

        ' A cancel raised after copying is still reported as canceled, even though the files have
        ' already been written.
        If IsCanceled() Then
            errList.Add("Operation canceled")
            CopyFilesComplete(errList)
            Exit Sub
        End If

        UpdateProgress(100)
        CopyFilesComplete(errList)
    End Sub


    ''' <summary>
    ''' Turns every interactive control on or off together and ties mbAllowClose to the same state,
    ''' so the dialog can't close while they are disabled.
    ''' </summary>
    Private Sub EnableItems(ByVal enable As Boolean)
        Me.cboxPlaylist.Enabled = enable
        Me.lblPlaylist.Enabled = enable
        Me.tbHelp.Enabled = enable
        EnableLayouts(enable)
        Me.btnCopyToFlashDrive.Enabled = enable
        mbAllowClose = enable
    End Sub

    Private Sub DialogPublish_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Blocks every way of closing the form, including the title bar, while a copy is running.
        If Not mbAllowClose Then
            e.Cancel = True
        End If
    End Sub

    Public Sub Cancel()
        ' VB converts True to -1 here. IsCanceled treats any nonzero value as canceled.
        Threading.Interlocked.Exchange(m_bCancel, True)
    End Sub

    Public Function IsCanceled() As Boolean
        ' Comparing with 1 and swapping in 1 never changes the value, so this serves as an atomic
        ' read of the flag. A nonzero result counts as true.
        If (Threading.Interlocked.CompareExchange(m_bCancel, 1, 1)) Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        HelpManager.ShowHelp(System.IO.Path.Combine("publishing", "index.html"))
    End Sub

    ''' <summary>
    ''' Stores the names to preselect on the shared instance before showing it modally, so
    ''' FillComboBoxes can find them when the form loads.
    ''' </summary>
    Public Shared Function RunDialog(ByVal plName As String, ByVal templateName As String) As DialogResult
        DLG.initialPlaylistName = plName
        DLG.initialTemplatename = templateName
        Return DLG.ShowDialog()
    End Function

    Private Sub btnPickLayout_Click(sender As Object, e As EventArgs) Handles btnPickLayout.Click
        Dim selectedLayout As String = ""
        ' The picker returns a bare name. Each item's displayed text is cut at " - " and compared
        ' with it, and the first match is selected. With no match, the selection is left as it
        ' was.
        If DialogPickLayout.ShowLayoutPicker(cboxTemplate.SelectedItem, selectedLayout) = DialogResult.OK Then
            For idx As Integer = 0 To cboxTemplate.Items.Count - 1
                Dim layoutChoice As String = GetPLNameFromFriendlyName(cboxTemplate.Items(idx))
                If layoutChoice = selectedLayout Then
                    cboxTemplate.SelectedIndex = idx
                    Return
                End If
            Next
        End If
    End Sub

    Private Sub btnPickPlaylist_Click(sender As Object, e As EventArgs) Handles btnPickPlaylist.Click
        Dim selectedPlaylist As String = ""
        ' Works the same way as the layout picker, matching the returned playlist name against the
        ' names before " - ".
        If DialogPickLayout.ShowPlaylistPicker(cboxPlaylist.SelectedItem, selectedPlaylist) = DialogResult.OK Then
            For idx As Integer = 0 To cboxPlaylist.Items.Count - 1
                Dim pl As String = GetPLNameFromFriendlyName(cboxPlaylist.Items(idx))
                If pl = selectedPlaylist Then
                    cboxPlaylist.SelectedIndex = idx
                    Return
                End If
            Next
        End If
    End Sub
End Class
