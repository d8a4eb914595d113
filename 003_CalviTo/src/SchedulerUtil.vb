' Builds a scheduler content description from a project and writes it, with the layout and
' playlist files it needs, under DestDir. DoPublish2 first gathers distinct playlist and layout
' names from the project defaults and schedules. It then publishes each layout into a temp folder,
' copies that output out, and merges the layout's media into the caller's copy lists. Next it
' turns each playlist's items into file entries through AddFileToContent or
' AddTunerOrStreamToContent, which share the content's file list so that each name and type pair
' gets one index. Schedule items point at playlists and layouts by their position in the name
' lists, and the content is finally serialized, hashed for its id and saved; any entry left in
' errList makes the result False.
Imports System.IO
Imports CelabsAPI.content
Imports EncryptionClassLibrary
Imports LayoutLib

''' <summary>
''' Holds only Shared members and keeps no state between calls, so each publish works only on the
''' objects passed in and on the data tables reached through Main.DataManager.
''' </summary>
Public Class SchedulerUtil

    Private Const MP700_SCHEDULER_VIDEO_PL As String = "f9"

    ''' <summary>
    ''' Returns in findex the position of the entry for this file in cnt.files.f_items, adding an
    ''' entry if none matches. A match on file name and type returns True at once, without checking
    ''' the disk. A new entry takes the current item count as its index, so the index always equals
    ''' the entry's list position. For example, with three items and no match, findex becomes 3 and
    ''' the entry is appended fourth.
    ''' </summary>
    Private Shared Function AddFileToContent(ByRef cnt As CelabsAPI.content, ByVal type As String, ByVal filefullname As String, ByRef findex As Integer, ByRef errmsg As String) As Boolean
        ' Only the bare file name is compared, so two files with the same name in different
        ' folders map to one entry and only the first one's size and hash are recorded.
        Dim filename As String = Path.GetFileName(filefullname)
        Dim index As Integer = 0
        For Each item In cnt.files.f_items
            If item.file = filename AndAlso item.type = type Then
                findex = index
                Return True
            End If
            index = index + 1
        Next

        Dim f_info As New FileInfo(filefullname)
        ' A missing file fails only when no matching entry already exists, because a match returns
        ' before this check.
        If Not f_info.Exists Then
            errmsg = "File not found, " & filefullname
            Return False
        End If

        ' Set before the html hashing step, so findex already holds the would-be index even when
        ' hashing fails and nothing is added.
        findex = index
        If type = "html" Then
            Dim bsucc As Boolean = True
            Dim md5sum As String = ""
            Dim fs As FileStream = Nothing
            ' Html entries carry a short content hash, while other types are added without one.
            Try
                fs = New FileStream(filefullname, FileMode.Open)
                md5sum = CelabsAPI.MD5Sum.FromFileStream(fs)
                ' Only the first four characters of the checksum are kept in the entry.
                md5sum = md5sum.Substring(0, 4)

            Catch ex As Exception
                bsucc = False
            End Try

            ' The stream is closed after the Try block, so it is released whether or not hashing
            ' threw.
            If Not IsNothing(fs) Then
                fs.Close()
            End If

            If bsucc Then
                cnt.files.f_items.Add(New CelabsAPI.file_item_element(findex, 0, type, filename, CInt(f_info.Length), "", md5sum))
            Else
                Return False
            End If
        Else
            cnt.files.f_items.Add(New CelabsAPI.file_item_element(findex, 0, type, filename, CInt(f_info.Length), ""))
        End If
        Return True
    End Function

    ''' <summary>
    ''' Hashes the string with the MD5 provider from EncryptionClassLibrary and returns the hex
    ''' text. DoPublish2 uses it to give the content an id derived from its serialized form.
    ''' </summary>
    Private Shared Function MakeHexHash(ByVal strData As String) As String
        Dim hashProvider As Encryption.Hash = New Encryption.Hash(EncryptionClassLibrary.Encryption.Hash.Provider.MD5)
        Dim dataToHash As Encryption.Data = New Encryption.Data(strData)

        Return hashProvider.Calculate(dataToHash).Hex
    End Function

    ''' <summary>
    ''' Appends the full path of each file directly inside topdir, ignoring subfolders. Any
    ''' exception, such as a missing folder, is swallowed and yields False. GetFiles builds its
    ''' array before the loop starts, so a failure there leaves fileList unchanged.
    ''' </summary>
    Private Shared Function GetFileList(ByVal topdir As String, ByRef fileList As List(Of String)) As Boolean
        Dim bSuccess As Boolean = False
        Try
            Dim dir As New DirectoryInfo(topdir)
            For Each fi As FileInfo In dir.GetFiles("*.*", System.IO.SearchOption.TopDirectoryOnly)
                fileList.Add(fi.FullName)
            Next
            bSuccess = True
        Catch ex As Exception
        End Try
        Return bSuccess
    End Function
    ''' <summary>
    ''' Formats seconds since midnight as hours and minutes, adding seconds when asked. For example,
    ''' 45296 gives 12 hours, 34 minutes and 56 seconds, so "12:34" or "12:34:56". Hours are not
    ''' padded, so 32400 gives "9:00".
    ''' </summary>
    Private Shared Function ConvertSecondsInDayToString(ByVal daySeconds As Integer, Optional ByVal includeSeconds As Boolean = False) As String
        Dim sResult As String = ""

        ' The / operator divides as Double, Floor drops the fraction, and the result converts back
        ' to Integer.
        Dim fHours As Integer = Math.Floor(daySeconds / 3600)
        Dim fMinutes As Integer = Math.Floor((daySeconds - (fHours * 3600)) / 60)

        If includeSeconds Then
            Dim fSeconds As Integer = CInt(Math.Floor(daySeconds - ((fMinutes * 60) + (fHours * 3600))))
            sResult = String.Format("{0}:{1:00}:{2:00}", fHours, fMinutes, fSeconds)
        Else
            sResult = String.Format("{0}:{1:00}", fHours, fMinutes)
        End If
        Return sResult
    End Function

    ''' <summary>
    ''' Works like AddFileToContent for entries that are not local files. The tuner, stream or URL
    ''' text is the key, the size is zero, nothing is checked on disk, and the result is always True
    ''' with errmsg untouched.
    ''' </summary>
    Private Shared Function AddTunerOrStreamToContent(ByRef cnt As CelabsAPI.content, ByVal type As String, ByVal tunerOrStream As String, ByRef findex As Integer, ByRef errmsg As String) As Boolean
        Dim index As Integer = 0
        For Each item In cnt.files.f_items
            If item.type = type AndAlso item.file = tunerOrStream Then
                findex = index
                Return True
            End If
            index = index + 1
        Next

        findex = index
        cnt.files.f_items.Add(New CelabsAPI.file_item_element(findex, 0, type, tunerOrStream, 0, ""))
        Return True
    End Function

    'do a scheduler publish
    Public Shared Function DoPublish2(ByVal schedName As String, ByVal wlp As WebLoaderProject2, ByVal DestDir As String, ByRef VideosToCopy As List(Of String),
                     ByRef ImagesToCopy As List(Of String), ByRef MusicToCopy As List(Of String), ByRef errList As List(Of String)) As Boolean

        ' This far-future date is passed as the third constructor argument of every schedule item
        ' built below.
        Dim origtime As New DateTime(3000, 1, 1)
        Dim errMsg As String = ""

        ' The content starts with an empty first argument. Its id is filled in from a hash of the
        ' serialized content just before saving.
        Dim sc As New CelabsAPI.content("", schedName, False)
        'setup layouts and playlists here
        Dim playlistList As New List(Of String)
        ' Order matters in both lists: schedule items store IndexOf positions in them, so entries
        ' must only ever be appended.
        Dim layoutList As New List(Of String)


        'first, do the default playlist and layout
        If wlp.default_pl.Length <> 0 AndAlso wlp.default_pl <> "<none>" Then
            playlistList.Add(wlp.default_pl)
        End If
        If wlp.default_layout.Length <> 0 AndAlso wlp.default_layout <> "<none>" Then
            layoutList.Add(wlp.default_layout)
        End If

        For Each schedView As WLPSchedule2 In wlp.schedules
            If schedView.daily_enabled Then
                ' A daily schedule takes names from all seven day lists, while a non-daily one
                ' uses its single playlist and layout. "<default>" is skipped because it resolves
                ' to the defaults already added.
                For Each lItem In {schedView.sunday_items, schedView.monday_items, schedView.tuesday_items, schedView.wednesday_items, schedView.thursday_items, schedView.friday_items, schedView.saturday_items}
                    For Each pitem In lItem
                        If pitem.playlist_name.Length <> 0 AndAlso pitem.playlist_name <> "<none>" AndAlso pitem.playlist_name <> "<default>" AndAlso Not playlistList.Contains(pitem.playlist_name) Then
                            playlistList.Add(pitem.playlist_name)
                        End If
                        If pitem.layout_name.Length <> 0 AndAlso pitem.layout_name <> "<none>" AndAlso pitem.layout_name <> "<default>" AndAlso Not layoutList.Contains(pitem.layout_name) Then
                            layoutList.Add(pitem.layout_name)
                        End If
                    Next
                Next
            Else
                If schedView.playlist_name.Length <> 0 AndAlso schedView.playlist_name <> "<none>" AndAlso schedView.playlist_name <> "<default>" AndAlso Not playlistList.Contains(schedView.playlist_name) Then
                    playlistList.Add(schedView.playlist_name)
                End If
                If schedView.layout_name.Length <> 0 AndAlso schedView.layout_name <> "<none>" AndAlso schedView.layout_name <> "<default>" AndAlso Not layoutList.Contains(schedView.layout_name) Then
                    layoutList.Add(schedView.layout_name)
                End If
            End If
        Next

        'set up for servers and image stuff
        sc.servers = New CelabsAPI.content_server_element

        ' The single server entry, at index 0, holds a placeholder path template that is stored as
        ' given.
        sc.servers.server_items.Add(New CelabsAPI.server_item_element(0, "$CCMSERVER$/$FILE$"))

        Dim HtmlBaseFolder As String = String.Format("{0}\Html", DestDir)
        ' The Html and Playlist output folders are created before any layout work. Failing to
        ' create either one ends the publish at once.
        If Not Directory.Exists(HtmlBaseFolder) Then
            Try
                Directory.CreateDirectory(HtmlBaseFolder)
            Catch ex As Exception
                errList.Add(String.Format("Failed to create {0} directory: ", HtmlBaseFolder))
                Return False
            End Try
        End If

        Dim PLBaseFolder As String = String.Format("{0}\Playlist", DestDir)

        If Not Directory.Exists(PLBaseFolder) Then
            Try
                Directory.CreateDirectory(PLBaseFolder)
            Catch ex As Exception
                errList.Add(String.Format("Failed to create {0} directory: ", PLBaseFolder))
                Return False
            End Try
        End If

        'first, the layouts stuff
        Dim layoutcount As Integer = 0

        ' Two temp folders are used. Layout output goes into publishTempDir, and both folders are
        ' emptied and recreated between layouts so that each layout starts from a clean folder.
        Dim publishTempDir As String = TempFolder.CreateEmptyRandomTempFolder(errMsg)
        Dim layoutTempDir As String = LayoutDesigner.FileIOUtils.MakeRandomTempDirectory()
        If publishTempDir = String.Empty OrElse layoutTempDir = String.Empty Then
            errList.Add("Cannot create temporary folder for layout generation")
            Return False
        End If
        For Each llayout As String In layoutList
            Dim dtTmplInfo As DTTemplateInfo = Main.DataManager.DataTableTemplateInfo
            ' Rows.Find looks up the template table by its primary key, here the layout name. A
            ' missing row records an error and skips the layout, and the playlist stage still
            ' runs.
            Dim dr As DataRow = dtTmplInfo.Table.Rows.Find(llayout)
            Dim findex As Integer = 0
            If IsNothing(dr) Then
                errList.Add("Layout not found: " & llayout)
            Else
                ' The layout index is taken when the row is found, before the template data and
                ' the publish are known to succeed.
                Dim clElement As New CelabsAPI.content_layout_element(layoutcount, llayout)
                layoutcount += 1

                ' Column 3 of the template row holds the canvas text that PublishLayout converts
                ' into html and playlist files.
                Dim cvsStr As String = dtTmplInfo.GetData(dr, 3, "")
                If cvsStr = String.Empty Then
                    errList.Add("Layout not found: " & llayout)
                Else
                    Dim options As New LayoutDesigner.LayoutCanvasConversion.PublishOptionsLayout
                    options.LayoutName = llayout
                    options.PlaylistName = ""
                    options.PublishFolder = publishTempDir

                    Dim presults As New LayoutDesigner.LayoutCanvasConversion.PublishResults

                    ' On failure the temp folders are wiped and recreated so the next layout does
                    ' not pick up partial output. Errors while recreating them are recorded, but
                    ' the loop goes on.
                    If Not LayoutDesigner.LayoutCanvasConversion.PublishLayout(cvsStr, options, presults, errMsg) Then
                        errList.Add("Failed to create layout: " & llayout)
                        Util.DeleteDirAndSubDirs(publishTempDir)
                        If Not Directory.Exists(publishTempDir) Then
                            Try
                                Directory.CreateDirectory(publishTempDir)
                            Catch ex As Exception
                                errList.Add("Failed to create temp directory:" & publishTempDir)
                            End Try
                        End If
                        'try to get another temp folder for the next round
                        Util.DeleteDirAndSubDirs(layoutTempDir)
                        If Not Directory.Exists(layoutTempDir) Then
                            Try
                                Directory.CreateDirectory(layoutTempDir)
                            Catch ex As Exception
                                errList.Add("Failed to create temp directory:" & layoutTempDir)
                            End Try
                        End If
                    Else
                        'resources are here

                        Dim videoList As List(Of String) = New List(Of String)
                        Dim imageList As List(Of String) = New List(Of String)
                        Dim musicList As List(Of String) = New List(Of String)
                        Dim plList As List(Of String) = New List(Of String)

                        ' A False result here ends the whole publish at once. Later layouts
                        ' are not reached, and both temp folders are removed before returning.
                        If Not PublishUtil.ProcessMediaItemList(Main.DataManager, presults.MediaItems, videoList,
                                                                          imageList, musicList, plList, errList) Then
                            Util.DeleteDirAndSubDirs(publishTempDir)
                            Util.DeleteDirAndSubDirs(layoutTempDir)
                            Return False
                        End If

                        ' CreateTNETPlaylistFiles writes into this Playlist subfolder of the temp
                        ' output, which is copied to PLBaseFolder below.
                        Dim playlistDestDir As String = String.Format("{0}\{1}", publishTempDir, "Playlist")

                        If Not Directory.Exists(playlistDestDir) Then
                            Try
                                Directory.CreateDirectory(playlistDestDir)
                            Catch ex As Exception
                                errList.Add("Error creating playlist folder!")
                                ' Skips the rest of this layout and leaves the temp folder as it
                                ' is. The recorded error still makes the publish return False
                                ' later.
                                Continue For
                            End Try
                        End If
                        ' A False result aborts the whole publish, just like a failure of
                        ' ProcessMediaItemList above.
                        If Not PublishUtil.CreateTNETPlaylistFiles(Main.DataManager, plList, playlistDestDir, errList) Then
                            Util.DeleteDirAndSubDirs(publishTempDir)
                            Util.DeleteDirAndSubDirs(layoutTempDir)
                            Return False
                        End If

                        ' The media a layout uses are merged into the caller's lists without
                        ' duplicates, so a file shared by several layouts is copied once.
                        For Each v As String In videoList
                            If Not VideosToCopy.Contains(v) Then
                                VideosToCopy.Add(v)
                            End If
                        Next v
                        For Each i As String In imageList
                            If Not ImagesToCopy.Contains(i) Then
                                ImagesToCopy.Add(i)
                            End If
                        Next i
                        For Each m As String In musicList
                            If Not MusicToCopy.Contains(m) Then
                                MusicToCopy.Add(m)
                            End If
                        Next m

                        ' Playlists referenced inside a layout are appended after the schedule's
                        ' names, so the playlist stage below builds content for them and earlier
                        ' indexes stay unchanged.
                        For Each pl As String In plList
                            If Not playlistList.Contains(pl) Then
                                playlistList.Add(pl)
                            End If
                        Next pl

                        'now add layout resources to a layout element

                        Dim lofiles As List(Of String) = New List(Of String)
                        ' Each generated html file is registered as an "html" entry, copied over
                        ' any existing file of the same name in the Html folder, and linked to the
                        ' layout by its entry index.
                        If GetFileList(Path.Combine(publishTempDir, "Html"), lofiles) Then
                            For Each loitem As String In lofiles
                                If AddFileToContent(sc, "html", loitem, findex, errMsg) Then
                                    'Also copy the html file here
                                    Try
                                        File.Copy(loitem, String.Format("{0}\{1}", HtmlBaseFolder, Path.GetFileName(loitem)), True)
                                    Catch ex As Exception
                                        errList.Add(String.Format("Unable to copy {0} ", loitem))
                                    End Try
                                    ' The layout refers to the file by the index returned in
                                    ' findex. This relies on AddFileToContent having succeeded,
                                    ' which the If guarantees.
                                    clElement.layout_files.lo_files.Add(New CelabsAPI.lo_file_element("html", findex))
                                Else
                                    errList.Add(errMsg)
                                End If
                            Next
                        Else
                            errList.Add("Unable to copy layout files: " & llayout)
                        End If

                        Dim pFiles As List(Of String) = New List(Of String)
                        ' The result is ignored. If there is no Playlist folder the list stays
                        ' empty and nothing is copied.
                        GetFileList(Path.Combine(publishTempDir, "Playlist"), pFiles)
                        For Each pfname As String In pFiles
                            Try
                                File.Copy(pfname, String.Format("{0}\{1}", PLBaseFolder, Path.GetFileName(pfname)), True)
                            Catch ex As Exception
                                errList.Add(String.Format("Unable to copy {0} ", pfname))
                            End Try

                        Next

                        'add a playlist pointing to the main layout html, and add to the content element
                        clElement.layout_playlist.lo_pl_items.Add(New CelabsAPI.lo_pl_item_element(WebsiteUtil.WebSafeName(llayout) & ".html", -1))
                        sc.layouts.Add(clElement)

                        ' Clearing the temp output here keeps the next layout's file scan limited
                        ' to its own files.
                        Util.DeleteDirAndSubDirs(publishTempDir)
                        If Not Directory.Exists(publishTempDir) Then
                            Try
                                Directory.CreateDirectory(publishTempDir)
                            Catch ex As Exception
                                errList.Add("Failed to create temp directory:" & publishTempDir)
                            End Try
                        End If
                        ' Unlike the failure branch, this path records a failed delete of
                        ' layoutTempDir before recreating it.
                        If Not Util.DeleteDirAndSubDirs(layoutTempDir) Then
                            errList.Add("Failed to delete temp directory:" & layoutTempDir)
                        End If
                        If Not Directory.Exists(layoutTempDir) Then
                            Try
                                Directory.CreateDirectory(layoutTempDir)
                            Catch ex As Exception
                                errList.Add("Failed to create temp directory:" & layoutTempDir)
                            End Try
                        End If
                    End If
                End If
            End If
        Next llayout
        ' Directory.Delete without recursion only succeeds on an empty folder. After the loop,
        ' publishTempDir holds the empty folder recreated after the last layout.
        If Directory.Exists(publishTempDir) Then
            Try
                Directory.Delete(publishTempDir)
            Catch ex As Exception
                errList.Add("Failed to delete temp directory:" & publishTempDir)
            End Try
        End If
        If Directory.Exists(layoutTempDir) Then
            Try
                Directory.Delete(layoutTempDir)
            Catch ex As Exception
                errList.Add("Failed to delete temp directory:" & layoutTempDir)
            End Try
        End If

        ' The media, image, channel and music tables are fetched once and reused for every
        ' playlist item.
        Dim dtMedia As DTMedia = Main.DataManager.DataTableMedia
        Dim dtImages As DTImages = Main.DataManager.DataTableImages
        Dim dtCh As DTChannelInfo = Main.DataManager.DataTableChannelInfo
        Dim dtMusic As DTMusic = Main.DataManager.DataTableMusic

        ' pindex counts only playlists found in the table. Schedule items instead use positions in
        ' playlistList, so the two agree only when no playlist is missing, and any missing one
        ' fails the publish at the error check.
        Dim pindex As Integer = 0
        For Each pstr As String In playlistList
            'get the playlist dataview
            Dim dtPlInfo As DTPlaylistInfo = Main.DataManager.DataTablePlaylistInfo
            ' The playlist row is found by name, the table's primary key.
            Dim dr As DataRow = dtPlInfo.Table.Rows.Find(pstr)
            Dim plObj As New PlayListObj
            Dim fileName As String = ""
            Dim findex As Integer = 0
            If Not IsNothing(dr) Then
                Dim cplElement As New CelabsAPI.content_playlist_element(pindex, pstr)
                pindex += 1
                'decode the xml

                Dim xmlstring As String = dtPlInfo.GetData(dr, 2, "")
                ' Column 2 holds the playlist XML. When it is empty, the playlist is still added,
                ' with no items.
                If xmlstring.Length <> 0 Then
                    plObj = PlayListObj.DeSerialize(xmlstring)
                    For ii As Integer = 0 To plObj.PlayList.Count - 1
                        Dim litem As PlaylistItem = plObj.PlayList.Item(ii)
                        ' Each file-based item is looked up in its table, and column 1 of the
                        ' found row, falling back to the item name, is used as the full file name.
                        ' The file is registered under a type tag, queued for copying once, and
                        ' added to the playlist by index.
                        If litem.Type = PlaylistItem.PlaylistItemType.pliImage Then
                            fileName = litem.FileName
                            Dim drx As DataRow = dtImages.Table.Rows.Find(fileName)
                            If Not IsNothing(drx) Then
                                fileName = dtMedia.GetData(drx, 1, fileName)
                                If AddFileToContent(sc, "img", fileName, findex, errMsg) Then
                                    If Not ImagesToCopy.Contains(fileName) Then
                                        ImagesToCopy.Add(fileName)
                                    End If
                                    ' Images keep the item's duration, while video, music, stream
                                    ' and URL items are added with -1.
                                    cplElement.pl_items.Add(New CelabsAPI.pl_item_element("img", findex, litem.Duration))

                                Else
                                    ' A False result from AddFileToContent here usually means the
                                    ' resolved path does not exist on disk.
                                    errList.Add("File not found: " & fileName)
                                End If
                            Else
                                errList.Add("File no longer available: " & fileName)
                            End If
                        ElseIf litem.Type = PlaylistItem.PlaylistItemType.pliVideo Then
                            fileName = litem.FileName
                            Dim drx As DataRow = dtMedia.Table.Rows.Find(fileName)
                            If Not IsNothing(drx) Then
                                fileName = dtMedia.GetData(drx, 1, fileName)
                                If AddFileToContent(sc, "vid", fileName, findex, errMsg) Then
                                    If Not VideosToCopy.Contains(fileName) Then
                                        VideosToCopy.Add(fileName)
                                    End If
                                    cplElement.pl_items.Add(New CelabsAPI.pl_item_element("vid", findex, -1))
                                Else
                                    errList.Add("File not found: " & fileName)
                                End If
                            Else
                                errList.Add("File no longer available: " & fileName)
                            End If
                        ElseIf litem.Type = PlaylistItem.PlaylistItemType.pliMusic Then

                            fileName = litem.FileName
                            Dim drx As DataRow = dtMusic.Table.Rows.Find(fileName)
                            If Not IsNothing(drx) Then
                                fileName = dtMusic.GetData(drx, 1, fileName)
                                If AddFileToContent(sc, "mus", fileName, findex, errMsg) Then
                                    If Not MusicToCopy.Contains(fileName) Then
                                        MusicToCopy.Add(fileName)
                                    End If
                                    cplElement.pl_items.Add(New CelabsAPI.pl_item_element("mus", findex, -1))
                                Else
                                    errList.Add("File not found: " & fileName)
                                End If
                            Else
                                errList.Add("File no longer available: " & fileName)
                            End If
                        ElseIf litem.Type = PlaylistItem.PlaylistItemType.pliChannelTuner Then
                            ' Tuner, stream and browser items are keyed on their channelData text.
                            ' Since AddTunerOrStreamToContent always returns True, they are always
                            ' added.
                            If AddTunerOrStreamToContent(sc, "tuner", litem.channelData, findex, errMsg) Then
                                cplElement.pl_items.Add(New CelabsAPI.pl_item_element("tuner", findex, litem.Duration))
                            End If
                        ElseIf litem.Type = PlaylistItem.PlaylistItemType.pliChannelStream Then
                            If AddTunerOrStreamToContent(sc, "stream", litem.channelData, findex, errMsg) Then
                                cplElement.pl_items.Add(New CelabsAPI.pl_item_element("stream", findex, -1))
                            End If
                        ElseIf litem.Type = PlaylistItem.PlaylistItemType.pliChannelBrowser Then
                            If AddTunerOrStreamToContent(sc, "url", litem.channelData, findex, errMsg) Then
                                cplElement.pl_items.Add(New CelabsAPI.pl_item_element("url", findex, -1))
                            End If
                        Else
                            ' Any other item type records an error, so one unsupported item fails
                            ' the whole publish.
                            errList.Add(String.Format("{0} types not currently supported for schedule. Playlist: {1}", litem.ToString, pstr))
                        End If

                    Next 'ii item
                End If

                ' The playlist element is added even if some of its items were rejected. Those
                ' rejections are in errList and stop the publish below.
                sc.playlists.Add(cplElement)

            Else
                errList.Add("Playlist not found: " & pstr)
            End If
        Next 'pstr

        ' Stops before scheduling if anything failed so far. Schedule indexes are therefore built
        ' only when every layout and playlist was found and processed without a recorded error.
        If (errList.Count <> 0) Then
            Return False
        End If

        'Now we need to add the schedule info
        Dim defaultPLName As String = ""
        Dim defaultLayoutName As String = ""
        If wlp.default_pl.Length <> 0 AndAlso wlp.default_pl <> "<none>" Then
            ' Because the default was added first, this IndexOf yields 0 whenever a default
            ' playlist is set. The same holds for the default layout below.
            sc.schedule.default_pindex = playlistList.IndexOf(wlp.default_pl)
            defaultPLName = wlp.default_pl
        End If
        If wlp.default_layout.Length <> 0 AndAlso wlp.default_layout <> "<none>" Then
            sc.schedule.default_lindex = layoutList.IndexOf(wlp.default_layout)
            defaultLayoutName = wlp.default_layout
        End If

        For Each wPitem As WLPSchedule2 In wlp.schedules
            If wPitem.daily_enabled Then

                ' Each daily schedule starts with a base item using the default playlist and
                ' layout. With no default set, the name stays "", and IndexOf("") gives -1 because
                ' empty names are never added to the lists.
                Dim scItem_default As New CelabsAPI.sched_item_element(-1, wPitem.start_time, origtime)
                scItem_default.pindex = playlistList.IndexOf(defaultPLName)
                scItem_default.lindex = layoutList.IndexOf(defaultLayoutName)
                sc.schedule.sched_items.Add(scItem_default)

                'first add the default item, data always defaults to all days from start to infinity

                'for each day of the week (0-6), add the data

                'create a dictionary<string, CelabsAPI.sched_item_element> for the alternate elements
                ' key is $playlist&$layout with format pname&lname
                ' if an entry doesn't yet exist, create it, otherwise add the day item to the existing entry

                Dim sitem_dict As New Dictionary(Of String, CelabsAPI.sched_item_element)

                ' Position in this array is the day number passed to DayNumberToString, with
                ' Sunday at 0 and Saturday at 6.
                Dim dayLists As Array = {wPitem.sunday_items, wPitem.monday_items, wPitem.tuesday_items, wPitem.wednesday_items,
                                     wPitem.thursday_items, wPitem.friday_items, wPitem.saturday_items}

                For dayIndex As Integer = 0 To 6
                    Dim dayList As List(Of DailyItem) = dayLists(dayIndex)

                    ' Each day's items are sorted before grouping, so the day entries are added in
                    ' sorted order.
                    WLPSchedule2.SortDailyItemList(dayList, True)

                    For Each dayItem As DailyItem In dayList

                        Dim sitem_id As String = ""
                        Dim actPLName As String = ""
                        Dim actLName As String = ""

                        If dayItem.playlist_name.Length > 0 AndAlso dayItem.playlist_name <> "<none>" Then
                            If dayItem.playlist_name = "<default>" Then
                                actPLName = defaultPLName
                            Else
                                actPLName = dayItem.playlist_name
                            End If
                        End If
                        If dayItem.layout_name.Length > 0 AndAlso dayItem.layout_name <> "<none>" Then
                            If dayItem.layout_name = "<default>" Then
                                actLName = defaultLayoutName
                            Else
                                actLName = dayItem.layout_name
                            End If
                        End If
                        Dim sdiElement As New CelabsAPI.day_item_element
                        sdiElement.day = CelabsAPI.day_item_element.DayNumberToString(dayIndex)
                        sdiElement.mode = "on"
                        ' Only the time of day is kept, rounded to whole seconds and then shown
                        ' without seconds. For example, 08:30:29.6 gives 30629.6, rounds to 30630,
                        ' and becomes "8:30".
                        Dim xTimeOfDay As System.TimeSpan = dayItem.start_time.TimeOfDay
                        sdiElement.time = ConvertSecondsInDayToString(Convert.ToInt32(Math.Round(xTimeOfDay.TotalSeconds, 0)), False)
                        ' The key groups items by their playlist and layout pair across all days.
                        ' For example, Monday 9:00 and Friday 9:00 entries both keyed "Promo&Main"
                        ' share one schedule item that carries two day entries.
                        sitem_id = String.Format("{0}&{1}", actPLName, actLName)
                        If sitem_dict.ContainsKey(sitem_id) Then
                            sitem_dict.Item(sitem_id).day_items.Add(sdiElement)
                        Else
                            Dim addElement As New CelabsAPI.sched_item_element(-1, wPitem.start_time, origtime)
                            addElement.pindex = playlistList.IndexOf(actPLName)
                            addElement.lindex = layoutList.IndexOf(actLName)
                            addElement.day_items.Add(sdiElement)
                            sitem_dict.Add(sitem_id, addElement)
                        End If
                    Next dayItem
                Next dayIndex
                'now move all the new sched_items elements over
                For Each xSchedElement As CelabsAPI.sched_item_element In sitem_dict.Values
                    sc.schedule.sched_items.Add(xSchedElement)
                Next

            Else
                'non-daily entry

                Dim scItem_default As New CelabsAPI.sched_item_element(-1, wPitem.start_time, origtime)
                If wPitem.playlist_name.Length <> 0 AndAlso wPitem.playlist_name <> "<none>" Then
                    If wPitem.playlist_name = "<default>" Then
                        scItem_default.pindex = playlistList.IndexOf(defaultPLName)
                    Else
                        scItem_default.pindex = playlistList.IndexOf(wPitem.playlist_name)
                    End If
                Else
                    ' -1 marks no playlist. The same value marks no layout below.
                    scItem_default.pindex = -1
                End If

                If wPitem.layout_name.Length <> 0 AndAlso wPitem.layout_name <> "<none>" Then
                    If wPitem.layout_name = "<default>" Then
                        scItem_default.lindex = layoutList.IndexOf(defaultLayoutName)
                    Else
                        scItem_default.lindex = layoutList.IndexOf(wPitem.layout_name)
                    End If
                Else
                    scItem_default.lindex = -1
                End If
                sc.schedule.sched_items.Add(scItem_default)
            End If
        Next

        'save files here
        Dim ConfigFolder As String = String.Format("{0}\Config", DestDir)
        ' A failure to create the Config folder is recorded but does not return. The save step is
        ' then skipped, and the final error check returns False.
        If Not Directory.Exists(ConfigFolder) Then
            Try
                Directory.CreateDirectory(ConfigFolder)
            Catch ex As Exception
                errList.Add(String.Format("Failed to create {0} directory: ", ConfigFolder))
            End Try
        End If
        If Directory.Exists(ConfigFolder) Then
            ' Writes a one-line startup entry, ended by vbLf, that names the scheduler content
            ' file.
            If Not FileUtils.StringToFile(String.Format("StartUpItem,Schedule,SchedulerContent.xml{0}", vbLf), ConfigFolder & "\startup.txt", errMsg) Then
                errList.Add("Unable to copy startup.txt to output folder: " & DestDir)
            End If

            ' The id is the hash of a serialization made before the id is assigned. The content is
            ' then serialized again so the saved file carries that id.
            Dim contentString As String = sc.Serialize()
            sc.id = MakeHexHash(contentString)

            If Not FileUtils.StringToFile(sc.Serialize(), ConfigFolder & "\SchedulerContent.xml", errMsg) Then
                errList.Add(String.Format("Unable to copy SchedulerContent.xml to {0} ", ConfigFolder))
            End If
        End If

        ' Errors from the save step, or any entry the caller passed in through errList, turn an
        ' otherwise complete publish into False.
        If (errList.Count <> 0) Then
            Return False
        End If
        Return True
    End Function

End Class
