' Wires the main form's menus, toolbar buttons and editor callbacks to the player data, status and
' settings stores. Callbacks that can arrive off the UI thread (SetPlayerState,
' UpdateLastLoadedPlayList, UpdateLastLoadedLayout, CloseMeForReal) re-invoke themselves through
' Invoke, so labels, the tree and the shared PlayerDataObj and PlayerStatusObj singletons are
' touched on the form's thread. Editor entry points run a dialog or delete routine against the
' shared DataManager and, only when it reports success, raise the matching table-changed event;
' the playlist and template ones also refresh the main view. SetDSLevel sets the PlayerLimit that
' PlayerLimitReached enforces while RunPlayerSearch adds scanned players. View and path menu
' choices are saved to My.Settings and then applied.
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml
Imports CenterCLI
Imports CodeProject.Dialog
Imports Microsoft.Win32
Imports QSProTrial.SerialPortEx
Imports CalviTo.ChannelUtil

Partial Public Class Main
    Inherits System.Windows.Forms.Form

#Region " Player Status "
    ''' <summary>
    ''' Records a player's idle status: the tree icon is always updated, the status entry is stored
    ''' for macAddr, and the labels are changed only when macAddr is the player shown in the main
    ''' panel. Invoke blocks the caller until the UI thread has run the update.
    ''' </summary>
    Private Sub SetPlayerState(ByVal macAddr As String, ByVal imgIndex As Integer, ByVal ISTAT As TNETLoader.IdleStatus)
        If Me.InvokeRequired Then
            Me.Invoke(New SetPlayerStateDelagate(AddressOf SetPlayerState), macAddr, imgIndex, ISTAT)
        Else
            ' The tree icon is set before any status parsing, so it changes even when the player
            ' is in a state that carries no template or video info.
            SetNodeImage(macAddr, imgIndex)
            ' Get Player Status Object
            Dim statusObj As PlayerStatusObj = PlayerStatusObj.Instance()
            ' Template and video stay "?" for any player state other than PSVideoOn and
            ' PSVideoOff, which tells the user the status gave no content info.
            Dim statusItem As New PlayerStatusObj.StatusItem()
            Dim videoname As String = "?"
            Dim templatename As String = "?"

            ' If Player State is PSVideoOn or PSVideoOff then idle status structure does have
            ' current video and template info
            If ISTAT.PlayerState = TNETLoader.TLPlayerState.PSVideoOn OrElse ISTAT.PlayerState = TNETLoader.TLPlayerState.PSVideoOff Then
                If ISTAT.BrowserPlaying = True Then
                    templatename = ISTAT.BrowserURL
                    'convert html to template name for action messages
                    Dim tempString As String = ""
                    ' Example: a decoded URL "Lobby.html" has ".html" at index 5, so Remove(5)
                    ' gives "Lobby". If "Lobby" is a key in the template table it replaces the
                    ' URL; otherwise templatename keeps the raw BrowserURL, not the decoded text.
                    tempString = LayoutLib.WebsiteUtil.FromWebSafeName(templatename)
                    Dim ind As Integer = tempString.IndexOf(".html")
                    ' Index 0 (a name that is only ".html") and -1 (no ".html") both skip the
                    ' lookup, leaving the raw URL as the template name.
                    If ind > 0 Then
                        tempString = tempString.Remove(ind)
                        'check if it is a recognized template
                        If Not IsNothing(DataManager.DataTableTemplateInfo.Table.Rows.Find(tempString)) Then
                            templatename = tempString
                        End If
                    End If
                Else
                    templatename = "<idle>"
                End If
                If ISTAT.VideoPlaying = True Then
                    videoname = ISTAT.VideoFile
                Else
                    videoname = "<idle>"
                End If

            End If

            statusItem.template = templatename
            statusItem.video = videoname
            ' Each schedule field is copied only when the status carries a non-empty value; an
            ' empty one leaves whatever the new StatusItem holds for that field.
            If ISTAT.Schedule.Length <> 0 Then
                statusItem.schedule = ISTAT.Schedule
            End If
            If ISTAT.SchedulePL.Length <> 0 Then
                statusItem.schedule_pl = ISTAT.SchedulePL
            End If
            If ISTAT.ScheduleLayout.Length <> 0 Then
                statusItem.schedule_layout = ISTAT.ScheduleLayout
            End If

            ' ONLY update the current schedule if there is actually something in the idle status schedule
            statusObj.SetCurrent(macAddr, statusItem)
            ' Only update listview if active MAC address
            If m_UCPlayerMain.ActiveMACAddress = macAddr Then
                ' Each label is written only when its text differs, so repeated identical status
                ' messages cause no redraws.
                If m_UCPlayerMain.lblCurrentTemplate.Text <> templatename Then
                    m_UCPlayerMain.lblCurrentTemplate.Text = templatename
                End If
                If m_UCPlayerMain.lblCurrentVideo.Text <> videoname Then
                    m_UCPlayerMain.lblCurrentVideo.Text = videoname
                End If

                If m_UCPlayerMain.lblCurrentSchedule.Text <> statusItem.schedule Then
                    m_UCPlayerMain.lblCurrentSchedule.Text = statusItem.schedule
                    ' The schedule-change handler runs only when the schedule label actually
                    ' changes, not on every status message.
                    m_UCPlayerMain.UpdateLastLoadedItemsForScheduleChange(macAddr, statusItem.schedule)
                End If
                If m_UCPlayerMain.lblCurrentSchedulePL.Text <> statusItem.schedule_pl Then
                    m_UCPlayerMain.lblCurrentSchedulePL.Text = statusItem.schedule_pl
                End If

                If m_UCPlayerMain.lblCurrentScheduleLayout.Text <> statusItem.schedule_layout Then
                    m_UCPlayerMain.lblCurrentScheduleLayout.Text = statusItem.schedule_layout
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Seeds the shared status object with one entry per saved player, keyed by MAC address, from
    ''' the current player list.
    ''' </summary>
    Private Sub InitializePlayerStatus()
        Dim playerObjs As List(Of PlayerObj) = PlayerDataObj.Instance.GetPlayerObjList()
        Dim statusObj As PlayerStatusObj = PlayerStatusObj.Instance()

        For Each player As PlayerObj In playerObjs
            statusObj.AddPlayer(player.MACAddress)
        Next
    End Sub
#End Region

#Region "Update player list"
    ''' <summary>
    ''' Saves the player's playlist into its settings history and redraws the main view, marshalled
    ''' to the UI thread when called from another thread.
    ''' </summary>
    Public Sub UpdateLastLoadedPlayList(ByVal p As PlayerObj)
        If Me.InvokeRequired Then
            Me.Invoke(New UpdateLastLoadedPlayListDelegate(AddressOf UpdateLastLoadedPlayList), p)
        Else
            'add to file history in player settings
            PlayerDataObj.Instance.SetPlayList(p.MACAddress, p.PlayList, True)
            UpdateMainView()
        End If
    End Sub
    ''' <summary>
    ''' Stores the player's layout name, or a fixed fullscreen label when its template is disabled,
    ''' and then redraws the main view on the UI thread.
    ''' </summary>
    Public Sub UpdateLastLoadedLayout(ByVal p As PlayerObj)
        If Me.InvokeRequired Then
            Me.Invoke(New UpdateLastLoadedLayoutDelegate(AddressOf UpdateLastLoadedLayout), p)
        Else
            Dim dataObj As PlayerDataObj = PlayerDataObj.Instance
            If p.TemplateEnabled Then
                dataObj.SetLoadedLayout(p.MACAddress, p.TemplateName)
            Else
                'Fullscreen
                dataObj.SetLoadedLayout(p.MACAddress, "Fullscreen (no layout)")
            End If
            UpdateMainView()
        End If
    End Sub
#End Region

#Region "QSPro: Make Adjustments - Dynamic /Full"
    Private Sub SetResolutionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SetResolutionToolStripMenuItem.Click
    End Sub

    Private Sub DeleteAllPlayersToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteAllPlayersToolStripMenuItem.Click
        DeleteAllPlayersCommon()
    End Sub
    ''' <summary>
    ''' Only after the user answers Yes, removes every player, deletes every group row and writes
    ''' the group deletions to the database, then rebuilds the tree and restarts the idle-status
    ''' monitor so no deleted player is still polled.
    ''' </summary>
    Private Sub DeleteAllPlayersCommon()
        If JWMsgBox.ShowQuestionBox(Me, "Are you sure you want to delete all players? All players will also be remove from groups.", "Yes", "No") = Windows.Forms.DialogResult.Yes Then
            ' Kill all playerObjs
            PlayerDataObj.Instance.DeleteAllPlayers()
            ' Select() returns an array copy of the rows, so deleting inside the loop does not
            ' change the collection being enumerated.
            For Each dr As DataRow In mDataManager.DataTableGroups.Table.Select() : dr.Delete() : Next
            mDataManager.DataTableGroups.ApplyChangesToDB("")
            PopulateTreeView()
            ReloadIdleStatusMonitor()
        End If
    End Sub
    ''' <summary>
    ''' Resets both search menus to enabled and PlayerLimit to 1, then applies the level. Levels 0
    ''' and 1 keep the limit at 1, level 1 also disables search and load-all, level 2 allows 25
    ''' players and level 3 allows 255. Any other value leaves the limit at 1, both menus enabled
    ''' and the default-setup item's visibility unchanged.
    ''' </summary>
    Private Sub SetDSLevel(ByVal lvl As Integer)
        PlayerSearchToolStripMenuItem.Enabled = True
        LoadAllPlayersToolStripMenuItem.Enabled = True
        PlayerLimit = 1
        Select Case lvl
            Case 0 'Increase Player Limit Only: Add Button
                DefaultSetupToolStripMenuItem.Visible = True
            Case 1 'Decrease Player Limt Only: remove "Add Button", PlayerSearch, Load All Players
                DefaultSetupToolStripMenuItem.Visible = True
                PlayerSearchToolStripMenuItem.Enabled = False
                LoadAllPlayersToolStripMenuItem.Enabled = False
            Case 2
                DefaultSetupToolStripMenuItem.Visible = False
                'Player Limit = 25
                PlayerLimit = 25
            Case 3 'DorsaTia Combination
                DefaultSetupToolStripMenuItem.Visible = False
                PlayerLimit = 255
            Case Else
        End Select
    End Sub
    ''' <summary>
    ''' Always applies level 3, which hides the default-setup item and raises the limit to 255.
    ''' </summary>
    Private Sub DefaultSetup()
        SetDSLevel(3)
    End Sub

    Private Sub DefaultSetupToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DefaultSetupToolStripMenuItem.Click
        DefaultSetup()
    End Sub

    ''' <summary>
    ''' Returns True, after telling the user, once the saved player count is at or above
    ''' PlayerLimit. Example: with PlayerLimit 25 and 25 players saved, 25 &gt;= 25, so no more can
    ''' be added. A limit of 1 gets the registration wording.
    ''' </summary>
    Public Function PlayerLimitReached() As Boolean
        If PlayerDataObj.Instance.GetPlayerCount >= PlayerLimit Then
            If PlayerLimit = 1 Then 'trial version?
                MsgBox.Show(Me, "You have reached the player limit of " & PlayerLimit & ". Please register to increase limit.", "", MessageBoxButtons.OK)
            Else
                MsgBox.Show(Me, "You have reached the player limit of " & PlayerLimit, "", MessageBoxButtons.OK)
            End If
            Return True
        End If
        Return False
    End Function
#End Region

#Region "DorsaTia Code"
    ''' <summary>
    ''' Only an exact, case-sensitive match of the option code shows the file uploader item; every
    ''' call hides identify-screen and shows button setup whatever the code is.
    ''' </summary>
    Private Sub SetDorsaTiaOnlyItems(ByVal optionCode As String)
        If optionCode = "65CE1" Then
            FileUploaderToolStripMenuItem.Visible = True
        Else
            FileUploaderToolStripMenuItem.Visible = False
        End If
        IdentifyScreenToolStripMenuItem.Visible = False
        ButtonSetupToolStripMenuItem.Visible = True
    End Sub
#End Region

#Region "Information Screen HTML5"
    ''' <summary>
    ''' Preselects the active player in the info-screen dialog so it opens on that player.
    ''' </summary>
    Private Sub InformationScreenToolStripMenuItem_Click(sender As Object, e As EventArgs)
        DialogInfoScreen.PresetSelectedPlayer(ActiveMACAddress)
        DialogInfoScreen.ShowDialog()
    End Sub

    Private Sub ToolStripBtnPlayers_Click(sender As Object, e As EventArgs) Handles ToolStripBtnPlayers.Click
        PanelSwitcher(m_UCPlayerMain)
    End Sub
    Private Sub ToolStripBtnVideo_Click(sender As Object, e As EventArgs) Handles ToolStripBtnVideo.Click
        PanelSwitcher(m_UCVideoPanel)
    End Sub
    Private Sub ToolStripBtnPlaylists_Click(sender As Object, e As EventArgs) Handles ToolStripBtnPlaylists.Click
        PanelSwitcher(m_UCPlaylistPanel)
    End Sub
    Private Sub ToolStripBtnTemplates_Click(sender As Object, e As EventArgs) Handles ToolStripBtnTemplates.Click
        PanelSwitcher(m_UCTemplatePanel)
    End Sub
    Private Sub ToolStripBtnImages_Click(sender As Object, e As EventArgs) Handles ToolStripBtnImages.Click
        PanelSwitcher(m_UCImagePanel)
    End Sub
    Private Sub ToolStripBtnChannels_Click(sender As Object, e As EventArgs) Handles ToolStripBtnChannels.Click
        PanelSwitcher(m_UCChannelPanel)
    End Sub
    Private Sub ToolStripBtnWebsites_Click(sender As Object, e As EventArgs) Handles ToolStripBtnWebsites.Click
        PanelSwitcher(m_UCWebsitePanel)
    End Sub

    ''' <summary>
    ''' Shows only the given panel and highlights its toolbar button, hiding and un-highlighting
    ''' every other panel. Every control in MainPanel must have a PanelTag in its Tag, or the cast
    ''' and btn access throw.
    ''' </summary>
    Private Sub PanelSwitcher(ByVal ctrl As Control)
        For Each c As Control In MainPanel.Controls
            ' Reference equality is used, so only the same control instance counts as a match.
            If Object.ReferenceEquals(c, ctrl) Then
                c.Visible = True
                CType(c.Tag, PanelTag).btn.BackColor = SystemColors.ControlLightLight
            Else
                c.Visible = False
                CType(c.Tag, PanelTag).btn.BackColor = SystemColors.Control
            End If
        Next
    End Sub
#End Region

#Region "UCPlaylist to replace functionality in DialogPlayListFiles"

    Private Function GetPreviewDir() As String
        ' GetDirectoryName drops the last segment of the per-user application data path, so
        ' previews sit one level above it.
        Return IO.Path.GetDirectoryName(Application.UserAppDataPath) & "\previews"
    End Function
#End Region

#Region "UCEditorPlaylist"

    ''' <summary>
    ''' The editor is created only to run its row deletion; the view refresh and event happen only
    ''' when it reports that rows were deleted.
    ''' </summary>
    Public Sub PlaylistDeleteRows(ByVal dgv As DGVPlaylists, ByVal lst As List(Of DataGridViewRow))
        Dim pedit As New DialogPlayListEditor2(DataManager)
        If pedit.DeletePLRows(dgv, lst) Then
            UpdateMainView()
            RaiseEvent PlaylistInfoTableChanged()
        End If
    End Sub

    ''' <summary>
    ''' The editor is disposed by Using whatever the result, and only OK triggers the refresh and
    ''' the playlist-changed event.
    ''' </summary>
    Public Sub PlaylistEditRow(ByVal dr As DataRow)
        Using pedit As New DialogPlayListEditor2(DataManager, dr)
            If pedit.ShowDialog() = Windows.Forms.DialogResult.OK Then
                UpdateMainView()
                RaiseEvent PlaylistInfoTableChanged()
            End If
        End Using
    End Sub

    Public Sub PlaylistNewRow()
        Using pedit As New DialogPlayListEditor2(DataManager)
            If pedit.ShowDialog() = Windows.Forms.DialogResult.OK Then
                UpdateMainView()
                RaiseEvent PlaylistInfoTableChanged()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Refreshes and raises the playlist event only when the copy dialog returns OK.
    ''' </summary>
    Public Sub PlaylistCopyRow(ByVal dr As DataRow)
        If DialogPlayListEditor2.ShowMakeCopy(DataManager, dr) = Windows.Forms.DialogResult.OK Then
            UpdateMainView()
            RaiseEvent PlaylistInfoTableChanged()
        End If
    End Sub

#End Region

#Region "UCEditorTemplate"

    ''' <summary>
    ''' Deletes the given template rows: marks players that use each template, removes the rows,
    ''' writes to the database and then removes template files. When the database write fails the
    ''' rows are restored, no file is touched and no refresh or event happens.
    ''' </summary>
    Public Sub TemplateDeleteRows(ByVal dgv As DGVTemplates, ByVal RowsToDelete As List(Of DataGridViewRow))
        With dgv
            ' The grid selection is replaced by the requested rows so that GetSelectedRows maps
            ' exactly those grid rows to their DataRows.
            .SelectNone()
            For Each vrow As DataGridViewRow In RowsToDelete
                vrow.Selected = True
            Next
            'Select the picrows
            Dim picrows As List(Of DataRow) = .GetSelectedRows
            If picrows.Count = 0 Then
                MsgBox.Show(.DGV, "Please select item(s) to delete", "")
            Else
                If (MsgBox.Show(.DGV, "Are you sure you want to delete the selected item(s)?", "", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes) Then Exit Sub

            End If
            Dim filesToDelete As New List(Of String)
            'flag players that are using the template
            For Each drow As DataRow In picrows
                'search through player table for layout scheduled
                For Each prow As DataRow In mDataManager.DataTablePlayerInfo.Table.Rows
                    ' Each player row's column 15 is compared with the template row's column 0; on
                    ' a match the player's column 17 is set to 'Y'. Empty values are skipped so
                    ' players with nothing there are never flagged.
                    Dim scheduledPLFile As String = CStr(mDataManager.DataTablePlayerInfo.GetData(prow, 15, ""))
                    If scheduledPLFile.Length <> 0 Then
                        If scheduledPLFile = mDataManager.DataTableTemplateInfo.GetData(drow, 0, "") Then
                            mDataManager.DataTablePlayerInfo.SetData(prow, 17, "Y"c)
                        End If
                    End If
                Next
                Dim fname As String = CStr(mDataManager.DataTableTemplateInfo.GetData(drow, 3, ""))
                ' Column 3 holds either a file path or inline XML. Only a path is deleted from
                ' disk, after the database write succeeds, and a failed delete is ignored.
                If False = fname.StartsWith("<?xml") Then
                    filesToDelete.Add(fname)
                End If
            Next
            ' File names were gathered before this call because the deleted rows can no longer be
            ' read afterwards.
            DGVEditor._DeleteSelectedRows(dgv)
            Dim msg = ""
            If (.CCMDT.ApplyChangesToDB(msg) = False) Then
                MsgBox.Show(.DGV, "Database error!" & msg, "")
                ' RejectChanges undoes the row deletions and the player flags set above, leaving
                ' the table as it was before this method ran.
                .CCMDT.Table.RejectChanges()
                Exit Sub
            End If
            For Each delName As String In filesToDelete
                Try
                    If File.Exists(delName) Then File.Delete(delName)
                Catch ex As Exception

                End Try
            Next
        End With
        UpdateMainView()
        RaiseEvent TemplateInfoTableChanged()
    End Sub

    ''' <summary>
    ''' Called once a layout has been edited elsewhere, so the view and listeners reload template
    ''' data.
    ''' </summary>
    Public Sub LayoutUpdated()
        UpdateMainView()
        RaiseEvent TemplateInfoTableChanged()
    End Sub

#End Region

#Region "Player Search"
    Private Sub PlayerSearchToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PlayerSearchToolStripMenuItem.Click
        RunPlayerSearch()
    End Sub

#End Region

#Region "QSPro: Exit AS - TorlaTix"
    ''' <summary>
    ''' Closes the form on its own thread; Invoke waits until Close has run when called from a
    ''' worker thread.
    ''' </summary>
    Private Sub CloseMeForReal()
        If Me.InvokeRequired Then
            Me.Invoke(New CloseMeForRealDelagate(AddressOf CloseMeForReal))
        Else
            Me.Close()
        End If
    End Sub
#End Region

#Region "Player Naming"

    'Enables Classes Calling Main to have access to MakePlayerNameFromMAC()
    Public Shared Function MakePlayerNameFromMAC(ByVal MacAddr As String) As String
        ' Returns the same fixed label whatever MAC address is passed, so every unnamed scanned
        ' player gets that label.
        Return "<no label>"
    End Function

    ''' <summary>
    ''' Inserts a dash before every character at an even index after the first and upper-cases the
    ''' result. Example: "001122aabbcc" becomes "00-11-22-AA-BB-CC"; an odd length such as "abc"
    ''' gives "AB-C", and an empty string gives "".
    ''' </summary>
    Public Shared Function MakeFriendlyMAC(ByVal MacAddr As String) As String
            'Need to insert "-"
            Dim m As String = ""
            Dim i As Integer = 0
            For Each c As Char In MacAddr
                If i <> 0 AndAlso i Mod 2 = 0 Then
                    m = m & "-"
                End If
                m = m & c
                i += 1
            Next
            Return m.ToUpper
    End Function

#End Region

#Region " Button Config "
    Private Sub ButtonSetupToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ButtonSetupToolStripMenuItem.Click
        ' Only the first selected player is passed to the dialog; with none selected the dialog's
        ' Player is left unchanged.
        Dim selectedPlayers As List(Of PlayerObj) = m_UCPlayerTable.GetSelectedPlayers()
        If selectedPlayers.Count > 0 Then
            Dialog6ButtonCfg2.Player = selectedPlayers(0)
        End If
        Dialog6ButtonCfg2.ShowDialog()
    End Sub
#End Region

#Region "Startup Player Search"
    ''' <summary>
    ''' Shows the scan dialog, then reports changed IP addresses and refreshes renamed or
    ''' re-addressed tree nodes even when the scan was cancelled. Only a non-cancel result adds new
    ''' players and restarts the idle-status monitor.
    ''' </summary>
    Private Sub RunPlayerSearch()
        Dim result As DialogResult = DialogPlayerScan.ShowDialog()
        Dim dataObj As PlayerDataObj = PlayerDataObj.Instance
        If DialogPlayerScan.UpdateWarningList.Count <> 0 Then
            Dim msg As String = ""
            For Each oldplayer As DialogPlayerScan.UpdatedPlayer In DialogPlayerScan.UpdateWarningList
                ' One line per player whose IP changed is built into a single message so the user
                ' sees all changes in one box.
                msg &= oldplayer.PlayerName & " : IP changed from " & oldplayer.oldIPAddress & " to " & oldplayer.newIPAddress & vbNewLine
                'update treenode
                UpdateTreeViewNode(dataObj.GetPlayerObj(oldplayer.MACAddress))
            Next
            MsgBox.Show(Me, msg, "")
        End If
        For Each oldplayer As DialogPlayerScan.UpdatedPlayer In DialogPlayerScan.UpdateNameList
            'update treenode
            UpdateTreeViewNode(dataObj.GetPlayerObj(oldplayer.MACAddress))
        Next
        'User does not Cancel
        If (result <> Windows.Forms.DialogResult.Cancel) Then
            'If player_list OK and not empty
            If DialogPlayerScan.NewPlayerList.Count <> 0 Then
                Dim Newplayer1 As String = ""
                For Each player As DialogPlayerScan.ScannedPlayer In DialogPlayerScan.NewPlayerList
                    'check to see if PLAYER LIMIT was reached
                    If PlayerLimitReached() Then
                        Exit For
                    End If
                    'add player to player data file in settings
                    Dim pName As String = player.PlayerName
                    If pName.Length = 0 Then
                        pName = Main.MakePlayerNameFromMAC(player.MACAddress)
                    End If
                    ' SKIP_IF_EXISTING means a MAC already saved is not added again; added is
                    ' False for it, so it does not become the node selected below.
                    Dim added = dataObj.AddPlayer(player.MACAddress, player.IPAddress, pName, PlayerDataObj.AddPlayerOpt.SKIP_IF_EXISTING, player.SecureGroup)
                    If added Then
                        Newplayer1 = player.MACAddress
                    End If
                Next
                ' Newplayer1 holds the MAC of the last player actually added, so the tree is
                ' rebuilt and that node selected only when at least one was added.
                If Newplayer1.Length <> 0 Then
                    PopulateTreeView()
                    SelectTreeNode(Newplayer1)
                End If
            End If
            ReloadIdleStatusMonitor()
        End If
    End Sub
#End Region

#Region "MPlayer and FFmpeg Path"
    ''' <summary>
    ''' An empty user setting means no override, so the path is built from the program folder and
    ''' the configured relative path.
    ''' </summary>
    Public Shared Function MPlayerPath() As String
        If My.Settings.UserMPlayerPath = "" Then
            Return MPlayerPathDefault()
        Else
            Return My.Settings.UserMPlayerPath
        End If
    End Function
    Public Shared Function MPlayerPathDefault() As String
        Return GetProgramDir() & "\" & My.Settings.MPlayerPath

    End Function

    ''' <summary>
    ''' Picks the 32-bit program files folder: a 64-bit process (pointer size 8) or a 32-bit process
    ''' running under WOW64 (PROCESSOR_ARCHITEW6432 set) reads ProgramFiles(x86), and a 32-bit
    ''' process on 32-bit Windows reads ProgramFiles.
    ''' </summary>
    Public Shared Function GetProgramDir() As String
        Dim pf86 As String = ""
        If (8 = IntPtr.Size _
    OrElse (Not String.IsNullOrEmpty(Environment.GetEnvironmentVariable("PROCESSOR_ARCHITEW6432")))) Then
            pf86 = Environment.GetEnvironmentVariable("ProgramFiles(x86)")
        Else
            pf86 = Environment.GetEnvironmentVariable("ProgramFiles")
        End If
        Return pf86
    End Function

    ''' <summary>
    ''' A path equal to the default is stored as an empty override, so MPlayerPath keeps following
    ''' the default; settings are saved only when the stored value changes.
    ''' </summary>
    Public Shared Sub SetMPlayerPath(ByVal path As String)
        If path = MPlayerPathDefault() Then
            If My.Settings.UserMPlayerPath <> "" Then
                My.Settings.UserMPlayerPath = ""
                My.Settings.Save()
            End If
        Else
            If My.Settings.UserMPlayerPath <> path Then
                My.Settings.UserMPlayerPath = path
                My.Settings.Save()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same fallback rule as MPlayerPath: an empty user setting means use the default built from
    ''' the program folder.
    ''' </summary>
    Public Shared Function FFmpegPath() As String
        If My.Settings.UserFFmpegPath = "" Then
            Return FFmpegPathDefault()
        Else
            Return My.Settings.UserFFmpegPath
        End If
    End Function

    Public Shared Function FFmpegPathDefault() As String
        Return GetProgramDir() & "\" & My.Settings.FFmpegpath
    End Function

    ''' <summary>
    ''' Same storage rule as SetMPlayerPath: the default is stored as an empty override and settings
    ''' are saved only when the value changes.
    ''' </summary>
    Public Shared Sub SetFFmpegPath(ByVal path As String)
        If path = FFmpegPathDefault() Then
            If My.Settings.UserFFmpegPath <> "" Then
                My.Settings.UserFFmpegPath = ""
                My.Settings.Save()
            End If
        Else
            If My.Settings.UserFFmpegPath <> path Then
                My.Settings.UserFFmpegPath = path
                My.Settings.Save()
            End If
        End If

    End Sub

#End Region

#Region "Channel Checking"

    ''' <summary>
    ''' Raises ChannelInfoTableChanged only when the stream editor reports that rows were deleted;
    ''' unlike the playlist paths, the main view is not refreshed here.
    ''' </summary>
    Public Sub ChannelDeleteRows(ByVal dgv As DGVChannels, ByVal lst As List(Of DataGridViewRow))
        Dim pedit As New DialogStreamEditor(DataManager)
        If pedit.DeleteChannelRows(dgv, lst) Then
            RaiseEvent ChannelInfoTableChanged()
        End If
    End Sub

    ''' <summary>
    ''' Only an OK result from the stream editor raises the channel-changed event; the dialog is
    ''' disposed either way.
    ''' </summary>
    Public Sub ChannelEditRow(ByVal dr As DataRow)
        Using pedit As New DialogStreamEditor(DataManager, dr)
            If pedit.ShowDialog() = Windows.Forms.DialogResult.OK Then
                RaiseEvent ChannelInfoTableChanged()
            End If
        End Using
    End Sub

    Public Sub ChannelNewRow()
        Using pedit As New DialogStreamEditor(DataManager)
            If pedit.ShowDialog() = Windows.Forms.DialogResult.OK Then
                RaiseEvent ChannelInfoTableChanged()
            End If
        End Using
    End Sub

    Private Sub PerformDBUpgrade()

    End Sub

#End Region

#Region "Player View Format"

    ''' <summary>
    ''' Each view item stores its format number, saves settings and reapplies the table columns at
    ''' once, so the choice persists across runs.
    ''' </summary>
    Private Sub ViewPlayerNameOnlyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ViewPlayerNameOnlyToolStripMenuItem.Click
        My.Settings.PlayerNameFormat = 1
        My.Settings.Save()
        UpdateTreeViewMode()
    End Sub

    ''' <summary>
    ''' This item stores format 6, which the View menu treats the same as 0 when setting check
    ''' marks.
    ''' </summary>
    Private Sub ViewPlayerNameAndIPToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ViewPlayerNameAndIPToolStripMenuItem.Click
        My.Settings.PlayerNameFormat = 6
        My.Settings.Save()
        UpdateTreeViewMode()
    End Sub

    Private Sub ViewIPAddressOnlyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ViewIPAddressOnlyToolStripMenuItem.Click
        My.Settings.PlayerNameFormat = 2
        My.Settings.Save()
        UpdateTreeViewMode()
    End Sub

#End Region

#Region "SetTimeZone"

    Private Sub SetPlayerTimeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SetPlayerTimeToolStripMenuItem.Click
        Dim ipaddr As String = ""
        If m_UCPlayerMain.ActiveIPAddress <> "" Then
            ipaddr = m_UCPlayerMain.ActiveIPAddress
        End If
        DialogSetTimeZone.RunDialog(ipaddr)

    End Sub

#End Region

#Region "Player Maintenance Screen"

    Private Sub BasicControlsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BasicControlsToolStripMenuItem.Click
        If m_UCPlayerMain.ActiveIPAddress.Length = 0 Then
            Exit Sub
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Ctrl+Alt+M asks for a maintenance password. The entered text picks one of four outcomes: two
    ''' turn the interactivity setting on or off, one turns maintenance mode on and shows the extra
    ''' menu items, and any other text turns maintenance mode off and hides them. Ctrl+Alt+S only
    ''' reveals the script tool item.
    ''' </summary>
    Private Sub Main_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.M AndAlso e.Control AndAlso e.Alt Then 'M for Maintenance
            If (DialogMaintenancePassword.ShowDialog = Windows.Forms.DialogResult.OK) Then
                If DialogMaintenancePassword.tbPassword.Text = "interact25" Then
                    My.Settings.enableInteractivity = CStr(True)
                    My.Settings.Save()
                    EnableInteractivityItems(True)
                ElseIf DialogMaintenancePassword.tbPassword.Text = "interact26" Then
                    My.Settings.enableInteractivity = CStr(False)
                    My.Settings.Save()
                    EnableInteractivityItems(False)
                ElseIf DialogMaintenancePassword.tbPassword.Text = "dorsatia1" Then
                    My.Settings.MaintenanceMode = True
                    My.Settings.Save()
                    ' The code passed here is the one SetDorsaTiaOnlyItems matches, which makes
                    ' the file uploader visible.
                    SetDorsaTiaOnlyItems("65CE1")
                    MsgBox.Show(Me, "Special Functions Enabled!", "")
                Else
                    My.Settings.MaintenanceMode = False
                    My.Settings.Save()
                    ' Any code other than the matching one hides the file uploader.
                    SetDorsaTiaOnlyItems("anything")
                    MsgBox.Show(Me, "Special Functions Disabled", "")
                End If
            End If
            ' The key is marked handled only for the Ctrl+Alt+M path; every other key, including
            ' Ctrl+Alt+S, is passed on.
            e.Handled = True
        ElseIf e.KeyCode = Keys.S AndAlso e.Control AndAlso e.Alt Then 'S for QSscript
            ScriptToolTESTONLYToolStripMenuItem.Visible = True
            MsgBox.Show(Me, "QS Script Enabled - Go To Tools->Script Tool", "")
            e.Handled = False
        Else
            e.Handled = False
        End If
    End Sub

    Public Function IsAutoIP() As Boolean
        Return My.Settings.AutoDetect
    End Function

    Public Function UserIP() As String
        Return ""
    End Function

    ''' <summary>
    ''' Applies the saved format number to the player table's visible columns; the view menu
    ''' handlers call this right after saving.
    ''' </summary>
    Private Sub UpdateTreeViewMode()
        Dim vmode As Integer = My.Settings.PlayerNameFormat
        m_UCPlayerTable.ShowColumnsByPlayerObjFormat(vmode)
    End Sub

    ''' <summary>
    ''' Clears every check mark and then checks the item matching the saved format. Formats 0 and 6
    ''' both check the name-and-IP item; 5 and any value outside 0 to 6 leave nothing checked.
    ''' </summary>
    Private Sub ViewToolStripMenuItem_DropDownOpening(sender As Object, e As EventArgs) Handles ViewToolStripMenuItem.DropDownOpening
        ViewPlayerNameAndIPToolStripMenuItem.Checked = False
        ViewPlayerNameOnlyToolStripMenuItem.Checked = False
        ViewIPAddressOnlyToolStripMenuItem.Checked = False
        PlayerMACOnlyToolStripMenuItem.Checked = False
        PlayerMACAndNameToolStripMenuItem.Checked = False

        Select Case My.Settings.PlayerNameFormat
            Case 0
                ViewPlayerNameAndIPToolStripMenuItem.Checked = True
            Case 1
                ViewPlayerNameOnlyToolStripMenuItem.Checked = True
            Case 2
                ViewIPAddressOnlyToolStripMenuItem.Checked = True
            Case 3
                PlayerMACOnlyToolStripMenuItem.Checked = True
            Case 4
                PlayerMACAndNameToolStripMenuItem.Checked = True
            Case 5 'Not Used
            Case 6
                'default
                ViewPlayerNameAndIPToolStripMenuItem.Checked = True
        End Select
    End Sub

    Private Sub PlayerMACOnlyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PlayerMACOnlyToolStripMenuItem.Click
        My.Settings.PlayerNameFormat = 3
        My.Settings.Save()
        UpdateTreeViewMode()
    End Sub

    Private Sub PlayerMACAndNameToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PlayerMACAndNameToolStripMenuItem.Click
        My.Settings.PlayerNameFormat = 4
        My.Settings.Save()
        UpdateTreeViewMode()

    End Sub

    Private Sub CheckForUpdatesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CheckForUpdatesToolStripMenuItem.Click
        DialogCheckForUpdates.ShowDialog()
    End Sub

    Private Sub LoadApplicationToolStripMenuItem1_Click(sender As Object, e As EventArgs)
        If m_UCPlayerMain.ActiveIPAddress.Length = 0 Then
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Opens the info-screen dialog preselected on the active player, the same steps as the
    ''' information screen handler.
    ''' </summary>
    Private Sub IdentifyScreenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles IdentifyScreenToolStripMenuItem.Click
        DialogInfoScreen.PresetSelectedPlayer(ActiveMACAddress)
        DialogInfoScreen.ShowDialog()
    End Sub

End Class
