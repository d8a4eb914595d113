' A user control that shows the selected player's state and sends playlist, layout and schedule
' loads or stop requests to the players chosen in the player table. The constructor subscribes to
' events on Main. InitializePanel first builds the blank fullscreen preview bitmap and then fills
' the playlist, layout and schedule combo boxes. UpdatePlayer runs on each player selection
' change: it sets which controls are enabled, records the active MAC and IP, and fills the status
' labels. Playlist and layout combo entries show "name - description". Actions recover the key
' name from that text: for playlists by cutting at the separator, for layouts through the item's
' Value.
Imports System.Windows.Forms
Imports LayoutLib.LayoutGraphicsPanel

Public Class UCPlayerMain

  ''' <summary>
  ''' Set only by UpdatePlayer and read by the status button. It stays empty until the first
  ''' selection change. The disabled branch clears only the IP, so this keeps whatever MAC was
  ''' passed in.
  ''' </summary>
  Private mActiveMacAddr As String = ""
  Private mActiveIPAddr As String = ""

  Public ReadOnly Property ActiveMACAddress() As String
    Get
      Return mActiveMacAddr
    End Get
  End Property

  Public ReadOnly Property ActiveIPAddress() As String
    Get
      Return mActiveIPAddr
    End Get
  End Property

  ' Wrapper class to store both text and value in hashtables
  Private Class cbLayoutItem
    ''' <summary>
    ''' Text is the "name - description" string the combo box displays through ToString. Value holds
    ''' the bare layout name used for loading, publishing and picking. previewImg is drawn in the
    ''' preview panel when the item is selected.
    ''' </summary>
    Public Text As String = ""
    Public Value As String = ""
    Public previewImg As Bitmap

    Public Overrides Function ToString() As String
      Return Text
    End Function

    Public Sub New(ByVal cbText As String, ByVal cbValue As String, ByVal pimg As Bitmap)
      Text = cbText
      Value = cbValue
      previewImg = pimg
    End Sub

  End Class

  ' Specialized IComparer, comparing two cblayoutItem instances by display string.
  ' Sort the layouts by name.
  Private Class LayoutItemComparer
    Implements IComparer(Of cbLayoutItem)

    ''' <summary>
    ''' Orders items by display text with String.Compare's default culture-sensitive, case-sensitive
    ''' rules. For example, "Lobby - Main" sorts before "Menu".
    ''' </summary>
    Public Function Compare(ByVal li1 As cbLayoutItem, ByVal li2 As cbLayoutItem) As Integer Implements IComparer(Of cbLayoutItem).Compare
      Return String.Compare(li1.Text, li2.Text)
    End Function

  End Class

  ''' <summary>
  ''' Main here is the form's default instance. When it raises DataInitialized, InitializePanel
  ''' builds fscreenPreview before the template list is filled; the fullscreen entry depends on that
  ''' bitmap.
  ''' </summary>
  Public Sub New()
    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    AddHandler Main.DataInitialized, AddressOf Me.InitializePanel
    AddHandler Main.SelectedPlayerChanged, AddressOf Me.UpdatePlayer
    AddHandler Main.PlaylistInfoTableChanged, AddressOf Me.PlaylistInfoTableChanged
    AddHandler Main.TemplateInfoTableChanged, AddressOf Me.TemplateInfoTableChanged
    AddHandler Main.ScheduleInfoTableChanged, AddressOf Me.ScheduleInfoTableChanged
  End Sub

  Private Sub btnLoadPlayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLoadPlayer.Click
    Dim players As List(Of PlayerObj) = Me.UcPlayerTable1.GetSelectedPlayers()
    Dim pt As New PlayerTNET300()
    pt.Initialize("", CInt(My.Settings.httpServerPort))

    Dim playlist As String = GetPLNameFromFriendlyName(cboxPlaylist.Text)

    Dim item As cbLayoutItem = cboxTemplate.SelectedItem
    Dim layout As String = item.Value

    pt.LoadPlay(players, playlist, layout)

  End Sub

  ''' <summary>
  ''' Uses the active MAC recorded by UpdatePlayer rather than the table's current multi-selection.
  ''' </summary>
  Private Sub btnPlayerStatus_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPlayerStatus.Click
    Dim pobj As PlayerObj = PlayerDataObj.Instance.GetPlayerObj(mActiveMacAddr)
    Dim ptn300 As New PlayerTNET300()
    ptn300.FileManager(pobj)
  End Sub

  ''' <summary>
  ''' Both stop buttons share this handler and act on every player currently selected in the table.
  ''' </summary>
  Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click, btn_Stop2.Click
    Dim players As List(Of PlayerObj) = Me.UcPlayerTable1.GetSelectedPlayers
    Dim pt As New PlayerTNET300()
    pt.Initialize("", CInt(My.Settings.httpServerPort))
    pt.StopPlayer(players)
  End Sub

  ' Initialization
  Dim fscreenPreview As Bitmap = Nothing
  ''' <summary>
  ''' The 160x90 black bitmap becomes the preview for the "Fullscreen (no layout)" entry. It has to
  ''' exist before TemplateInfoTableChanged runs, which is why the three table refreshes come after
  ''' it.
  ''' </summary>
  Public Sub InitializePanel(ByVal dm As DataManagerQS)
    Dim lgp As New LayoutLib.LayoutGraphicsPanel(160, 90)
    fscreenPreview = lgp.GenerateBitmapImage(160, 90, Color.Black)

    PlaylistInfoTableChanged()
    TemplateInfoTableChanged()
    ScheduleInfoTableChanged()

  End Sub


  ''' <summary>
  ''' With multiEnabled, all load, stop and pick controls are enabled whatever enabled says, except
  ''' the status button, which needs one active player. For example, multiEnabled=True and
  ''' enabled=False enables loading for the group but leaves status disabled. Without multiEnabled,
  ''' every control follows enabled.
  ''' </summary>
  Private Sub UpdatePlayer(ByVal enabled As Boolean, ByVal macAddr As String, ByVal ip As String, _
                           ByVal player_name As String, ByVal multiEnabled As Boolean)
    If multiEnabled Then
      Me.btnLoadPlayer.Enabled = True
      Me.btnStop.Enabled = True
      Me.btnPlayerStatus.Enabled = enabled
      Me.cboxPlaylist.Enabled = True
      Me.cboxTemplate.Enabled = True
      Me.btnPickLayout.Enabled = True
      Me.btnPickPlaylist.Enabled = True
      Me.lbPlayList.Enabled = True
      Me.btn_Stop2.Enabled = True
      Me.btnLoadedSchedule.Enabled = True
      Me.cbSchedules.Enabled = True

    Else
      Me.btnLoadPlayer.Enabled = enabled
      Me.btnStop.Enabled = enabled
      Me.btnPlayerStatus.Enabled = enabled
      Me.cboxPlaylist.Enabled = enabled
      Me.cboxTemplate.Enabled = enabled
      Me.btnPickLayout.Enabled = enabled
      Me.btnPickPlaylist.Enabled = enabled
      Me.lbPlayList.Enabled = enabled
      Me.btn_Stop2.Enabled = enabled
      Me.btnLoadedSchedule.Enabled = enabled
      Me.cbSchedules.Enabled = enabled
    End If

    txtPlayerID.Text = macAddr
    txtPlayerName.Text = player_name

    mActiveMacAddr = macAddr
    mActiveIPAddr = ip
    If enabled Then
      Dim status As PlayerStatusObj.StatusItem = PlayerStatusObj.Instance().GetStatusItem(macAddr)
      Me.lblCurrentTemplate.Text = status.template
      Me.lblCurrentVideo.Text = status.video
      Me.lblCurrentSchedule.Text = status.schedule
      Me.lblCurrentSchedulePL.Text = status.schedule_pl
      Me.lblCurrentScheduleLayout.Text = status.schedule_layout

      If status.schedule.Length <> 0 AndAlso status.schedule <> "<none>" Then
        FillLoadedPlayListAndTemplateForSchedule(status.schedule)
      Else
        FillLoadedPlayList(macAddr)
        FillLoadedLayout(macAddr)
        SetChangeStatus(macAddr)
      End If

    Else
      ' Resets every label to "..." and hides both out-of-date markers so nothing from the
      ' previous player stays on screen.
      Me.mActiveIPAddr = ""
      Me.txtPlayerID.Text = "..."
      Me.txtPlayerName.Text = "..."
      Me.lblCurrentTemplate.Text = "..."
      Me.lblCurrentVideo.Text = "..."
      Me.lblCurrentSchedule.Text = "..."
      Me.lblCurrentSchedulePL.Text = "..."
      Me.lblCurrentScheduleLayout.Text = "..."
      Me.lblLoadedPlaylist.Text = "..."
      Me.lblLoadedLayout.Text = "..."
      Me.lboxLastLoadedPlayList.Items.Clear()
      Me.lboxLastLoadedPlayList.Items.Add("...")
      Me.lblLoadedSchedule.Text = "..."
      SetPlaylistOutOfDate(False)
      SetLayoutOutOfDate(False)

    End If

  End Sub

  ''' <summary>
  ''' Lists the file names of the playlist last loaded on this player, or a single placeholder line
  ''' when that playlist has no items.
  ''' </summary>
  Private Sub FillLoadedPlayList(ByVal macAddr As String)
    Me.lboxLastLoadedPlayList.Items.Clear()
    Dim playObj As PlayListObj = PlayerDataObj.Instance().GetPlayListObj(macAddr)
    Me.lblLoadedPlaylist.Text = playObj.PlayListName
    If playObj.PlayList.Count = 0 Then
      Me.lboxLastLoadedPlayList.Items.Add("<empty play list>")
    Else
      For Each playlistItem As PlaylistItem In playObj.PlayList
        Dim displayText As String = playlistItem.FileName
        Me.lboxLastLoadedPlayList.Items.Add(displayText)
      Next
    End If
  End Sub

  Private Sub cboxPlaylist_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboxPlaylist.SelectedIndexChanged
    Dim plnamePart As String = GetPLNameFromFriendlyName(cboxPlaylist.Text)
    FillPlaylist(plnamePart)
  End Sub

  ''' <summary>
  ''' The playlist row is found by its key name, and column 2 holds the serialized playlist. With
  ''' insertFullNames, each item is used as a key into the media table, and a hit replaces it with
  ''' column 1 of the media row. An unknown playlist name yields a new empty PlayListObj.
  ''' </summary>
  Private Function GetPlayListObjFromPlaylistTable(ByVal playlist_name As String, ByVal insertFullNames As Boolean) As PlayListObj
    Dim playlistTable As DTPlaylistInfo = My.Forms.Main.DataManager.DataTablePlaylistInfo
    Dim rec As DataRow = playlistTable.Table.Rows.Find(playlist_name)
    If Not IsNothing(rec) Then
      Dim plobj As PlayListObj = PlayListObj.DeSerialize(CStr(playlistTable.GetData(rec, 2, "")))
      If insertFullNames Then
        ' For all the items in the play list ... lookup the media and fill in the full name 
        Dim mediaTable As DTMedia = My.Forms.Main.DataManager.DataTableMedia

        For i As Integer = 0 To plobj.PlayList.Count - 1
          Dim mr As DataRow = mediaTable.Table.Rows.Find(plobj.PlayList.Item(i))
          If Not IsNothing(mr) Then
            plobj.PlayList.Item(i) = CType(mr(1), PlaylistItem)
          End If
        Next
      End If
      Return plobj
    Else
      Return New PlayListObj()
    End If
  End Function

  ' Called when player playlist table is changed
  Public Sub PlaylistInfoTableChanged()

    ' The displayed text is saved before Clear so the same entry can be selected again after the
    ' rebuild.
    Dim sPrevSelectedPlaylist As String = cboxPlaylist.Text

    cboxPlaylist.Items.Clear()

    Dim lcbItems As List(Of String) = New List(Of String)
    For Each rec As DataRow In My.Forms.Main.DataManager.DataTablePlaylistInfo.Table.Rows
      Dim friendlyName As String = MakeFriendlyPLName(My.Forms.Main.DataManager.DataTablePlaylistInfo, rec)
      lcbItems.Add(friendlyName)
    Next

    ' Sort the items in the list, insert "none"
    lcbItems.Sort()
    lcbItems.Insert(0, "<none>")

    ' Add to comboboxes.

    cboxPlaylist.Items.AddRange(lcbItems.ToArray())

    'Default item is (none)
    cboxPlaylist.SelectedIndex = 0

    ' Select previously selected item
    If sPrevSelectedPlaylist.Length <> 0 Then
      If cboxPlaylist.Items.Contains(sPrevSelectedPlaylist) Then
        cboxPlaylist.SelectedItem = sPrevSelectedPlaylist
      ElseIf My.Forms.Main.DataManager.DataTablePlaylistInfo.Table.Rows.Count > 0 Then
        cboxPlaylist.SelectedIndex = 1
      End If
    ElseIf My.Forms.Main.DataManager.DataTablePlaylistInfo.Table.Rows.Count > 0 Then
      cboxPlaylist.SelectedIndex = 1
    End If

    ' Fills the list box from the final selection. The SelectedIndex assignments above also fire
    ' the change handler, so the list can be filled more than once.
    Dim plnamePart As String = GetPLNameFromFriendlyName(cboxPlaylist.Text)
    FillPlaylist(plnamePart)

  End Sub

  Private Sub FillPlaylist(ByVal plname As String)
    Me.lbPlayList.Items.Clear()

    Dim pl As PlayListObj
    Dim rec As DataRow = My.Forms.Main.DataManager.DataTablePlaylistInfo.Table.Rows.Find(plname)
    If Not IsNothing(rec) Then
      pl = PlayListObj.DeSerialize(CStr(My.Forms.Main.DataManager.DataTablePlaylistInfo.GetData(rec, 2, "")))
    Else
      pl = New PlayListObj()
    End If

    If pl.PlayList.Count <> 0 Then
      For Each playlistItem As PlaylistItem In pl.PlayList
        Dim displayText As String = playlistItem.FileName
        Me.lbPlayList.Items.Add(displayText)
      Next
    Else
      Me.lbPlayList.Items.Add("<empty play list>")
    End If

  End Sub

  ''' <summary>
  ''' Each entry's Value is column 0 (the layout name) and its Text adds the description. The
  ''' preview is looked up by the column 4 name. Entries are sorted by Text, then the fullscreen
  ''' entry is put first, so it is never part of the sort.
  ''' </summary>
  Public Sub TemplateInfoTableChanged()
    'Maintain Current state of cbox
    Dim sPrev As String = cboxTemplate.Text
    cboxTemplate.Items.Clear()

    Dim cbItems As List(Of cbLayoutItem) = New List(Of cbLayoutItem)
    Dim cbi As cbLayoutItem = Nothing
    For Each rec As DataRow In My.Forms.Main.DataManager.DataTableTemplateInfo.Table.Rows
      Dim dispName As String = CType(My.Forms.Main.DataManager.DataTableTemplateInfo.GetData(rec, 0, "?"), String)
      Dim xmlName As String = CType(My.Forms.Main.DataManager.DataTableTemplateInfo.GetData(rec, 4, ""), String)
      Dim fullName As String = MakeFriendlyLayoutName(My.Forms.Main.DataManager.DataTableTemplateInfo, rec)
      Dim previewImg As Bitmap = PreviewManager.Instance().GetPreview(xmlName)

      '  As value part of combo  add the layout name.
      cbi = New cbLayoutItem(fullName, dispName, previewImg)

      cbItems.Add(cbi)
    Next

    ' Sort list
    Dim cbComp As LayoutItemComparer = New LayoutItemComparer()
    cbItems.Sort(cbComp)

    cboxTemplate.Items.AddRange(cbItems.ToArray())

    ' Insert Fullscreen
    cbi = New cbLayoutItem("Fullscreen (no layout)", "Fullscreen (no layout)", fscreenPreview)
    ' Uses the bitmap built in InitializePanel. It is Nothing if this runs before that.
    cboxTemplate.Items.Insert(0, cbi)

    'Default item is first fullscreen(no layout)entry.
    cboxTemplate.SelectedIndex = 0

    ' Restore previous selected... by looking for value.
    For Each item As cbLayoutItem In cboxTemplate.Items
      If item.Text = sPrev Then
        cboxTemplate.SelectedItem = item
        Exit For
      End If
    Next

  End Sub

  ''' <summary>
  ''' Shows the layout name the player data reports as loaded for this MAC.
  ''' </summary>
  Private Sub FillLoadedLayout(ByVal macAddr As String)
    Dim friendlyLayoutName As String = PlayerDataObj.Instance().GetLoadedLayout(macAddr)

    Me.lblLoadedLayout.Text = friendlyLayoutName
  End Sub

  Private Sub TreeView1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
  End Sub

  ' Return a playlist full name display text into the playlist name portion of the string.
  Private Function GetPLNameFromFriendlyName(ByVal FriendlyName As String) As String
    ' The cut happens only when " - " appears after the first character, and only at its first
    ' occurrence. "Lobby - Main hall" gives "Lobby", while a name that itself contains " - " would
    ' be cut short.
    Dim pos As Integer = FriendlyName.IndexOf(" - ")
    Dim plname As String = FriendlyName
    If pos > 0 Then
      plname = FriendlyName.Remove(pos)
    End If
    Return plname
  End Function

  ' Return a playlist full name display text based on the playlist name
  Private Function MakeFriendlyPLName(ByVal dtp As DTPlaylistInfo, _
                                      ByVal plinfoRow As DataRow) As String
    ' The playlist name is the key.
    Dim name As String = CType(dtp.GetData(plinfoRow, 0, "?"), String)

    ' A row without a description defaults to "?", so the separator is left out only when the
    ' description is empty. For example, ("Lobby", "") gives "Lobby" and ("Lobby", "Hall") gives
    ' "Lobby - Hall".
    Dim desc As String = CType(dtp.GetData(plinfoRow, 1, "?"), String)

    If desc.Length > 0 Then
      name = name & " - " & desc
    End If
    Return name
  End Function

  ' Return a layout full name display text based on the layout name
  Private Function MakeFriendlyLayoutName(ByVal dtp As DTTemplateInfo, _
                                          ByVal templateRow As DataRow) As String

    ' The layout name is the key.
    Dim name As String = CType(dtp.GetData(templateRow, 0, "?"), String)

    ' Follows the same rule as the playlist version, so layout and playlist display strings have
    ' the same shape.
    Dim desc As String = CType(dtp.GetData(templateRow, 1, "?"), String)

    If desc.Length > 0 Then
      name = name & " - " & desc
    End If

    Return name

  End Function


  ''' <summary>
  ''' The text and image markers are always shown or hidden together.
  ''' </summary>
  Private Sub SetPlaylistOutOfDate(ByVal setval As Boolean)
    lblPlaylistOutofDate.Visible = setval
    lblPlaylistOutofDateImage.Visible = setval
  End Sub

  Private Sub SetLayoutOutOfDate(ByVal setval As Boolean)
    lblLayoutOutofDate.Visible = setval
    lblLayoutOutofDateImage.Visible = setval
  End Sub

  ''' <summary>
  ''' The player data fills both flags through ByRef arguments, and each flag drives its own
  ''' out-of-date marker.
  ''' </summary>
  Private Sub SetChangeStatus(ByVal macAddr As String)
    Dim chgPL As Boolean
    Dim chgLayout As Boolean
    PlayerDataObj.Instance().GetPLandLayoutChangeStatus(macAddr, chgPL, chgLayout)

    SetPlaylistOutOfDate(chgPL)
    SetLayoutOutOfDate(chgLayout)

  End Sub

  Private Sub cboxTemplate_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboxTemplate.SelectedIndexChanged

    ' Selected index changed...  Show preview image in panel (if this is a template)
    Dim item As cbLayoutItem = cboxTemplate.SelectedItem
    ' Fullscreen shows the generated black bitmap, and layouts show their stored preview.
    Me.pnlLayoutPreview.BackgroundImage = item.previewImg      ' Set the bg image with the preview

  End Sub

  ''' <summary>
  ''' The dialog gets the schedule's key Name, not its friendly display text.
  ''' </summary>
  Private Sub btnPublish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPublish.Click
    ' Use selected schedule to publish
    If Not IsNothing(cbSchedules.SelectedItem) Then
      Dim item As CBoxItem = cbSchedules.SelectedItem
      My.Forms.DialogSchedulePublish.RunDialog(item.Name)
    End If
  End Sub

  ''' <summary>
  ''' The playlist name and layout Value are worked out the same way as for loading, so publishing
  ''' matches what Load would send.
  ''' </summary>
  Private Sub btnPublishPLAndLayout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPublishPLandLayout.Click
    Dim playlist As String = GetPLNameFromFriendlyName(cboxPlaylist.Text)

    Dim item As cbLayoutItem = cboxTemplate.SelectedItem
    Dim layout As String = item.Value

    DialogPublish.RunDialog(playlist, layout)
  End Sub

  ''' <summary>
  ''' Schedule items carry the key name plus a friendly name built from name and description, and
  ''' are sorted with CBoxItem's comparer.
  ''' </summary>
  Public Sub ScheduleInfoTableChanged()
    ' Get the current selected schedule item
    Dim curSelection As CBoxItem = CType(cbSchedules.SelectedItem, CBoxItem)

    Dim cbItems As List(Of CBoxItem) = New List(Of CBoxItem)


    ' Empty cboxes
    cbSchedules.Items.Clear()

    ' Build list of items to add
    For Each rec As DataRow In My.Forms.Main.DataManager.DataTableScheduleInfo2.Table.Rows
      Dim sname As String = CType(My.Forms.Main.DataManager.DataTableScheduleInfo2.GetData(rec, 0, "?"), String)
      Dim sdesc As String = CType(My.Forms.Main.DataManager.DataTableScheduleInfo2.GetData(rec, 1, "?"), String)
      Dim cbi As CBoxItem = New CBoxItem(sname, CBoxItem.MakeFriendlyName(sname, sdesc), Nothing)
      cbItems.Add(cbi)
    Next

    ' Sort items...
    Dim comp As CBoxItem.CBoxItemComparer = New CBoxItem.CBoxItemComparer()
    cbItems.Sort(comp)

    ' Add to combobox
    cbSchedules.Items.AddRange(cbItems.ToArray())

    ' If no selection and we have items... 
    Dim setidx As Integer = -1
    ' The old item is looked up with IndexOf, which returns -1 when it is no longer present.
    If Not IsNothing(curSelection) Then
      setidx = cbSchedules.Items.IndexOf(curSelection)
    End If

    ' If the old item is missing and schedules exist, the first one is selected. If there are no
    ' schedules, the combo box is left with no selection.
    If setidx < 0 AndAlso My.Forms.Main.DataManager.DataTableScheduleInfo2.Table.Rows.Count <> 0 Then
      setidx = 0
    End If

    If setidx >= 0 Then
      cbSchedules.SelectedIndex = setidx
    End If

  End Sub

  ''' <summary>
  ''' Without a selected schedule, a message is shown and nothing is sent. Otherwise the schedule's
  ''' key name goes to every player selected in the table.
  ''' </summary>
  Private Sub btnLoadedSchedule_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLoadedSchedule.Click
    Dim players As List(Of PlayerObj) = Me.UcPlayerTable1.GetSelectedPlayers()
    ' Get the selected schedule name.
    Dim currSel As CBoxItem = Me.cbSchedules.SelectedItem
    If IsNothing(currSel) Then
      CodeProject.Dialog.MsgBox.Show("Invalid schedule", "")
      Return
    End If

    Dim sched As String = currSel.Name

    Dim pt As New PlayerTNET300()
    pt.Initialize("", CInt(My.Settings.httpServerPort))
    pt.LoadSchedule(players, sched)

    Return

  End Sub

  ''' <summary>
  ''' The picker opens with the current layout's Value and writes the chosen name into pickresult.
  ''' On OK, the first entry whose Value matches is selected, and if none matches the selection
  ''' stays as it was.
  ''' </summary>
  Private Sub btnPickLayout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPickLayout.Click

    Dim pickresult As String = ""
    Dim reply As DialogResult = DialogPickLayout.ShowLayoutPicker(CType(Me.cboxTemplate.SelectedItem, cbLayoutItem).Value, _
                                                                  pickresult)

    If reply = Windows.Forms.DialogResult.OK Then
      For i As Integer = 0 To cboxTemplate.Items.Count() - 1
        Dim append As cbLayoutItem = Me.cboxTemplate.Items.Item(i)
        If append.Value = pickresult Then
          cboxTemplate.SelectedIndex = i
          Exit For
        End If
      Next

    End If

  End Sub


  ' Schedule must not be null, not length == 0 and <none>
  Private Sub FillLoadedPlayListAndTemplateForSchedule(ByVal ScheduleName As String)
    'fill in lists to show schedule is running.
    lboxLastLoadedPlayList.Items.Clear()
    ' While a schedule runs there is no single playlist or layout, so fixed placeholders are shown
    ' and both out-of-date markers are hidden.
    lblLoadedPlaylist.Text = "<schedule loaded>"
    lboxLastLoadedPlayList.Items.Add("<empty play list>")
    lblLoadedLayout.Text = "<schedule loaded>"
    lblLoadedSchedule.Text = ScheduleName

    SetPlaylistOutOfDate(False)
    SetLayoutOutOfDate(False)

  End Sub

  ''' <summary>
  ''' Makes the same schedule-or-playlist decision as UpdatePlayer, so another caller can refresh
  ''' just the last-loaded panel after a player's schedule changes.
  ''' </summary>
  Public Sub UpdateLastLoadedItemsForScheduleChange(ByVal macaddr As String, ByVal schedule As String)
    If schedule.Length <> 0 AndAlso schedule <> "<none>" Then
      FillLoadedPlayListAndTemplateForSchedule(schedule)
    Else
      FillLoadedPlayList(macaddr)
      FillLoadedLayout(macaddr)
      SetChangeStatus(macaddr)
    End If

  End Sub

  Private Sub AddGroupToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddGroupToolStripMenuItem.Click

  End Sub

  ' Add or remove the kiosk project combo from the bottom for the kiosk project control
  Public Sub EnableKioskProjects(ByVal enable As Boolean)
    ' Enabling builds a new tab each time, and the control receives this panel as its owner.
    ' Disabling removes the first tab with the matching title, so repeated enables leave extra
    ' tabs.
    If enable Then
      Dim tp As TabPage = New TabPage()
      tp.Text = "Player Kiosk Project"
      tp.BackColor = Color.White
      Dim uckc As UCKioskProjectControl = New UCKioskProjectControl(Me)
      uckc.Dock = DockStyle.Fill
      tp.Controls.Add(uckc)
      uckc.KioskProjectInfoTableChanged()
      TabControl1.TabPages.Add(tp)
    Else
      For Each tp As TabPage In Me.TabControl1.TabPages
        If tp.Text = "Player Kiosk Project" Then
          Me.TabControl1.TabPages.Remove(tp)
          Exit For
        End If
      Next
    End If
  End Sub

  Private Sub tbPlayerFilter_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbPlayerFilter.TextChanged
    ' Every keystroke applies the filter text to the player table.
    Me.UcPlayerTable1.ApplyFilter(Me.tbPlayerFilter.Text)
  End Sub

  Private Sub btnClearSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearSearch.Click
    ' Setting the text fires TextChanged, which applies the empty filter through the handler
    ' above.
    Me.tbPlayerFilter.Text = ""
  End Sub

  ''' <summary>
  ''' Matching compares the name part of each entry, because pickresult is a bare playlist name
  ''' while the combo box holds "name - description" strings.
  ''' </summary>
  Private Sub btnPickPlaylist_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPickPlaylist.Click
    Dim pickresult As String = ""
    Dim reply As DialogResult = DialogPickLayout.ShowPlaylistPicker(GetPLNameFromFriendlyName(Me.cboxPlaylist.Text), pickresult)

    If reply = Windows.Forms.DialogResult.OK Then
      For i As Integer = 0 To Me.cboxPlaylist.Items.Count() - 1
        Dim fullname As String = CType(Me.cboxPlaylist.Items.Item(i), String)
        If GetPLNameFromFriendlyName(fullname) = pickresult Then
          cboxPlaylist.SelectedIndex = i
          Exit For
        End If
      Next

    End If

  End Sub
End Class
