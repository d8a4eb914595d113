Imports CCMServerLib
Imports CelabsAPI
Imports System.Collections.Generic
Imports LayoutLib

Public Class DialogWebLoader

#Region "Member variables"

    Private mDT As DTWebLoaderSchedule
    Private mDGV As DGVWebLoaderSchedules
    Private savedWLPStr As String = ""
    Private mbAllowClose As Boolean = True

    Private mFC As FileCopier = Nothing
    Private mLayoutTempPaths As List(Of String)

#End Region

#Region "Inner Classes"


    Private Class ContentFile
        Public Name As String = ""
        Public Type As String = ""

        Public Sub New(ByVal name As String, ByVal type As String)
            Me.Name = name
            Me.Type = type
        End Sub
    End Class

    ' Define an object to wrap the items in the combobox
    Private Class cbItem
        Public Text As String = ""
        Public Value As String = ""

        ' Add a ToString method so it prints a pretty label in the UI
        Public Overrides Function ToString() As String
            Return Text
        End Function

        Public Sub New(ByVal cbText As String, ByVal cbValue As String)
            Text = cbText
            Value = cbValue
        End Sub
    End Class
#End Region

#Region "Dialog operations"

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DialogWebLoader_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' mbAllowClose is False while publishing. That blocks every close, including the title bar
        ' button.
        If mbAllowClose = False Then
            e.Cancel = True
            Return
        End If
        'Check if we need to save the schedule
        Dim curWLPStr As String = GetWLP().Serialize
        ' savedWLPStr is the serialized form of the last saved or loaded project, so this is a
        ' plain string comparison with whatever Serialize produces now.
        If curWLPStr <> savedWLPStr Then
            'We have changed data to save
            If CodeProject.Dialog.MsgBox.Show("Save current changes?", "", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                If tbProjectFile.Text.Length <> 0 Then
                    If SaveProjectFile(tbProjectFile.Text) = False Then
                        ' Setting e.Cancel keeps the dialog open when saving fails or Save As is
                        ' dismissed. Answering No closes the dialog and drops the changes.
                        e.Cancel = True
                    End If
                Else
                    If SaveAs() = False Then
                        e.Cancel = True
                    End If
                End If
            End If
        End If
    End Sub

#End Region

    Private Sub btnSelectFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectFolder.Click
        Dim dlg As New FolderBrowserDialog
        dlg.ShowNewFolderButton = True
        dlg.Description = "Files will be copied from player to the selected folder."
        If CodeProject.Dialog.DlgBox.ShowDialog(dlg) = DialogResult.OK Then
            tbOutputFolder.Text = dlg.SelectedPath
        End If
    End Sub

    Private Sub DialogWebLoader_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        mDT = New DTWebLoaderSchedule
        mDGV = New DGVWebLoaderSchedules(DataGridView1, mDT)
        ' Dock None keeps the grid at its designer position and size.
        mDGV.DGV.Dock = DockStyle.None
        AddHandler mDGV.EditEvent, AddressOf ScheduleEditEvent
        AddHandler mDGV.DeleteEvent, AddressOf ScheduleDeleteEvent
        AddHandler mDGV.CopyEvent, AddressOf ScheduleCopyEvent

        ProgressBar1.Value = 0

        FillDefaultPLList()
        FillDefaultLayoutList()

        ' A caller may set tbProjectFile before the dialog is shown. If that file fails to open,
        ' the path fields are cleared.
        If tbProjectFile.Text <> "" Then
            If OpenProjectFile(tbProjectFile.Text) = False Then
                'Could not open project file
                tbProjectFile.Text = ""
                tbOutputFolder.Text = ""
                tbWebFolderURL.Text = ""
            End If
        Else
            'Start a new project
            NewProject()
        End If
        ' Binding starts only after the rows are in place.
        mDGV.StartDataBinding()
    End Sub

    Private Sub FillDefaultPLList()
        Dim DM As DataManagerQS = Main.DataManager
        cbDefaultPL.Items.Clear()
        cbDefaultPL.Items.Add(New cbItem("<none>", "<none>"))
        For Each R As DataRow In DM.DataTablePlaylistInfo.Table.Rows
            Dim fname As String = CStr(DM.DataTablePlaylistInfo.GetData(R, DTPlaylistInfo.cIndex.playlist_name, "?"))
            Dim desc As String = CStr(DM.DataTablePlaylistInfo.GetData(R, DTPlaylistInfo.cIndex.description, ""))

            'Prepend the description to the filename
            If desc.Length <> 0 Then
                desc = fname & " - " & desc
            Else
                desc = fname
            End If
            cbDefaultPL.Items.Add(New cbItem(desc, fname))
        Next
        If cbDefaultPL.Items.Count Then
            cbDefaultPL.SelectedIndex = 0
        End If
    End Sub

    Private Sub FillDefaultLayoutList()
        Dim DM As DataManagerQS = Main.DataManager
        cbDefaultLayout.Items.Clear()
        cbDefaultLayout.Items.Add(New cbItem("<none>", "<none>"))
        For Each R As DataRow In DM.DataTableTemplateInfo.Table.Rows
            Dim fname As String = CStr(DM.DataTableTemplateInfo.GetData(R, DTTemplateInfo.cIndex.template_name, "?"))
            Dim desc As String = CStr(DM.DataTableTemplateInfo.GetData(R, DTTemplateInfo.cIndex.description, ""))

            'Prepend the description to the filename
            If desc.Length <> 0 Then
                desc = fname & " - " & desc
            Else
                desc = fname
            End If
            cbDefaultLayout.Items.Add(New cbItem(desc, fname))
        Next
        If cbDefaultLayout.Items.Count Then
            cbDefaultLayout.SelectedIndex = 0
        End If
    End Sub

#Region "Schedule DGV functions"

    Private Sub btnNewSchedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewSchedule.Click
        Dim wlps As New WLPSchedule()

    End Sub

    Private Sub btnPublish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPublish.Click

        'Check the output directory
        If tbOutputFolder.Text.Length Then
            If IO.Directory.Exists(tbOutputFolder.Text) = False Then
                CodeProject.Dialog.MsgBox.Show("Please select an existing output folder.", "")
                Return
            End If
        Else
            CodeProject.Dialog.MsgBox.Show("Please select a valid output folder.", "")
            Return
        End If
        ' Every return in DoPublish before the copy starts calls EnableItems(True), and after the
        ' copy starts CopyComplete does it. Any new early return must do the same, or the dialog
        ' stays locked and cannot be closed.
        EnableItems(False)

        DoPublish(tbOutputFolder.Text)

    End Sub

#End Region

#Region "Project file operations"

    Private Function OpenProjectFile(ByVal fname As String) As Boolean
        Dim errmsg As String = ""
        Dim str As String = FileUtils.FileToString(fname, errmsg)
        ' A read failure and an empty file both give an empty string and are reported the same
        ' way.
        If str.Length = 0 Then
            CodeProject.Dialog.MsgBox.Show("Unable to open: " & fname, "")
            Return False
        End If
        Dim wlp As WebLoaderProject = WebLoaderProject.DeSerialize(str)
        If IsNothing(wlp) Then
            CodeProject.Dialog.MsgBox.Show("Invalid project file: " & fname, "")
            Return False
        End If
        tbOutputFolder.Text = wlp.ouput_folder
        tbWebFolderURL.Text = wlp.url_to_web_folder
        If wlp.default_pl.Length = 0 Then
            cbDefaultPL.SelectedIndex = 0
        Else
            'Select the default playlist per the file
            Dim notFound As Boolean = True
            For Each item As cbItem In cbDefaultPL.Items
                If item.Value = wlp.default_pl Then
                    cbDefaultPL.SelectedItem = item
                    notFound = False
                    Exit For
                End If
            Next
            If notFound Then
                'We didn't find the default, so select the first item in the list
                CodeProject.Dialog.MsgBox.Show("Default playlist not found: " & wlp.default_pl, "")
                cbDefaultPL.SelectedIndex = 0
            End If
        End If

        If wlp.default_layout.Length = 0 Then
            cbDefaultLayout.SelectedIndex = 0
        Else
            'Select the default layout per the file
            Dim notFound As Boolean = True
            For Each item As cbItem In cbDefaultLayout.Items
                If item.Value = wlp.default_layout Then
                    cbDefaultLayout.SelectedItem = item
                    notFound = False
                    Exit For
                End If
            Next
            If notFound Then
                'We didn't find the default, so select the first item in the list
                CodeProject.Dialog.MsgBox.Show("Default layout not found: " & wlp.default_layout, "")
                cbDefaultLayout.SelectedIndex = 0
            End If
        End If

        'Fill the schedule datatable and update the datagridview control
        mDT.Table.Rows.Clear()
        mDT.Table.AcceptChanges()
        For Each wlps As WLPSchedule In wlp.schedules
            Dim R As DataRow = mDT.Table.NewRow
            SetScheduleRow(R, wlps)
            mDT.Table.Rows.Add(R)
            mDT.Table.AcceptChanges()
        Next

        ' The serialized form of the loaded project becomes the baseline for the unsaved-changes check.
        Me.savedWLPStr = GetWLP().Serialize()
        Return True
    End Function

    ''' <summary>
    ''' schedule_data holds the whole serialized schedule, and the other columns are display
    ''' copies. GetWLP, edit and copy rebuild schedules only from schedule_data, so a change must
    ''' be written there to reach the saved project or the publish.
    ''' </summary>
    Private Function SetScheduleRow(ByRef row As DataRow, ByVal wlps As WLPSchedule) As DataRow
        mDT.SetData(row, CInt(DTWebLoaderSchedule.cIndex.playlist_name), wlps.playlist_name)
        mDT.SetData(row, CInt(DTWebLoaderSchedule.cIndex.layout_name), wlps.layout_name)
        mDT.SetData(row, CInt(DTWebLoaderSchedule.cIndex.start_date), wlps.start_time)
        mDT.SetData(row, CInt(DTWebLoaderSchedule.cIndex.stop_date), wlps.end_time)
        mDT.SetData(row, CInt(DTWebLoaderSchedule.cIndex.days), wlps.MakeEnabledDaysString())
        mDT.SetData(row, CInt(DTWebLoaderSchedule.cIndex.schedule_data), wlps.Serialize)
        Return row
    End Function

    Private Sub ScheduleEditEvent(ByVal row As DataRow)
        Dim wlps As WLPSchedule = WLPSchedule.DeSerialize(CStr(mDT.GetData(row, CInt(DTWebLoaderSchedule.cIndex.schedule_data), Nothing)))
        If IsNothing(wlps) Then
            CodeProject.Dialog.MsgBox.Show("Error reading schedule data", "")
            Return
        End If
        Dim editWlps As New WLPSchedule()

    End Sub

    Private Sub ScheduleDeleteEvent(ByVal row As DataRow)
        ' Delete only marks the row, and AcceptChanges then removes it from Rows. Without that,
        ' GetWLP would walk a row in Deleted state, and reading its fields throws
        ' DeletedRowInaccessibleException.
        row.Delete()
        mDT.Table.AcceptChanges()
    End Sub

    Private Sub ScheduleCopyEvent(ByVal row As DataRow)
        Dim wlps As WLPSchedule = WLPSchedule.DeSerialize(CStr(mDT.GetData(row, CInt(DTWebLoaderSchedule.cIndex.schedule_data), Nothing)))
        If IsNothing(wlps) Then
            CodeProject.Dialog.MsgBox.Show("Error reading schedule data", "")
            Return
        End If
        'Add a copy of this one
        Dim R As DataRow = mDT.Table.NewRow()
        SetScheduleRow(R, wlps)
        mDT.Table.Rows.Add(R)
        mDT.Table.AcceptChanges()

    End Sub

#Region "Menu operations"

    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        Dim dlg As New OpenFileDialog
        dlg.Filter = "Web Loader Project File (*.xml)|*.xml"
        If dlg.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Return
        End If

        If OpenProjectFile(dlg.FileName) Then
            'Got a new Project file
            tbProjectFile.Text = dlg.FileName
        End If
    End Sub

    Private Sub NewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click
        'Check if we need to save the schedule
        Dim wlp As WebLoaderProject = GetWLP()
        If Not IsNothing(wlp) Then
            Dim curWLPStr As String = wlp.Serialize()
            If savedWLPStr <> curWLPStr Then
                If CodeProject.Dialog.MsgBox.Show("Save current changes?", "", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                    If tbProjectFile.Text.Length <> 0 Then
                        If SaveProjectFile(tbProjectFile.Text) = False Then
                            Return
                        End If
                    Else
                        If SaveAs() = False Then
                            Return
                        End If
                    End If
                End If
            End If
        End If
        NewProject()
    End Sub

    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        If tbProjectFile.Text.Length <> 0 Then
            SaveProjectFile(tbProjectFile.Text)
        Else
            SaveAs()
        End If
    End Sub

    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        SaveAs()
    End Sub

    Private Function SaveAs() As Boolean
        Dim dlg As New SaveFileDialog
        dlg.Filter = "Web Loader Project File (*.xml)|*.xml"
        If dlg.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Return False
        End If
        ' tbProjectFile changes only on a successful save. Returns False when the dialog is
        ' cancelled or the write fails.
        If SaveProjectFile(dlg.FileName) Then
            'Saved file to a new name
            tbProjectFile.Text = dlg.FileName
        Else
            Return False
        End If
        Return True
    End Function

    Private Function SaveProjectFile(ByVal fname As String) As Boolean
        Dim wlp As WebLoaderProject = GetWLP()
        If IsNothing(wlp) Then
            CodeProject.Dialog.MsgBox.Show("Error reading schedule data", "")
            Return False
        End If
        Dim str As String = wlp.Serialize()
        If str.Length = 0 Then
            CodeProject.Dialog.MsgBox.Show("Error saving data", "")
            Return False
        End If
        Dim errmsg As String = ""
        If FileUtils.StringToFile(str, fname, errmsg) = False Then
            CodeProject.Dialog.MsgBox.Show("Failed to save: " & fname, "")
            Return False
        End If
        ' The baseline moves only after the file is written, so a failed save still counts as
        ' unsaved.
        savedWLPStr = str
        Return True
    End Function


#End Region

    Private Sub NewProject()
        tbProjectFile.Text = ""
        tbOutputFolder.Text = ""
        tbWebFolderURL.Text = ""
        cbDefaultLayout.SelectedIndex = 0
        cbDefaultPL.SelectedIndex = 0

        'Clear the schedule dgv control
        mDT.Table.Rows.Clear()
        mDT.Table.AcceptChanges()

        'Get the string representation of the project for saving
        Dim wlp As WebLoaderProject = GetWLP()
        ' The serialized form of the empty project is the baseline, so closing an untouched new
        ' project does not prompt.
        savedWLPStr = wlp.Serialize()
    End Sub

    ''' <summary>
    ''' Builds a project from the current controls and rows. Returns Nothing if any row's schedule
    ''' fails to deserialize, so one bad row voids the whole project. Both combo boxes must have a
    ''' selected cbItem; the fill methods always leave index 0 selected.
    ''' </summary>
    Private Function GetWLP() As WebLoaderProject

        'Prepare a WebLoaderProject object
        Dim wlp As New WebLoaderProject
        wlp.ouput_folder = tbOutputFolder.Text
        wlp.url_to_web_folder = tbWebFolderURL.Text
        Dim item As cbItem = CType(cbDefaultPL.SelectedItem, cbItem)
        wlp.default_pl = item.Value
        item = CType(cbDefaultLayout.SelectedItem, cbItem)
        wlp.default_layout = item.Value

        For Each R As DataRow In mDT.Table.Rows
            Dim wlps As WLPSchedule = WLPSchedule.DeSerialize(CStr(mDT.GetData(R, CInt(DTWebLoaderSchedule.cIndex.schedule_data), Nothing)))
            If IsNothing(wlps) Then
                Return Nothing
            End If
            wlp.schedules.Add(wlps)
        Next
        Return wlp
    End Function

#End Region

#Region "Publish functions"

    ''' <summary>
    ''' Builds the content tree from the project and writes content.xml, command.txt and USB.CONF to
    ''' DestDir. It then starts an asynchronous media copy. The three files are written before the
    ''' error list is checked, so they remain in DestDir even when the publish stops there.
    ''' Temporary folders in mLayoutTempPaths are deleted on every exit path.
    ''' </summary>
    Public Sub DoPublish(ByVal DestDir As String)

        Dim ErrList As New List(Of String)
        Dim errmsg As String = ""

        Dim wlp As WebLoaderProject = GetWLP()

        ' Create a new content tree
        Dim content_xml As New CelabsAPI.content("", "QS600", False)

        ' Create playlist and layout lists here. We will produce names that include
        '   extra information, but the files are just names. This field works as both
        '   names and indexes into this array. We keep him in the order added to facilitate
        '   direct access using index numbers.
        Dim playlist_list As New List(Of String)
        Dim layout_list As New List(Of String)

        'Get a list of files to be copied
        Dim filesToCopy As New List(Of String)

        ' Save a list of temporary directories created, so we can delete them at the end.
        mLayoutTempPaths = New List(Of String)

        'Add a playlist for the default
        If wlp.default_pl.Length <> 0 AndAlso wlp.default_pl <> "<none>" Then
            ' The default goes in first so it sits at index 0. The Contains checks below keep each
            ' name once, so IndexOf later finds a single position for each name.
            playlist_list.Add(wlp.default_pl)
        End If
        If wlp.default_layout.Length <> 0 AndAlso wlp.default_layout <> "<none>" Then
            layout_list.Add(wlp.default_layout)
        End If

        'Add playlists from the schedule
        For Each sched As WLPSchedule In wlp.schedules
            If sched.playlist_name.Length <> 0 AndAlso sched.playlist_name <> "<none>" Then
                If playlist_list.Contains(sched.playlist_name) = False Then
                    playlist_list.Add(sched.playlist_name)
                End If
            End If
            If sched.layout_name.Length <> 0 AndAlso sched.layout_name <> "<none>" Then
                If layout_list.Contains(sched.layout_name) = False Then
                    layout_list.Add(sched.layout_name)
                End If
            End If
        Next

        ' Build the list of playlists
        ' First default, then rest sequentially - avoids duplicates
        Dim DM As DataManagerQS = Main.DataManager
        Dim dtMedia As DTMedia = DM.DataTableMedia
        Dim dtImages As DTImages = DM.DataTableImages
        Dim dtChan As DTChannelInfo = DM.DataTableChannelInfo

        'Add playlists
        ' Add server at top of file - assume single server zero (only for now)
        content_xml.servers = New content_server_element
        ' A single server with id 0. The "$CCMSERVER$/$FILE$" text is written into content.xml as
        ' is, with no substitution here.
        content_xml.servers.server_items.Add(New server_item_element(0, "$CCMSERVER$/$FILE$"))

        Dim iPlaylistCNTR As Integer = 0
        For Each PLName As String In playlist_list

            ' Get Playlist row
            Dim DTPlayInfo As DTPlaylistInfo = DM.DataTablePlaylistInfo
            ' Rows.Find searches the table's primary key, here matched against the playlist name.
            ' It throws MissingPrimaryKeyException if the table has no primary key.
            Dim rowPlayList As DataRow = DTPlayInfo.Table.Rows.Find(PLName)
            Dim pl As New PlayListObj
            Dim filename As String = ""
            Dim fnamekey As Integer = 0


            ' If null skip this row
            If Not IsNothing(rowPlayList) Then

                ' Element for Playlist
                Dim playlist_element As New content_playlist_element(iPlaylistCNTR, PLName)

                iPlaylistCNTR += 1

                ' Read the playlist object from the playlist row
                Dim strPlayListData As String = CStr(DTPlayInfo.GetData(rowPlayList, 2, ""))

                If (strPlayListData.Length <> 0) Then
                    pl = PlayListObj.DeSerialize(strPlayListData)

                    For iCntr As Integer = 0 To pl.PlayList.Count - 1

                        If (pl.PlayList(iCntr).Type = PlaylistItem.PlaylistItemType.pliImage) Then
                            filename = pl.PlayList(iCntr).FileName
                            'Lookup the filename to see if it is a new filename
                            Dim rowImages As DataRow = dtImages.Table.Rows.Find(filename)

                            If Not IsNothing(rowImages) Then
                                filename = CStr(dtMedia.GetData(rowImages, DTMedia.cIndex.file_path, filename))
                                'Add the file to be copied
                                If AddFileToContent(content_xml, "img", filename, fnamekey, errmsg) Then

                                    If filesToCopy.Contains(filename) = False Then
                                        filesToCopy.Add(filename)
                                    End If
                                    'Add the individual play list item here
                                    Dim plitem As New pl_item_element("img", fnamekey, pl.PlayList(iCntr).Duration)
                                    playlist_element.pl_items.Add(plitem)
                                End If
                            Else
                                'Just skip this file and continue
                            End If
                            '-----------End Image Playlist Item ------
                        ElseIf pl.PlayList(iCntr).Type = PlaylistItem.PlaylistItemType.pliVideo Then
                            filename = pl.PlayList(iCntr).FileName

                            'Does the media exist?
                            Dim rowMedia As DataRow = dtMedia.Table.Rows.Find(filename)
                            If Not IsNothing(rowMedia) Then
                                filename = CStr(dtMedia.GetData(rowMedia, DTMedia.cIndex.file_path, filename))

                                'Add the file to be copied
                                If AddFileToContent(content_xml, "vid", filename, fnamekey, errmsg) = True Then
                                    If filesToCopy.Contains(filename) = False Then
                                        filesToCopy.Add(filename)
                                    End If
                                    'Add the individual play list item here
                                    Dim plitem As New pl_item_element("vid", fnamekey, -1)
                                    playlist_element.pl_items.Add(plitem)
                                Else
                                    'can't find file to add
                                    ErrList.Add("File not found: " & filename)
                                End If
                            Else
                                ErrList.Add("File no longer available: " & filename)
                            End If
                        ElseIf pl.PlayList(iCntr).Type = PlaylistItem.PlaylistItemType.pliChannelTuner Then
                            ErrList.Add("Channel types not currently supported  in playlist: " & PLName)
                        End If

                    Next
                Else
                    'No playlist data
                End If

                ' The element is added even when the row has no playlist data, giving a playlist
                ' with no items.
                content_xml.playlists.Add(playlist_element)

            Else
                ErrList.Add("Playlist not found: " & PLName)
            End If


        Next

        Dim layoutsCntr As Integer = 0

        'Add the layouts 
        For Each LName As String In layout_list

            Dim LTinfo As DTTemplateInfo = DM.DataTableTemplateInfo
            Dim rowLT As DataRow = LTinfo.Table.Rows.Find(LName)
            Dim layoutfilecntr As Integer = 0

            'Does the layout exist?
            If Not IsNothing(rowLT) Then

                Dim layout_element As New content_layout_element(layoutsCntr, LName)
                layoutsCntr += 1

                Dim layoutdata As String = CStr(LTinfo.GetData(rowLT, DTTemplateInfo.cIndex.template_data, ""))
                If (layoutdata.Length <> 0) Then
                    Dim layoutobj As LayoutCanvas = LayoutCanvas.DeSerialize(layoutdata)
                    If IsNothing(layoutobj) Then
                        ErrList.Add("Invalid layout: " & LName)
                    Else
                        'Get the media directory
                        'If there is video, then there is a directory sitting there
                        'Else create a based temp directory with no media during layout creation
                        Dim layzone As LayoutZone
                        Dim VZLW As LZVideoMP700 = Nothing

                        For layCntr As Integer = 0 To layoutobj.LayoutZones.Count() - 1
                            layzone = layoutobj.LayoutZones(layCntr)
                            'Filter on Regular Video Zones
                            If TypeOf layzone Is LZVideoMP700 Then
                                VZLW = CType(layzone, LZVideoMP700)
                                Exit For
                            End If
                        Next

                        'The output html file will be an intermediate file
                        Dim output_html_file As String = TempFolder.CreateEmptyRandomTempFolder(errmsg)
                        If output_html_file.Length <> 0 Then
                            mLayoutTempPaths.Add(output_html_file)
                            ErrList.Add("Failed to create layout: " & LName)
                        Else
                            ErrList.Add("Cannot create temporary folder for layout generation")
                            Continue For
                        End If

                    End If
                Else
                    ErrList.Add("No layout data: " & LName)
                End If

                content_xml.layouts.Add(layout_element)
            Else
                ErrList.Add("Layout not found: " & LName)
            End If

        Next

        'Add the schedules
        'Handle the case when <none> was selected for the default playlist
        'Set the default
        If wlp.default_pl.Length <> 0 AndAlso wlp.default_pl <> "<none>" Then
            ' These indexes are positions in playlist_list and layout_list. The element ids come
            ' from iPlaylistCNTR and layoutsCntr, which count only names found in the tables. The
            ' two agree only when every name was found. Any miss adds an error, and the publish
            ' then stops before copying media.
            content_xml.schedule.default_pindex = playlist_list.IndexOf(wlp.default_pl)
        End If
        If wlp.default_layout.Length <> 0 AndAlso wlp.default_layout <> "<none>" Then
            content_xml.schedule.default_lindex = layout_list.IndexOf(wlp.default_layout)
        End If

        For Each sched As WLPSchedule In wlp.schedules
            'Create a schedule_item_element
            Dim sched_item As New sched_item_element(-1, sched.start_time, sched.end_time)
            'Get the playlist index
            If sched.playlist_name.Length <> 0 AndAlso sched.playlist_name <> "<none>" Then
                sched_item.pindex = playlist_list.IndexOf(sched.playlist_name)
            Else
                sched_item.pindex = -1
            End If
            If sched.layout_name.Length <> 0 AndAlso sched.layout_name <> "<none>" Then
                sched_item.lindex = layout_list.IndexOf(sched.layout_name)
            Else
                sched_item.lindex = -1
            End If
            ' Day items are written only when daily_enabled is True. Otherwise the item carries
            ' only its start and end times.
            If sched.daily_enabled = True Then
                Dim listTL As List(Of WLPSchedule.TriggerLineObj) = New List(Of WLPSchedule.TriggerLineObj)
                If sched.GetAllTriggerLineObjectsForEnabledDays(True, listTL, errmsg) = True Then
                    For Each TLO As WLPSchedule.TriggerLineObj In listTL

                        Dim dayitem As New day_item_element()

                        'Convert the stuff
                        dayitem.day = day_item_element.DayNumberToString(TLO.Day)
                        ' Any non-zero OnMode is written as "on".
                        dayitem.mode = CStr(IIf(TLO.OnMode <> 0, "on", "off"))

                        ' Splits TLO.Seconds into hours and minutes for an "h:mm" time. 37800
                        ' gives hh 10, mm 30 and "10:30". 32400 gives "9:00" because hours are not
                        ' padded. Leftover seconds are dropped, so 37845 also gives "10:30".
                        Dim hh As Integer = TLO.Seconds \ 3600
                        Dim mm As Integer = (TLO.Seconds - hh * 3600) \ 60
                        dayitem.time = String.Format("{0}:{1:00}", hh, mm)

                        sched_item.day_items.Add(dayitem)
                    Next
                End If
            End If
            content_xml.schedule.sched_items.Add(sched_item)
        Next

        'Get the hash from the string
        Dim strMD5 As String = content_xml.Serialize()
        ' The hash is taken over the tree as serialized before id is set. The tree is serialized
        ' again below with the id in place. command.txt must be written after this line because it
        ' carries the same id.
        content_xml.id = MakeHexHash(strMD5)

        ' ---- We have a content file, prepare to copy it
        'Copy the content
        If FileUtils.StringToFile(content_xml.Serialize, DestDir & "\content.xml", errmsg) = False Then
            ErrList.Add("Unable to copy content.xml to output folder: " & DestDir)
        End If
        'Copy the command
        If FileUtils.StringToFile(String.Format("contentId,{0}{1}", content_xml.id, vbCrLf), DestDir & "\command.txt", errmsg) = False Then
            ErrList.Add("Unable to copy command.txt to output folder: " & DestDir)
        End If

        'Copy the USB.CONF
        If FileUtils.StringToFile(String.Format("callHomeAddress,{0}{1}callHomeInterval,900{2}", wlp.url_to_web_folder, vbCrLf, vbCrLf), DestDir & "\USB.CONF", errmsg) = False Then
            ErrList.Add("Unable to copy USB.CONF to output folder: " & DestDir)
        End If

        ' ---- Any errors on list?
        If ErrList.Count() Then
            EnableItems(True)
            Dim ErrListStr As String = ""
            For Each Err As String In ErrList
                ErrListStr += Err
                ErrListStr += vbCrLf
            Next
            DialogLongMessage.SetTitleAndMessage("Publish error!", ErrListStr)
            DialogLongMessage.ShowDialog()

            ' We may need to clean up temporary directories..
            For Each path As String In mLayoutTempPaths
                Util.DeleteDirAndSubDirs(path)
            Next
            Return
        End If

        'Check output directory existing or not empty?
        Dim PromptForDeleteAndContinue As Boolean = False
        Dim dirinfo As IO.DirectoryInfo = Nothing

        Try
            dirinfo = New IO.DirectoryInfo(DestDir)
            ' The folder was checked in btnPublish_Click, but it is checked again here. A missing
            ' folder, or any error reading it, ends the publish with a message. A non-empty folder
            ' needs OK, and matching files will be overwritten.
            If dirinfo.Exists Then
                If dirinfo.GetFiles.Length <> 0 OrElse dirinfo.GetDirectories.Length <> 0 Then
                    'Prompt the for overwrite
                    Dim result As DialogResult = CodeProject.Dialog.MsgBox.Show("Output folder is not empty! Click OK to overwrite any mathing files.", DestDir, MessageBoxButtons.OKCancel)
                    If result = Windows.Forms.DialogResult.Cancel Then
                        ' We may need to clean up temporary directories
                        For Each path As String In mLayoutTempPaths
                            Util.DeleteDirAndSubDirs(path)
                        Next
                        EnableItems(True)
                        Return
                    End If
                End If
            Else
                'does not exist.
                PromptForDeleteAndContinue = True
            End If
        Catch ex As Exception
            PromptForDeleteAndContinue = True
        End Try

        If PromptForDeleteAndContinue Then
            DialogLongMessage.SetTitleAndMessage("Publish error!", "Error reading ouput directory " & DestDir)
            DialogLongMessage.ShowDialog()
            ' We may need to clean up temporary directories
            For Each path As String In mLayoutTempPaths
                Util.DeleteDirAndSubDirs(path)
            Next
            EnableItems(True)
            Return
        End If

        'Create the FileCopier object here
        ' Start the file copy, reporting progress on the progress bar, and
        '   enabling the cancel button
        mFC = New FileCopier()
        ' Handlers are attached before DoCopy so no progress or completion event is missed. DoCopy
        ' returns at once, and the UI stays disabled until CopyComplete runs.
        AddHandler mFC.CopyComplete, AddressOf Me.CopyComplete
        AddHandler mFC.ProgressUpdate, AddressOf Me.UpdateProgress
        mFC.DoCopy(filesToCopy, DestDir)

        ' The Async.Copy should give us control back immediately, and we wait for
        '   the progress and completion messages to arrive..
        Return

    End Sub

    ''' <summary>
    ''' Lists only files directly under topdir\browser, not subfolders. Any exception returns False,
    ''' and fileList may already hold some entries by then.
    ''' </summary>
    Private Function GetLayoutFileList(ByVal topdir As String, ByRef fileList As List(Of String)) As Boolean
        Dim bsuccess As Boolean = False
        Try
            Dim di As New IO.DirectoryInfo(topdir & "\browser")
            For Each fi As IO.FileInfo In di.GetFiles("*.*", IO.SearchOption.TopDirectoryOnly)
                fileList.Add(fi.FullName)
            Next
            bsuccess = True
        Catch ex As Exception
        End Try
        Return bsuccess
    End Function

    ' Add a file to the content.xml tree if it is not present, and add the tree item index
    '   to the media list. Lastly, make sure we copy the file with all ohter media
    Private Function AddFileToContent(ByRef cnt As CelabsAPI.content, ByVal type As String, ByVal filefullname As String, ByRef findex As Integer, ByRef errmsg As String) As Boolean

        Dim PathLessFname As String = System.IO.Path.GetFileName(filefullname)
        Dim tempindex As Integer = 0

        ' Check to see if it is already in the list..
        For Each f As file_item_element In cnt.files.f_items
            ' Files are matched by name without path plus type. Two media files with the same name
            ' in different folders share one entry, and only the first is described. findex is the
            ' entry's position in f_items and is also the index given to its file_item_element, so
            ' f_items must only grow by appending here.
            If f.file = PathLessFname AndAlso f.type = type Then
                ' Yes, found the file in the unique list
                findex = tempindex
                Return True
            End If
            tempindex += 1
        Next

        ' Not in the list so far - check if it exists
        Dim fi1 As New System.IO.FileInfo(filefullname)
        If fi1.Exists = False Then
            errmsg = "File not found, " & filefullname
            Return False
        End If

        ' Get the index we are about to add this file to
        findex = tempindex

        ' Compute HTML key, if necessary, and pass to file element constructor
        If type = "html" Then
            Dim FileRead As Boolean = True
            Dim MD5Str As String = ""
            Dim fs As System.IO.FileStream = Nothing
            Try
                fs = New System.IO.FileStream(filefullname, System.IO.FileMode.Open)
                MD5Str = CelabsAPI.MD5Sum.FromFileStream(fs)
                ' Truncate the MD5Str to four characters
                MD5Str = MD5Str.Substring(0, 4)
            Catch ex As Exception
                FileRead = False
            End Try
            ' fs stays Nothing if the FileStream constructor throws. Otherwise it is closed
            ' whether or not hashing succeeded.
            If IsNothing(fs) = False Then
                fs.Close()
            End If

            ' Add the element 
            If FileRead Then
                ' CInt raises OverflowException for files longer than Integer.MaxValue bytes
                ' (about 2 GB), here and in the non-HTML branch, and nothing here catches it.
                cnt.files.f_items.Add(New file_item_element(findex, 0, type, PathLessFname, CInt(fi1.Length), "", MD5Str))
                ' End of HTML file handling
            Else
                Return False
            End If
        Else
            cnt.files.f_items.Add(New file_item_element(findex, 0, type, PathLessFname, CInt(fi1.Length), ""))
            ' End of non-HTML file handling
        End If


        Return True
    End Function


    ''' <summary>
    ''' Returns the MD5 of strData as hex text, so the same content tree always gives the same id.
    ''' </summary>
    Public Function MakeHexHash(ByVal strData As String) As String
        Dim hash As New EncryptionClassLibrary.Encryption.Hash(EncryptionClassLibrary.Encryption.Hash.Provider.MD5)
        Dim data As New EncryptionClassLibrary.Encryption.Data(strData)
        Return hash.Calculate(data).Hex
    End Function

    Private Delegate Sub UpdateProgressDelegate(ByVal filename As String, ByVal totalPercent As Integer, ByVal filePercent As Integer)
    Public Sub UpdateProgress(ByVal filename As String, ByVal totalPercent As Integer, ByVal filePercent As Integer)
        ' Copier events can arrive on another thread, and controls may only be touched on the UI
        ' thread. Invoke waits until the UI thread has run the call. totalPercent must stay within
        ' the bar's Minimum and Maximum (0 to 100 by default), or setting Value throws
        ' ArgumentOutOfRangeException.
        If Me.InvokeRequired Then
            Me.Invoke(New UpdateProgressDelegate(AddressOf UpdateProgress), filename, totalPercent, filePercent)
            Return
        End If

        ' Report total percentage done via progress bar

        ProgressBar1.Value = totalPercent

    End Sub

    Private Delegate Sub CopyCompleteDelegate(ByVal success As Boolean, ByVal errlist As List(Of String))
    Public Sub CopyComplete(ByVal success As Boolean, ByVal errlist As List(Of String))
        ' Marshalled to the UI thread like UpdateProgress. errlist is read only when success is
        ' False.
        If Me.InvokeRequired Then
            Me.Invoke(New CopyCompleteDelegate(AddressOf CopyComplete), success, errlist)
            Return
        End If
        ' Reenable the UI
        EnableItems(True)

        If Not success Then
            Dim s As String = ""
            For Each str As String In errlist
                s = s & str
                s = s & vbCrLf
            Next
            DialogLongMessage.SetTitleAndMessage("Publish error!", s)
            DialogLongMessage.ShowDialog()
        Else
            CodeProject.Dialog.MsgBox.Show("Published succeeded!", "")
        End If

        ' Clean up the temporary directories
        For Each path As String In mLayoutTempPaths
            Util.DeleteDirAndSubDirs(path)
        Next

    End Sub

    ''' <summary>
    ''' Locks or unlocks the dialog around a publish. Cancel Publish is enabled only while the other
    ''' controls are disabled.
    ''' </summary>
    Private Sub EnableItems(ByVal enable As Boolean)
        ' flag to cancel the dialog close by system buttons
        mbAllowClose = enable
        btnPublish.Enabled = enable
        btnCancelPublish.Enabled = Not enable
        btnNewSchedule.Enabled = enable
        cbDefaultPL.Enabled = enable
        cbDefaultLayout.Enabled = enable
        tbOutputFolder.Enabled = enable
        tbWebFolderURL.Enabled = enable
        Cancel_Button.Enabled = enable
        btnSelectFolder.Enabled = enable
        DataGridView1.Enabled = enable
    End Sub

    Private Sub btnCancelPublish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelPublish.Click
        ' Cancel the current publish
        If Not IsNothing(mFC) Then
            mFC.Cancel()
        End If

    End Sub
#End Region

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
    End Sub
End Class
