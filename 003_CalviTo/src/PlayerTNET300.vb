' Runs player operations (stop, playlist or layout load, schedule, button configuration and kiosk
' project) by preparing content and handing a command and its argument object to the shared
' loader. Each operation follows the same path: register TLEventHandler with the loader, set up
' the status dialog, publish any needed files into a fixed folder under the system temp path, fill
' the argument object, then pass it to the dialog with SetLoaderRequest and show the dialog
' modally. Loader events come back through TLEventHandler, which writes progress and results into
' that dialog and enables its OK button on completion. Initialize has to run before any load
' method, because every load request copies the stored server file path and port. Every load
' method publishes into the same temp folder, which a helper clears before each publish.
Imports CalviTo.TNETLoader
Imports CodeProject.Dialog


Public Class PlayerTNET300

#Region "members"
    ''' <summary>
    ''' Loader obtained from Main in the constructor; every command, handler registration and cancel
    ''' request in this class goes through this one instance.
    ''' </summary>
    Private Loader As TNETLoader
    ''' <summary>
    ''' Status dialog for the current operation, reassigned at the start of each one; the event and
    ''' cancel handlers act on whichever dialog was assigned last.
    ''' </summary>
    Private DStatus As DialogStatus
    Private DFileManager As DialogFileManager

    Private m_ResultList As List(Of PlayerObj)
    ''' <summary>
    ''' Set by Initialize and copied into the serverFilePath of every load request.
    ''' </summary>
    Private m_FilePath As String
    ''' <summary>
    ''' Kept as a string; the Integer port passed to Initialize is converted on assignment.
    ''' </summary>
    Private m_ServerPort As String

    ''' <summary>
    ''' Used by the event handler to report the last loaded playlist and layout back to the main
    ''' form.
    ''' </summary>
    Private MainForm As Main
    ''' <summary>
    ''' Directory to delete when an operation completes; an empty string means there is nothing to
    ''' delete.
    ''' </summary>
    Private savedRandomDir As String = ""
#End Region


#Region "properties"

    ''' <summary>
    ''' Never returns Nothing. While the backing list is unassigned, each call returns a new empty
    ''' list, so items added to that result are not kept.
    ''' </summary>
    Public ReadOnly Property ResultList As List(Of PlayerObj)
        Get
            If m_ResultList Is Nothing Then
                Return New List(Of PlayerObj)
            End If
            Return m_ResultList
        End Get
    End Property
#End Region


#Region "Methods"

    ''' <summary>
    ''' Binds to the loader exposed by Main and keeps a reference to Main for the event callbacks.
    ''' </summary>
    Sub New()
        Loader = Main.TNETLoader
        MainForm = Main
    End Sub


    ''' <summary>
    ''' Registered as the dialog's cancel handler by every operation. It logs a notice in the dialog
    ''' and passes the cancel request on to the loader.
    ''' </summary>
    Private Sub CancelRequested()
        DStatus.AddMessage("Canceling operation ...", False)

        Loader.Cancel()

    End Sub


    ''' <summary>
    ''' Stores the values only, with no checking. The load methods read them when they build their
    ''' requests.
    ''' </summary>
    Public Sub Initialize(ByVal serverFilePath As String, ByVal serverPort As Integer)
        m_FilePath = serverFilePath
        m_ServerPort = serverPort

    End Sub


    ''' <summary>
    ''' Sends stop_play for the given players through the status dialog. The dialog setup here
    ''' matches the other operations.
    ''' </summary>
    Public Function StopPlayer(ByVal players As List(Of PlayerObj)) As Boolean

        ' The handler is registered before the request is handed over, so events for this stop
        ' operation reach the dialog set up just below.
        Loader.SetTLEventHandler(AddressOf TLEventHandler)
        DStatus = DialogStatus
        DStatus.SetTitle("Stop Player")
        DStatus.SetInitialMessage("")
        DStatus.SetCancelRequestHandler(AddressOf CancelRequested)
        DStatus.EnableOKButton(False)

        Dim mList As New List(Of PlayerObj)


        Dim stopData As New TNETLoader.StatusData
        stopData.players = players
        DStatus.SetLoaderRequest(Loader, TNETLoader.Commands.stop_play, stopData)
        ' ShowDialog is modal, so this call returns only after the user closes the dialog.
        DStatus.ShowDialog()


    End Function

    ''' <summary>
    ''' Opens the file manager for a single player, with a fixed title and an empty third argument.
    ''' </summary>
    Public Sub FileManager(ByVal player As PlayerObj)

        DialogFileManager.ShowFileManager(player, "Player File Manager", "")

    End Sub

#Region "Event Handling"
    ''' <summary>
    ''' Turns loader events into dialog output. Errors and plain messages are appended the same way.
    ''' Progress counters are shown as "... " plus HumanReadableBytes, with Percent in parentheses.
    ''' </summary>
    Private Sub TLEventHandler(eo As TNETLoader.TLEventObj)

        Select Case eo.EventType
            Case TNETLoader.TLEventType.ETError
                DStatus.AddMessage(eo.Message, False)

            Case TNETLoader.TLEventType.ETMessage
                DStatus.AddMessage(eo.Message, False)

            Case TNETLoader.TLEventType.ETProgressCounter
                Dim ed As TNETLoader.ProgressCounterData
                ed = eo.EventTypeData
                DStatus.AddMessage("... " & ed.HumanReadableBytes & " (" & ed.Percent & ")", False)

            ' On completion a blank line comes before the final message, and OK is enabled so the
            ' user can close the modal dialog. A saved temp directory is deleted and the field is
            ' reset, so later completions do not try to delete it again.
            Case TNETLoader.TLEventType.ETOperationComplete
                DStatus.AddMessage(vbCrLf & eo.Message, False)
                DStatus.EnableOKButton(True)

                If savedRandomDir = String.Empty Then
                Else
                    Util.DeleteDirAndSubDirs(savedRandomDir)
                    savedRandomDir = ""
                End If

            ' Lets the main form record which playlist this player last loaded.
            Case TNETLoader.TLEventType.ETPlayListLoaded
                MainForm.UpdateLastLoadedPlayList(eo.Player)


            Case TNETLoader.TLEventType.ETFilesOnPlayer
                Dim ed As TNETLoader.FilesOnPlayerData
                ed = eo.EventTypeData


            Case TNETLoader.TLEventType.ET_smart_get_files
                Dim ed As TNETLoader.ed_smart_get_files
                ed = eo.EventTypeData

                ' Only an out-of-sync result is stored. The player's reported files are saved
                ' under its MAC address, and LoadPlay later reads that state back through IsSync.
                If ed.inSync Then

                Else
                    Dim existList As ExistingListObj
                    existList = New ExistingListObj(ed.filesOnPlayer)
                    PlayerDataObj.Instance().SetExistingListSync(eo.PlayerMACAddress, existList)
                End If


            Case TNETLoader.TLEventType.ET_layout_loaded
                MainForm.UpdateLastLoadedLayout(eo.Player)

            ' Moves the dialog's progress bar to the percentage the loader reports.
            Case TNETLoader.TLEventType.ET_command_progress
                Dim ed As TNETLoader.ed_command_progress
                ed = eo.EventTypeData
                DStatus.SetProgressBar(ed.progressPercent)

            ' The event types from here on are accepted with no action.
            Case TNETLoader.TLEventType.ETResolutionSet

            Case TNETLoader.TLEventType.ET_quick_delete_files

            Case TNETLoader.TLEventType.ET_run_load_progress

            Case TNETLoader.TLEventType.ETIdleStatus

            Case TNETLoader.TLEventType.ET_player_loaded

        End Select

    End Sub
#End Region

    ''' <summary>
    ''' Rebuilds the named playlist with file names resolved through the media tables. When the
    ''' template exists, it also publishes that layout and its playlist files into the temp folder.
    ''' It then stamps each player and sends load_play. Any publish failure shows a message and
    ''' returns before the request is made.
    ''' </summary>
    Public Sub LoadPlay(ByVal players As List(Of PlayerObj), ByVal plname As String, ByVal templateName As String)
        Loader.SetTLEventHandler(AddressOf TLEventHandler)
        DStatus = DialogStatus
        DStatus.SetTitle("Load/Play")
        DStatus.SetInitialMessage("")
        DStatus.SetCancelRequestHandler(AddressOf CancelRequested)
        DStatus.EnableOKButton(False)

        Dim plInfoTable As DTPlaylistInfo
        plInfoTable = Main.DataManager.DataTablePlaylistInfo
        Dim row As DataRow
        ' Rows.Find searches by primary key. An unknown name gives Nothing, and the players then
        ' get the empty PlayListObj created below.
        row = plInfoTable.Table.Rows.Find(plname)

        Dim pl As PlayListObj = New PlayListObj
        Dim pnoVideo As PlayListObj = New PlayListObj


        If Not IsNothing(row) Then

            Dim serializedPL As String
            ' Column 2 holds the serialized playlist; the default "" is used when no data is
            ' present.
            serializedPL = plInfoTable.GetData(row, 2, "")

            ' Length is used as a condition: any non-zero length is True, so an empty string skips
            ' deserialization.
            If serializedPL.Length Then

                Dim dtMedia As DTMedia
                dtMedia = Main.DataManager.DataTableMedia
                Dim dtImages As DTImages
                dtImages = Main.DataManager.DataTableImages
                Dim dtChannels As DTChannelInfo
                dtChannels = Main.DataManager.DataTableChannelInfo
                Dim dtMusic As DTMusic
                dtMusic = Main.DataManager.DataTableMusic


                pl = PlayListObj.DeSerialize(serializedPL)

                ' Each entry is replaced by a new object rather than changed in place. For media
                ' entries the file name is looked up by key; when a row is found, column 1 of that
                ' row becomes the new name, with the old name as the fallback. For example, a
                ' video "a.mp4" whose row exists takes that row's column 1 value; without a row,
                ' it stays "a.mp4".
                For i = 0 To pl.PlayList.Count - 1
                    Dim item As PlaylistItem
                    item = pl.PlayList.Item(i)

                    Select Case item.Type
                        Case PlaylistItem.PlaylistItemType.pliImage
                            Dim fileName As String
                            Dim newFileName As String
                            Dim imageRow As DataRow
                            Dim newItem As PlaylistItem

                            fileName = item.FileName
                            imageRow = dtImages.Table.Rows.Find(fileName)

                            newItem = New PlaylistItem
                            newItem.Type = PlaylistItem.PlaylistItemType.pliImage
                            ' Only image entries carry their duration over; the rebuilt video and
                            ' music entries keep the default of 0. None of the rebuilt media
                            ' entries keeps channelData.
                            newItem.Duration = item.Duration

                            If Not IsNothing(imageRow) Then
                                newFileName = dtMedia.GetData(imageRow, 1, fileName)
                                newItem.FileName = newFileName
                                pl.PlayList.Item(i) = newItem
                            Else
                                newItem.FileName = fileName
                                pl.PlayList.Item(i) = newItem
                            End If

                        Case PlaylistItem.PlaylistItemType.pliVideo
                            Dim fileName As String
                            Dim newFileName As String
                            Dim videoRow As DataRow
                            Dim newItem As PlaylistItem

                            fileName = item.FileName
                            videoRow = dtMedia.Table.Rows.Find(fileName)

                            newItem = New PlaylistItem
                            newItem.Type = PlaylistItem.PlaylistItemType.pliVideo

                            If Not IsNothing(videoRow) Then
                                newFileName = dtMedia.GetData(videoRow, 1, fileName)
                                newItem.FileName = newFileName
                                pl.PlayList.Item(i) = newItem
                            Else
                                newItem.FileName = fileName
                                pl.PlayList.Item(i) = newItem
                            End If

                        Case PlaylistItem.PlaylistItemType.pliMusic
                            Dim fileName As String
                            Dim newFileName As String
                            Dim musicRow As DataRow
                            Dim newItem As PlaylistItem

                            fileName = item.FileName
                            musicRow = dtMusic.Table.Rows.Find(fileName)

                            newItem = New PlaylistItem
                            newItem.Type = PlaylistItem.PlaylistItemType.pliMusic

                            If Not IsNothing(musicRow) Then
                                newFileName = dtMedia.GetData(musicRow, 1, fileName)
                                newItem.FileName = newFileName
                                pl.PlayList.Item(i) = newItem
                            Else
                                newItem.FileName = fileName
                                pl.PlayList.Item(i) = newItem
                            End If

                        ' Channel entries are copied whole, channelData included, because their
                        ' file name needs no mapping.
                        Case PlaylistItem.PlaylistItemType.pliChannelTuner
                            Dim newItem As PlaylistItem
                            newItem = item.Copy
                            pl.PlayList.Item(i) = newItem

                        Case PlaylistItem.PlaylistItemType.pliChannelBrowser
                            Dim newItem As PlaylistItem
                            newItem = item.Copy
                            pl.PlayList.Item(i) = newItem

                        Case PlaylistItem.PlaylistItemType.pliChannelStream
                            Dim newItem As PlaylistItem
                            newItem = item.Copy
                            pl.PlayList.Item(i) = newItem

                        ' Any other kind stays as the original object.
                        Case Else
                    End Select

                Next


            End If

        End If

        Dim templateTable As DTTemplateInfo
        templateTable = Main.DataManager.DataTableTemplateInfo
        Dim templateRow As DataRow
        templateRow = templateTable.Table.Rows.Find(templateName)

        ' Enabled only when the template name is found. Otherwise nothing is published,
        ' LayoutPublishDir stays empty and the three copy lists stay empty.
        Dim TemplateEnabled As Boolean
        TemplateEnabled = False

        Dim MediaDir As String
        MediaDir = ""

        Dim LayoutPublishDir As String
        LayoutPublishDir = ""

        Dim VideosToCopy As New List(Of String)
        Dim ImagesToCopy As New List(Of String)
        Dim MusicToCopy As New List(Of String)

        If Not IsNothing(templateRow) Then
            ' Column 3 supplies the media directory that PublishLayout reads from.
            MediaDir = templateTable.GetData(templateRow, 3, "")
            TemplateEnabled = True

            Dim newDir As String
            newDir = "qs700"

            ' GetTempPath ends with a directory separator, so plain concatenation yields a
            ' subfolder of the temp directory.
            LayoutPublishDir = System.IO.Path.GetTempPath & newDir

            If Not System.IO.Directory.Exists(LayoutPublishDir) Then
                Try

                    System.IO.Directory.CreateDirectory(LayoutPublishDir)
                Catch ex As Exception

                    MsgBox.Show("Failed to create temp directory!", "")
                    Exit Sub
                End Try
            Else
                ' An existing folder is emptied first, so files from an earlier publish are not
                ' sent along with this one.
                Util.DeleteAllSubDirsAndFiles(LayoutPublishDir)

            End If


            Dim itemPlayList As New List(Of String)
            Dim autoLoadFileName As String
            autoLoadFileName = ""

            Dim publishDir As String
            publishDir = ""

            Dim options As New LayoutDesigner.LayoutCanvasConversion.PublishOptionsLayout
            options.LayoutName = templateName

            If plname = "<none>" Then
                options.PlaylistName = ""
            Else
                options.PlaylistName = plname
            End If


            publishDir = LayoutPublishDir
            options.PublishFolder = publishDir

            Dim publishResults As New LayoutDesigner.LayoutCanvasConversion.PublishResults
            ' On failure, the message uses autoLoadFileName as filled in by PublishLayout. The
            ' method returns before the dialog is shown.
            If Not LayoutDesigner.LayoutCanvasConversion.PublishLayout(MediaDir, options, publishResults, autoLoadFileName) Then
                JWMsgBox.ShowMsgBox(Main, String.Format("Failed to create layout: {0}", autoLoadFileName))

                Exit Sub
            End If

            Dim missingItems As List(Of String)
            missingItems = New List(Of String)

            Dim errList As List(Of String)
            errList = New List(Of String)

            ' Sorts the published media items into the video, image and music copy lists. On
            ' failure only missingItems is shown, one per line.
            If Not PublishUtil.ProcessMediaItemList(Main.DataManager, publishResults.MediaItems, VideosToCopy, ImagesToCopy, MusicToCopy, errList, missingItems) Then
                Dim msg As String
                msg = ""
                For Each s In missingItems
                    msg &= s
                    msg &= vbCrLf
                Next
                DialogLongMessage.SetTitleAndMessage("Errors processing media items!", msg)
                DialogLongMessage.ShowDialog(Main)
                Exit Sub
            End If


            'The playlistDir must exist. root/playlist
            Dim playlistDir As String
            ' CreateTNETPlaylistFiles writes into this Playlist subfolder, so it is created first
            ' if missing.
            playlistDir = String.Format("{0}\{1}", publishDir, "Playlist")
            If Not IO.Directory.Exists(playlistDir) Then
                Try
                    IO.Directory.CreateDirectory(playlistDir)
                Catch ex As Exception
                    JWMsgBox.ShowMsgBox(Main, "Error creating playlist folder!")

                    Exit Sub
                End Try
            End If


            'Create the playlist files from playlist contents
            If Not PublishUtil.CreateTNETPlaylistFiles(Main.DataManager, errList, playlistDir, missingItems) Then

                'errList is now error list from call.  use missingItems
                Dim msg As String
                msg = ""
                For Each s In missingItems
                    msg &= s
                    msg &= vbCrLf
                Next
                JWMsgBox.ShowMsgBox(Main, "Error creating playlists!", msg)

                Exit Sub
            End If
        End If


        ' Every player receives the same pl instance. InSync comes from the per-MAC state that the
        ' smart_get_files event updates. When the template is disabled, TemplateName keeps its
        ' previous value.
        For Each player As PlayerObj In players
            player.InSync = PlayerDataObj.Instance().IsSync(player.MACAddress)
            player.PlayList = pl
            If TemplateEnabled Then
                player.TemplateEnabled = True
                player.TemplateName = templateName
            Else
                player.TemplateEnabled = False

            End If

        Next

        Dim data As New TNETLoader.args_load_play
        data.players = players
        data.serverFilePath = m_FilePath
        data.ServerPort = m_ServerPort

        ' In auto-IP mode an empty ServerIP plus the detect flag is sent; otherwise the user's
        ' chosen IP is sent and detection is off.
        If Main.IsAutoIP() Then
            data.ServerIP = ""
            data.bAutoDetectServerIP = True
        Else
            data.ServerIP = Main.UserIP()
            data.bAutoDetectServerIP = False
        End If
        ' Fixed options: files not in the playlist are kept, playback loops, and no update is
        ' forced.
        data.bDeleteFilesNotInPlayList = False
        data.bDoNotLoop = False
        data.forceUpdate = False
        ' Stays empty when no template was published.
        data.LayoutPublishDir = LayoutPublishDir
        data.LayoutName = templateName

        data.VideosToCopy = VideosToCopy
        data.ImagesToCopy = ImagesToCopy
        data.MusicToCopy = MusicToCopy

        DStatus.SetLoaderRequest(Loader, TNETLoader.Commands.load_play, data)
        DStatus.ShowDialog()

    End Sub

    ''' <summary>
    ''' Publishes the named schedule into the temp folder and sends load_scheduler. A missing
    ''' schedule row or any publish error shows a message and returns without contacting the loader.
    ''' </summary>
    Public Sub LoadSchedule(ByVal players As List(Of PlayerObj), ByVal scheduleName As String)

        Loader.SetTLEventHandler(AddressOf TLEventHandler)
        DStatus = DialogStatus
        DStatus.SetTitle("Load Schedule")
        DStatus.SetInitialMessage("")
        DStatus.SetCancelRequestHandler(AddressOf CancelRequested)
        DStatus.EnableOKButton(False)

        Dim scheduleInfoTable As DTScheduleInfo2
        scheduleInfoTable = Main.DataManager.DataTableScheduleInfo2
        Dim row As DataRow
        row = scheduleInfoTable.Table.Rows.Find(scheduleName)

        If IsNothing(row) Then
            MsgBox.Show("Schedule not found!", "")
            Exit Sub
        End If


        Dim ProjectInfo As WebLoaderProject2
        ' Column 2 holds the serialized project that DoPublish2 works from.
        ProjectInfo = WebLoaderProject2.DeSerialize(scheduleInfoTable.GetData(row, 2, ""))

        Dim videosToCopy As List(Of String)
        videosToCopy = New List(Of String)
        Dim imagesToCopy As List(Of String)
        imagesToCopy = New List(Of String)
        Dim musicToCopy As New List(Of String)

        Dim newDir As String
        newDir = "qs700"

        Dim SchedulerPublishDir As String
        SchedulerPublishDir = System.IO.Path.GetTempPath & newDir

        If Not System.IO.Directory.Exists(SchedulerPublishDir) Then
            Try

                System.IO.Directory.CreateDirectory(SchedulerPublishDir)
            Catch ex As Exception

                MsgBox.Show("Failed to create temp directory!", "")
                Exit Sub
            End Try
        Else
            Util.DeleteDirAndSubDirs(SchedulerPublishDir)
        End If


        Dim errList As List(Of String)
        errList = New List(Of String)
        ' DoPublish2 fills the three copy lists and reports problems only by adding to errList,
        ' which is checked next.
        SchedulerUtil.DoPublish2(scheduleName, ProjectInfo, SchedulerPublishDir, videosToCopy, imagesToCopy, musicToCopy, errList)


        ' Count is used as a condition: one or more errors stops the load and lists every error,
        ' one per line.
        If errList.Count Then
            Dim msg As String
            msg = "ERROR: Failed to publish schedule for loading" & vbCrLf

            For Each s In errList
                msg &= s & vbCrLf
            Next
            MsgBox.Show(msg)
            Exit Sub
        End If

        ' The playlist and template state left by an earlier load_play is cleared, so it does not
        ' travel with this request.
        For Each pl As PlayerObj In players
            pl.PlayList = New PlayListObj
            pl.TemplateEnabled = False
            pl.TemplateName = ""
        Next

        Dim data As New TNETLoader.args_load_scheduler
        data.players = players
        data.serverFilePath = m_FilePath
        data.ServerPort = m_ServerPort

        If Main.IsAutoIP() Then
            data.ServerIP = ""
            data.bAutoDetectServerIP = True
        Else
            data.ServerIP = Main.UserIP()
            data.bAutoDetectServerIP = False
        End If
        data.bDeleteFilesNotInPlayList = False
        data.bDoNotLoop = False
        data.forceUpdate = False
        data.VideosToCopy = videosToCopy
        data.ImagesToCopy = imagesToCopy
        data.MusicToCopy = musicToCopy
        data.schedulePublishDir = SchedulerPublishDir
        DStatus.SetLoaderRequest(Loader, TNETLoader.Commands.load_scheduler, data)
        DStatus.ShowDialog()


    End Sub


    ''' <summary>
    ''' Publishes the button configuration into the temp folder and sends load_button_configuration.
    ''' It follows the same setup, error check and player reset as LoadSchedule.
    ''' </summary>
    Public Sub LoadButtonConfiguration(ByVal players As List(Of PlayerObj), ByVal MP700BC As MP500ButtonConfiguration)

        Loader.SetTLEventHandler(AddressOf TLEventHandler)
        DStatus = DialogStatus
        DStatus.SetTitle("Load Button Configuration")
        DStatus.SetInitialMessage("")
        DStatus.SetCancelRequestHandler(AddressOf CancelRequested)
        DStatus.EnableOKButton(False)

        Dim videosToCopy As List(Of String)
        videosToCopy = New List(Of String)
        Dim imagesToCopy As List(Of String)
        imagesToCopy = New List(Of String)
        Dim musicToCopy As List(Of String)
        musicToCopy = New List(Of String)


        Dim newDir As String
        newDir = "qs700"

        Dim buttonConfigPublishDir As String
        buttonConfigPublishDir = System.IO.Path.GetTempPath & newDir

        If Not System.IO.Directory.Exists(buttonConfigPublishDir) Then
            Try

                System.IO.Directory.CreateDirectory(buttonConfigPublishDir)
            Catch ex As Exception

                MsgBox.Show("Failed to create temp directory!", "")
                Exit Sub
            End Try
        Else
            Util.DeleteDirAndSubDirs(buttonConfigPublishDir)
        End If


        Dim errList As List(Of String)
        errList = New List(Of String)
        ' Errors come back only through errList, which is checked next.
        ButtonUtil.DoPublish(MP700BC, buttonConfigPublishDir, videosToCopy, imagesToCopy, musicToCopy, errList)


        If errList.Count Then
            Dim msg As String
            msg = "ERROR: Failed to publish button configuration for loading" & vbCrLf

            For Each s In errList
                msg &= s & vbCrLf
            Next
            MsgBox.Show(msg)
            Exit Sub
        End If


        For Each pl As PlayerObj In players
            pl.PlayList = New PlayListObj
            pl.TemplateEnabled = False
            pl.TemplateName = ""
        Next

        Dim data As New TNETLoader.args_load_button_configuration
        data.players = players
        data.serverFilePath = m_FilePath
        data.ServerPort = m_ServerPort

        If Main.IsAutoIP() Then
            data.ServerIP = ""
            data.bAutoDetectServerIP = True
        Else
            data.ServerIP = Main.UserIP()
            data.bAutoDetectServerIP = False
        End If
        data.bDeleteFilesNotInPlayList = False
        data.bDoNotLoop = False
        data.forceUpdate = False
        data.VideosToCopy = videosToCopy
        data.ImagesToCopy = imagesToCopy
        ' This argument type carries the music list under the name AudioFilesToCopy.
        data.AudioFilesToCopy = musicToCopy
        data.buttonConfigPublishDir = buttonConfigPublishDir
        DStatus.SetLoaderRequest(Loader, TNETLoader.Commands.load_button_configuration, data)
        DStatus.ShowDialog()

    End Sub


    ''' <summary>
    ''' Publishes the kiosk project file with a fixed publish type, sorts its media and builds
    ''' playlist files, then sends load_project with the publish folder and start file. Any failure
    ''' shows a message and returns before the dialog is shown.
    ''' </summary>
    Public Sub LoadKioskProject(ByVal players As List(Of PlayerObj), ByVal projectName As String)
        Loader.SetTLEventHandler(AddressOf TLEventHandler)
        DStatus = DialogStatus
        DStatus.SetTitle("Load Kiosk Project")
        DStatus.SetInitialMessage("")
        DStatus.SetCancelRequestHandler(AddressOf CancelRequested)
        DStatus.EnableOKButton(False)

        Dim projectInfoTable As DTKioskProjectInfo
        projectInfoTable = Main.DataManager.DataTableKioskProjectInfo
        Dim row As DataRow
        row = projectInfoTable.Table.Rows.Find(projectName)

        If IsNothing(row) Then
            JWMsgBox.ShowMsgBox(Main, "Project not found!")
            Exit Sub
        End If

        Dim projectFile As String
        ' Column 2 gives the project file that PublishProject reads.
        projectFile = projectInfoTable.GetData(row, 2, "")

        Dim newDir As String
        newDir = "qs700"

        Dim projectPublishDir As String
        projectPublishDir = System.IO.Path.GetTempPath & newDir

        If Not System.IO.Directory.Exists(projectPublishDir) Then
            Try

                System.IO.Directory.CreateDirectory(projectPublishDir)
            Catch ex As Exception

                MsgBox.Show("Failed to create temp directory!", "")
                Exit Sub
            End Try
        Else
            ' Clears leftovers from an earlier publish before this project is written.
            Util.DeleteAllSubDirsAndFiles(projectPublishDir)
        End If


        Dim itemPlayList As New List(Of String)
        Dim autoLoadInstructionFullPath As String
        autoLoadInstructionFullPath = ""


        Dim options As New LayoutDesigner.LayoutCanvasConversion.PublishOptionsProject
        options.LayoutName = projectName
        options.HtmlTitle = projectName
        options.PlaylistName = ""

        options.PublishFolder = projectPublishDir

        options.PublishType = "MP80"


        Dim publishResults As New LayoutDesigner.LayoutCanvasConversion.PublishResults
        If Not LayoutDesigner.LayoutCanvasConversion.PublishProject(projectFile, options, publishResults, autoLoadInstructionFullPath) Then
            JWMsgBox.ShowMsgBox(Main, String.Format("Failed to publish  project for loading: {0}", autoLoadInstructionFullPath))

            Exit Sub
        End If

        ' Players are reset before media processing, so a later failure in this method still
        ' leaves them with an empty playlist and no template.
        For Each pl As PlayerObj In players
            pl.PlayList = New PlayListObj
            pl.TemplateEnabled = False
            pl.TemplateName = ""
        Next

        Dim data As New TNETLoader.args_load_project
        data.players = players
        data.serverFilePath = m_FilePath
        data.ServerPort = m_ServerPort

        If Main.IsAutoIP() Then
            data.ServerIP = ""
            data.bAutoDetectServerIP = True
        Else
            data.ServerIP = Main.UserIP()
            data.bAutoDetectServerIP = False
        End If
        data.bDeleteFilesNotInPlayList = False
        data.bDoNotLoop = False
        data.forceUpdate = False

        Dim missingItems As List(Of String)
        missingItems = New List(Of String)

        Dim videosToCopy As List(Of String)
        videosToCopy = New List(Of String)
        Dim imagesToCopy As List(Of String)
        imagesToCopy = New List(Of String)
        Dim musicToCopy As List(Of String)
        musicToCopy = New List(Of String)
        Dim errList As List(Of String)
        errList = New List(Of String)

        ' Like LoadPlay, this fills the copy lists from the published media items, and on failure
        ' shows only the missing items.
        If Not PublishUtil.ProcessMediaItemList(Main.DataManager, publishResults.MediaItems,
                                                videosToCopy, imagesToCopy, musicToCopy, errList, missingItems) Then
            Dim msg As String
            msg = ""
            For Each s In missingItems
                msg &= s
                msg &= vbCrLf
            Next
            DialogLongMessage.SetTitleAndMessage("Errors processing media items!", msg)
            DialogLongMessage.ShowDialog(Main)
            Exit Sub
        End If



        'The playlistDir must exist. root/playlist
        Dim playlistDir As String
        playlistDir = String.Format("{0}\{1}", projectPublishDir, "Playlist")
        If Not IO.Directory.Exists(playlistDir) Then
            Try
                IO.Directory.CreateDirectory(playlistDir)
            Catch ex As Exception
                JWMsgBox.ShowMsgBox(Main, "Error creating playlist folder!")

                Exit Sub
            End Try
        End If


        'Create the playlist files from playlist contents
        If Not PublishUtil.CreateTNETPlaylistFiles(Main.DataManager, errList, playlistDir, missingItems) Then
            Dim msg As String
            msg = ""
            For Each s In missingItems
                msg &= s
                msg &= vbCrLf
            Next
            JWMsgBox.ShowMsgBox(Main, "Error creating playlists!", msg)

            Exit Sub
        End If


        data.VideosToCopy = videosToCopy
        data.ImagesToCopy = imagesToCopy
        data.MusicToCopy = musicToCopy
        data.projectPublishDir = projectPublishDir
        ' The start file comes from the publish results rather than from the project table.
        data.startFile = publishResults.StartConfigFile

        DStatus.SetLoaderRequest(Loader, TNETLoader.Commands.load_project, data)
        DStatus.ShowDialog()

    End Sub

#End Region


End Class
