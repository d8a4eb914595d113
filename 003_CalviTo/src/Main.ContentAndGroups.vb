' Handles the main form's menu and toolbar actions for update checks, player commands, schedules,
' websites, kiosk projects and player groups. Most menu handlers read the selection from
' m_UCPlayerTable, then open a dialog or send a command to one player. Editor helpers run a dialog
' against DataManager; when it reports success they refresh the main view where needed and raise a
' table-changed event so listeners reload. Group handlers edit two tables: DataTableGroupInfo
' holds one row per group (name and description), and DataTableGroups holds one row per group and
' MAC pair. Each group change is written with ApplyChangesToDB before the matching m_UCPlayerTable
' call, so the view follows stored state.
Imports VB = Microsoft.VisualBasic
Imports JWTools
Imports JWTools.JWDB4
Imports CCMServerLib
Imports LayoutDesignerx86
Imports System.IO
Imports System.Net
Imports LibGlobals.Globals
Imports CodeProject.Dialog
Imports DorsatiaPLEX
Imports DorsatiaAPI
Imports CLAppUpdate.UpdateChecker

Partial Public Class Main
    Inherits System.Windows.Forms.Form

#Region " Member Variables "

#End Region '#Region " Member Variables "

#Region " Events "

#End Region

#Region " Methods "

    ''' <summary>
    ''' Receives the update check result. The check can complete on another thread, so the method
    ''' may be called from there; only the UI-thread pass shows anything. The prompt appears only
    ''' when the check had no error and reports an update, and the update dialog opens only if the
    ''' user clicks OK.
    ''' </summary>
    Public Sub CheckUpdateComplete(r As CLAppUpdate.UpdateChecker.UpdateResult)
        ' Invoke runs this same method again on the form's thread with the same result and blocks
        ' the caller until it finishes; the Return stops the off-thread pass from touching any
        ' controls.
        If Me.InvokeRequired Then
            Me.Invoke(New CheckUpdateCompleteDelegate(AddressOf CheckUpdateComplete), New Object() {r})
            Return
        End If

        If r.gotError = False Then
            Dim ver As String = Application.ProductVersion
            ver = ver.Replace(".", "")
            If r.updateObj.update_available Then

                If CodeProject.Dialog.MsgBox.Show(Me, "Update available! Click OK to get update info.", "", MessageBoxButtons.OKCancel) = DialogResult.OK Then
                    My.Forms.DialogCheckForUpdates.ShowDialog()
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' The update check's address: the update server, this version without its dots, and this
    ''' installation's id. Used at start-up and by DialogCheckForUpdates.
    ''' </summary>
    Public Shared Function UpdateCheckURL() As String
        Return My.Settings.UpdateAddress & "/update.php?v=" & Application.ProductVersion.Replace(".", "") & "&id=" & My.Settings.UpdateID
    End Function


    Private Sub WebLoaderToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles WebLoaderToolStripMenuItem.Click

    End Sub

    ''' <summary>
    ''' Packs the VistaDB file at DBPath through the DDA engine and passes the backup flag through.
    ''' Exceptions are caught and discarded, so callers get no signal of whether the pack succeeded.
    ''' </summary>
    Private Sub PackDatabase(ByVal DBPath As String, backup As Boolean)
        Dim de As VistaDB.DDA.IVistaDBDDA
        Try
            de = VistaDB.DDA.VistaDBEngine.Connections.OpenDDA
            de.PackDatabase(DBPath, Nothing, backup, Nothing)
        Catch ex As Exception
        End Try
    End Sub


    Private Sub ToolStripBtnKioskProjects_Click(sender As Object, e As EventArgs) Handles ToolStripBtnKioskProjects.Click
        ' PanelSwitcher is shared by the toolbar buttons; each passes its own user control to
        ' bring forward.
        PanelSwitcher(m_UCKioskProjects)
    End Sub

    Private Sub ToolStripBtnMusic_Click(sender As Object, e As EventArgs) Handles ToolStripBtnMusic.Click
        PanelSwitcher(m_UCMusicPanel)
    End Sub

    ' Updates Player Manager
    Private Sub UpdatePlayerManagerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UpdatePlayerManagerToolStripMenuItem.Click
        Dim lst As List(Of PlayerObj)
        ' The update dialog targets a single player, so zero or several selected players both end
        ' with the prompt.
        lst = m_UCPlayerTable.GetSelectedPlayers
        If lst.Count = 1 Then
            DialogUpdateManager.RunDialog(lst(0), DialogUpdateManager.UpdateType.ut_player_app)
        Else
            JWMsgBox.ShowMsgBox(Me, "Please select one player")
        End If
    End Sub

    Private Sub FileUploaderToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FileUploaderToolStripMenuItem.Click
        Dim ip As String = ""
        ' The uploader is pre-filled with the address of the player active in m_UCPlayerMain. It
        ' is opened with an empty address when none is active.
        If m_UCPlayerMain.ActiveIPAddress.Length <> 0 Then ip = m_UCPlayerMain.ActiveIPAddress
        DialogFileUploader.RunDialog(Me, ip)
    End Sub

    Private Sub PlaybackSyncToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PlaybackSyncToolStripMenuItem.Click
        DialogPlaybackSync.ShowDialog()
    End Sub

    ''' <summary>
    ''' The editor is constructed only to run its row deletion and is never shown. The change event
    ''' is raised only when DeleteWebsiteRows returns True, so a cancelled or failed delete leaves
    ''' listeners alone.
    ''' </summary>
    Public Sub WebsiteDeleteRows(dgv As DGVWebsites, lst As List(Of DataGridViewRow))
        Dim d As DialogWebsiteEditor = New DialogWebsiteEditor(Me.DataManager)
        If True = d.DeleteWebsiteRows(dgv, lst) Then
            RaiseEvent WebsiteInfoTableChanged()
        End If
    End Sub


    ''' <summary>
    ''' Passing the row opens the editor on that website. Only OK raises WebsiteInfoTableChanged;
    ''' any other result closes the dialog with nothing announced.
    ''' </summary>
    Public Sub WebsiteEditRow(dr As DataRow)
        Dim d As DialogWebsiteEditor = New DialogWebsiteEditor(Me.DataManager, dr)

        If d.ShowDialog = Windows.Forms.DialogResult.OK Then
            RaiseEvent WebsiteInfoTableChanged()
        End If
        d.Dispose()

    End Sub

    ''' <summary>
    ''' The same editor is built without a row, which is the form used for a new entry; listeners
    ''' hear about it only on OK.
    ''' </summary>
    Public Sub WebsiteNewRow()
        Dim d As DialogWebsiteEditor = New DialogWebsiteEditor(Me.DataManager)

        If d.ShowDialog = Windows.Forms.DialogResult.OK Then
            RaiseEvent WebsiteInfoTableChanged()
        End If
        d.Dispose()
    End Sub

    ''' <summary>
    ''' The command goes to exactly one selected player. SHOW_INFO's argument pairs with the menu
    ''' caption, 60 for one minute, so it reads as seconds.
    ''' </summary>
    Private Sub For1MinuteToolStripMenuItem_Click_1(sender As Object, e As EventArgs) Handles For1MinuteToolStripMenuItem.Click
        Dim lst As List(Of PlayerObj)
        lst = m_UCPlayerTable.GetSelectedPlayers
        If lst.Count <> 1 Then
            JWMsgBox.ShowMsgBox(Me, "Please select one player")
            Exit Sub
        End If

        Dim player As PlayerObj = lst(0)
        Dim returnResponse As String = ""
        Dim returnMessage As String = ""

        ' MP80Command.Format builds the player-specific command text, which is sent to the
        ' player's IP on XMPORT. Only the boolean result is checked; returnResponse and
        ' returnMessage are filled but not read here.
        If XAPPManagerComm.SendCommand(player.IPAddress, MP80Command.Format(player, "SHOW_INFO(60)"), returnResponse, returnMessage, MP700DEF.XMPORT) = False Then
            JWMsgBox.ShowMsgBox(Me, "Error showing info on player")
        End If
    End Sub

    Private Sub For10MinutesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles For10MinutesToolStripMenuItem.Click
        Dim lst As List(Of PlayerObj)
        lst = m_UCPlayerTable.GetSelectedPlayers
        If lst.Count <> 1 Then
            JWMsgBox.ShowMsgBox(Me, "Please select one player")
            Exit Sub
        End If

        Dim player As PlayerObj = lst(0)
        Dim returnResponse As String = ""
        Dim returnMessage As String = ""

        ' 600 = 10 × 60, the ten-minute form of the same command.
        If XAPPManagerComm.SendCommand(player.IPAddress, MP80Command.Format(player, "SHOW_INFO(600)"), returnResponse, returnMessage, MP700DEF.XMPORT) = False Then
            JWMsgBox.ShowMsgBox(Me, "Error showing info on player")
        End If


    End Sub

    Private Sub HideOnscreenInfoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HideOnscreenInfoToolStripMenuItem.Click
        Dim lst As List(Of PlayerObj)
        lst = m_UCPlayerTable.GetSelectedPlayers
        If lst.Count <> 1 Then
            JWMsgBox.ShowMsgBox(Me, "Please select one player")
            Exit Sub
        End If

        Dim player As PlayerObj = lst(0)
        Dim returnResponse As String = ""
        Dim returnMessage As String = ""

        ' HIDE_INFO takes no argument and goes through the same single-player path as the show
        ' commands.
        If XAPPManagerComm.SendCommand(player.IPAddress, MP80Command.Format(player, "HIDE_INFO"), returnResponse, returnMessage, MP700DEF.XMPORT) = False Then
            JWMsgBox.ShowMsgBox(Me, "Error hiding info on player")
        End If
    End Sub

    Private Sub ToolStripBtnSchedules2_Click(sender As Object, e As EventArgs) Handles ToolStripBtnSchedules2.Click
        PanelSwitcher(m_UCSchedulePanel2)
    End Sub

    ''' <summary>
    ''' Deletion mirrors the website version. After a reported delete, UpdateMainView runs before
    ''' ScheduleInfoTableChanged, so the main view is current by the time listeners react.
    ''' </summary>
    Public Sub Schedule2DeleteRows(dgv As DGVSchedules2, lst As List(Of DataGridViewRow))

        Dim d As DialogScheduleEditor2 = New DialogScheduleEditor2(Me.DataManager)

        If d.DeleteSchedRows(dgv, lst) = True Then
            Call UpdateMainView()
            RaiseEvent ScheduleInfoTableChanged()
        End If

    End Sub

    ''' <summary>
    ''' Opens the schedule editor on an existing row. After OK, the view is refreshed and the event
    ''' raised in the same order as for deletes.
    ''' </summary>
    Public Sub Schedule2EditRow(dr As DataRow)
        Dim d As DialogScheduleEditor2 = New DialogScheduleEditor2(Me.DataManager, dr)

        If d.ShowDialog = Windows.Forms.DialogResult.OK Then
            Call UpdateMainView()
            RaiseEvent ScheduleInfoTableChanged()
        End If
        d.Dispose()

    End Sub

    Public Sub Schedule2NewRow()
        Dim d As DialogScheduleEditor2 = New DialogScheduleEditor2(Me.DataManager)

        If d.ShowDialog = Windows.Forms.DialogResult.OK Then
            Call UpdateMainView()
            RaiseEvent ScheduleInfoTableChanged()
        End If
        d.Dispose()

    End Sub

    ''' <summary>
    ''' ShowMakeCopy runs its own dialog, so there is no instance to dispose here; OK triggers the
    ''' usual refresh and event.
    ''' </summary>
    Public Sub Schedule2CopyRow(dr As DataRow)
        If DialogScheduleEditor2.ShowMakeCopy(Me.DataManager, dr) = Windows.Forms.DialogResult.OK Then
            Call UpdateMainView()
            RaiseEvent ScheduleInfoTableChanged()
        End If
    End Sub


    ''' <summary>
    ''' Moves every old-format schedule row into the Schedules2 table. Each old row's schedule_data
    ''' is deserialized as a WebLoaderProject. Rows that yield Nothing are left untouched in the old
    ''' table, so a rerun meets them again. Converted rows keep their name and description and store
    ''' the data re-serialized as a WebLoaderProject2.
    ''' </summary>
    Private Sub ConvertOldSchedulesToSchedules2()
        Dim oldt As DTScheduleInfo = DataManager.DataTableScheduleInfo
        Dim newt As DTScheduleInfo2 = DataManager.DataTableScheduleInfo2
        Dim dr As DataRow
        Dim msg As String

        msg = ""

        For Each dr In oldt.Table.Rows
            Dim wlp As WebLoaderProject = WebLoaderProject.DeSerialize(oldt.GetData(dr, DTScheduleInfo.cIndex.schedule_data, ""))
            If Not IsNothing(wlp) Then
                Dim wlp2 As WebLoaderProject2 = WebLoaderProject2.ConvertFromObsoleteWebLoaderProject(wlp)
                Dim newDr As DataRow
                newDr = newt.Table.NewRow
                newDr(DTScheduleInfo2.cIndex.schedule_name) = oldt.GetData(dr, DTScheduleInfo.cIndex.schedule_name, "")
                newDr(DTScheduleInfo2.cIndex.description) = oldt.GetData(dr, DTScheduleInfo.cIndex.description, "")
                newDr(DTScheduleInfo2.cIndex.schedule_data) = wlp2.Serialize
                Try
                    newt.Table.Rows.Add(newDr)
                    ' The new table is committed once per converted row; the old row goes only
                    ' once its copy is in the database.
                    If newt.ApplyChangesToDB(msg) Then
                        ' Delete on a row loaded from the database only marks it Deleted, so it
                        ' stays in Rows and the For Each keeps enumerating safely; the actual
                        ' removal waits for the final commit.
                        dr.Delete()
                    Else
                        ' A failed commit takes the new row out of memory so the next
                        ' ApplyChangesToDB does not try it again, and the old row stays in place
                        ' for a later attempt.
                        newt.Table.Rows.Remove(newDr)
                    End If
                Catch ex As Exception
                End Try
            End If
        Next


        Try
            ' Commits in one batch all old-row deletions marked in the loop; exceptions here are
            ' discarded.
            oldt.ApplyChangesToDB(msg)
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Adds a player from values typed into DialogAddPlayer, which receives the group settings from
    ''' My.Settings. After OK, the player limit is checked first, then the MAC is looked up to
    ''' reject duplicates. The player is added with SKIP_IF_EXISTING and the given secure group.
    ''' </summary>
    Private Sub AddPlayerByIPToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddPlayerByIPToolStripMenuItem.Click
        Dim macAddress As String = ""
        Dim playerName As String = ""
        Dim playerIPAddress As String = ""
        Dim useSecureGroup As Boolean = False
        Dim secureGroup As String = ""

        Dim groupEnable As Boolean = My.Settings.PlayerGroupEnable
        Dim playerGroup As String = My.Settings.PlayerGroup

        Dim addedMac As String = ""

        If (DialogAddPlayer.RunDialog(groupEnable, playerGroup, macAddress, playerName, playerIPAddress, useSecureGroup, secureGroup) = DialogResult.OK) Then

            If PlayerLimitReached() Then Exit Sub
            Dim pdb As PlayerDataObj = PlayerDataObj.Instance
            MakePlayerNameFromMAC(macAddress)
            Dim pobj1 As PlayerObj
            pobj1 = pdb.GetPlayerObj(macAddress)

            ' The code treats a non-empty MACAddress on the returned object as meaning the MAC is
            ' already registered.
            If pobj1.MACAddress.Length <> 0 Then
                JWMsgBox.ShowMsgBox(Me, String.Format("Player already exists {0}", pobj1.PlayerName))
                Exit Sub
            Else
                If pdb.AddPlayer(macAddress, playerIPAddress, playerName, PlayerDataObj.AddPlayerOpt.SKIP_IF_EXISTING, secureGroup) Then
                    addedMac = macAddress
                End If

            End If
        End If

        ' addedMac stays empty after a cancel, a reached limit, a duplicate or a failed AddPlayer,
        ' so the tree rebuild, node selection and idle monitor reload run only after a real add.
        If addedMac.Length <> 0 Then
            PopulateTreeView()
            SelectTreeNode(addedMac)
            ReloadIdleStatusMonitor()
        End If
    End Sub

    ''' <summary>
    ''' Keeps the kiosk-projects toolbar button, its trailing separator and m_UCPlayerMain's kiosk
    ''' support switched together, so the panel and the toolbar never disagree.
    ''' </summary>
    Private Sub EnableInteractivityItems(enable As Boolean)
        If enable Then

            ToolStripBtnKioskProjects.Visible = True
            ToolStripSeparatorEnd.Visible = True

            ' setup the user control to match
            m_UCPlayerMain.EnableKioskProjects(True)
        Else

            ToolStripBtnKioskProjects.Visible = False
            ToolStripSeparatorEnd.Visible = False

            ' setup the user control to match
            m_UCPlayerMain.EnableKioskProjects(False)
        End If
    End Sub

    Public Sub KioskProjectsDeleteRows(dgv As DGVKioskProjects, RowsToDelete As List(Of DataGridViewRow))
        Dim d As DGVKioskProjects = dgv
        Dim AffectedRows As List(Of DataRow)
        Dim msg As String

        ' clear them all
        d.SelectNone()
        ' select the rows to delete
        For Each r In RowsToDelete
            r.Selected = True
        Next


        AffectedRows = d.GetSelectedRows

        If AffectedRows.Count = 0 Then
            CodeProject.Dialog.MsgBox.Show(d.DGV, "Please select item(s) to delete", "")
        ElseIf CodeProject.Dialog.MsgBox.Show(d.DGV, "Are you sure you want to delete the selected item(s)?", "", MessageBoxButtons.YesNo) <> DialogResult.Yes Then
            Exit Sub
        End If

        Dim r2 As DataRow
        Dim fn As String
        For Each r2 In AffectedRows
            ' ProjectSettings holds the path of each project's settings file. The file is removed
            ' from disk before the rows go, and a failure to delete it is ignored so the row
            ' deletion still proceeds.
            fn = mDataManager.DataTableKioskProjectInfo.GetData(r2, DTKioskProjectInfo.cIndex.ProjectSettings, "")
            Try
                If System.IO.File.Exists(fn) Then
                    System.IO.File.Delete(fn)
                End If
            Catch ex As Exception

            End Try

        Next

        ' Deletes the grid's selected rows, which are exactly the ones selected above.
        DGVEditor._DeleteSelectedRows(d)

        msg = ""
        ' On a failed write RejectChanges brings the deleted rows back in memory so the grid
        ' matches the database; the settings files removed above stay deleted.
        If d.CCMDT.ApplyChangesToDB(msg) = False Then
            CodeProject.Dialog.MsgBox.Show(d.DGV, "Database error!" & msg, "")
            d.CCMDT.Table.RejectChanges()
            Exit Sub
        End If

        UpdateMainView()
        RaiseEvent KioskProjectInfoTableChanged()

    End Sub

    ''' <summary>
    ''' Gives other code the same refresh and event that follow a kiosk project delete, for use
    ''' after a project changes.
    ''' </summary>
    Public Sub KioskProjectUpdated()
        UpdateMainView()
        RaiseEvent KioskProjectInfoTableChanged()
    End Sub

#Region " NEW "

    Private Sub ToolStripPlayerTableTest_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub ToolStripBtnPlayerTableTest_Click(sender As Object, e As EventArgs)
        PanelSwitcher(m_UCPlayerTable)
    End Sub


    Private Sub PlayersToolStripMenuItem_DropDownOpening(sender As Object, e As EventArgs) Handles PlayersToolStripMenuItem.DropDownOpening

    End Sub


    Private Sub PlayerTable_SelectionChanged(sender As UserControlPlayerTable.UCPlayerTable)
        UpdateMainView()
    End Sub

    ''' <summary>
    ''' Forwards the table control's list straight to DeletePlayer.
    ''' </summary>
    Private Sub PlayerTable_DeletePlayerRequested(sender As UserControlPlayerTable.UCPlayerTable, pList As List(Of PlayerObj))
        DeletePlayer(pList)
    End Sub

    ''' <summary>
    ''' The player argument is not passed on; EditPlayer is called without arguments.
    ''' </summary>
    Private Sub PlayerTable_EditPlayer(sender As UserControlPlayerTable.UCPlayerTable, player As PlayerObj)
        EditPlayer()
    End Sub


    ''' <summary>
    ''' Lets the user pick or type a group name for the given players. The pick dialog receives
    ''' every existing name from DataTableGroupInfo. A name not in that list creates and commits a
    ''' new group row first. Membership rows are then added per player, and the table control is
    ''' told either to add a whole group or to extend an existing one.
    ''' </summary>
    Private Sub DoAddPlayersToGroup(pList As List(Of PlayerObj))

        Dim dt As DTGroupInfo
        Dim dr As DataRow
        Dim msg As String = ""
        Dim GroupNames As List(Of String)

        dt = mDataManager.DataTableGroupInfo

        GroupNames = New List(Of String)
        For Each dr In dt.Table.Rows
            GroupNames.Add(CStr(dr(DTGroupInfo.cIndex.group_name)))
        Next


        Dim name As String
        name = ""
        If Not DialogResult.OK = DialogGroupPick.RunDialog(GroupNames, name) Then
            Exit Sub
        End If

        Dim newGroup As Boolean = False

        If Not GroupNames.Contains(name) Then
            dr = dt.Table.NewRow
            dt.SetData(dr, DTGroupInfo.cIndex.group_name, name)
            dt.SetData(dr, DTGroupInfo.cIndex.description, "")

            Try
                dt.Table.Rows.Add(dr)
                dt.ApplyChangesToDB(msg)
            Catch ex As Exception
                JWMsgBox.ShowMsgBox(Me, "Database error creating new group!")
                Exit Sub
            End Try

            newGroup = True
        End If

        ' With an empty list a new group is stored, but the method returns before the table
        ' control is told about it.
        If pList.Count = 0 Then Exit Sub

        Dim DTG As DTGroups = mDataManager.DataTableGroups

        For Each p In pList
            ' k(1) declares two elements, indexes 0 and 1, matching the two-column membership key.
            Dim k(1) As String
            k(0) = name
            k(1) = p.MACAddress


            ' Find with an array matches the table's primary key columns in order, group name then
            ' MAC. An existing pair is skipped, so adding a player twice changes nothing.
            If IsNothing(DTG.Table.Rows.Find(k)) Then

                Dim dr2 As DataRow = DTG.Table.NewRow
                DTG.SetData(dr2, DTGroups.cIndex.group_name, name)
                DTG.SetData(dr2, DTGroups.cIndex.MacAddress, p.MACAddress)

                Try
                    DTG.Table.Rows.Add(dr2)
                    ' Each membership row is committed on its own. On an exception the remaining
                    ' players are skipped and the view is not updated, while rows already
                    ' committed stay stored.
                    DTG.ApplyChangesToDB(msg)
                Catch ex As Exception
                    JWMsgBox.ShowMsgBox(Me, "Database error adding players to group!")
                    Exit Sub
                End Try
            End If

        Next

        ' now update the table
        If newGroup Then
            m_UCPlayerTable.AddGroup(name, pList)
        Else
            m_UCPlayerTable.AddPlayersToGroup(name, pList)
        End If


    End Sub

    Private Sub PlayerTable_AddPlayerToGroupRequested(sender As UserControlPlayerTable.UCPlayerTable, pList As List(Of PlayerObj))
        DoAddPlayersToGroup(pList)

    End Sub

    ''' <summary>
    ''' Removes the players' membership rows, either from every group when allGroups is True or from
    ''' groupName only. All deletions are committed in one ApplyChangesToDB, and the table control
    ''' is updated only after that write. Returns False only when the write throws.
    ''' </summary>
    Private Function DoRemovePlayerFromGroup(pList As List(Of PlayerObj), groupName As String, allGroups As Boolean) As Boolean

        Dim dt As DTGroups
        Dim msg As String
        dt = mDataManager.DataTableGroups
        msg = ""
        Dim SelectedMacList As New List(Of String)

        If allGroups Then
            ' Rows loaded from the database stay in Rows after Delete, marked Deleted, so deleting
            ' while enumerating does not disturb the loop.
            For Each r As DataRow In mDataManager.DataTableGroups.Table.Rows
                For Each p In pList
                    ' String.Compare with no options is case-sensitive, so MACs must match in case
                    ' to be removed. Exit For stops checking further players once a row is
                    ' deleted.
                    If String.Compare(CStr(r(DTGroups.cIndex.MacAddress)), p.MACAddress) = 0 Then
                        r.Delete()
                        Exit For
                    End If
                Next
            Next
        Else
            ' For a group named Lobby this builds the filter group_name='Lobby', after
            ' EscapeFilterValue has processed the name.
            Dim filter As String = String.Format("{0}='{1}'", DTGroups.cIndex.group_name.ToString, JWTools.Util.EscapeFilterValue(groupName, True))
            Dim rowArray() As DataRow = dt.Table.Select(filter)

            For Each r In rowArray

                For Each p In pList
                    If String.Compare(CStr(r(DTGroups.cIndex.MacAddress)), p.MACAddress) = 0 Then
                        r.Delete()
                        Exit For
                    End If
                Next

            Next

        End If


        Try
            dt.ApplyChangesToDB(msg)
        Catch ex As Exception
            JWMsgBox.ShowMsgBox(Me, "Error removing players!")
            Return False
        End Try

        ' Both branches build the same MAC list; only the table control call differs.
        If allGroups Then
            For Each p In pList
                SelectedMacList.Add(p.MACAddress)
            Next
            m_UCPlayerTable.RemovePlayersFromAllGroups(SelectedMacList)
        Else
            For Each p In pList
                SelectedMacList.Add(p.MACAddress)
            Next
            m_UCPlayerTable.RemovePlayersFromGroup(groupName, SelectedMacList)
        End If

        Return True
    End Function

    Private Sub PlayerTable_RemovePlayerFromGroupRequest(sender As UserControlPlayerTable.UCPlayerTable, groupName As String, pList As List(Of PlayerObj))
        ' Nothing is removed unless the user answers Yes.
        If JWMsgBox.ShowQuestionBox(Me, "Remove player(s) from group?", "Yes", "No") <> DialogResult.Yes Then
            Exit Sub
        End If

        DoRemovePlayerFromGroup(pList, groupName, False)

    End Sub


    ''' <summary>
    ''' Deletes a group in two commits. Its membership rows in DataTableGroups go first, while their
    ''' MACs are collected; then the group row in DataTableGroupInfo is deleted. If the second write
    ''' throws, the view drops only the members, which matches the database, where the memberships
    ''' are gone but the group row remains.
    ''' </summary>
    Public Sub PlayerTable_DeleteGroupRequest(sender As UserControlPlayerTable.UCPlayerTable, groupName As String)
        If JWMsgBox.ShowQuestionBox(Me, "Delete group?", "Yes", "No") <> DialogResult.Yes Then
            Exit Sub
        End If

        Dim dt As DTGroups
        Dim msg As String
        dt = mDataManager.DataTableGroups
        msg = ""


        ' For Lobby the filter reads [group_name]='Lobby'; the brackets quote the column name.
        Dim filter As String = String.Format("[{0}]='{1}'", DTGroups.cIndex.group_name.ToString, JWTools.Util.EscapeFilterValue(groupName, True))

        Dim rowArray() As DataRow = dt.Table.Select(filter)

        ' gather list of all players that was in the group
        Dim SelectedMacList As New List(Of String)

        For Each r In rowArray
            SelectedMacList.Add(CStr(r(DTGroups.cIndex.MacAddress)))
            r.Delete()
        Next

        ' lets delete the players from the group

        Try
            dt.ApplyChangesToDB(msg)
        Catch ex As Exception
            JWMsgBox.ShowMsgBox(Me, "Failed to delete players from group!")
            Exit Sub
        End Try

        ' let's delete the group from the DataTableGroupInfo
        Dim dtg As DTGroupInfo
        Dim r2 As DataRow
        dtg = mDataManager.DataTableGroupInfo

        ' Find with a single value means DataTableGroupInfo is keyed by group name alone.
        r2 = dtg.Table.Rows.Find(groupName)

        If Not IsNothing(r2) Then
            r2.Delete()
            Try
                dtg.ApplyChangesToDB(msg)
            Catch ex As Exception
                JWMsgBox.ShowMsgBox(Me, "Failed to delete group!")
                m_UCPlayerTable.RemovePlayersFromGroup(groupName, SelectedMacList)
                Exit Sub
            End Try
        End If


        m_UCPlayerTable.RemoveGroup(groupName)

    End Sub

    ''' <summary>
    ''' Edits a group's name and description through DialogNewGroup, which receives every existing
    ''' group name. When the returned name already has a row, as it does when the name is unchanged,
    ''' only that row's description is written. Otherwise the original row is renamed and committed,
    ''' its membership rows are renamed and committed, and the table control is updated last.
    ''' </summary>
    Public Sub PlayerTable_EditGroupRequest(sender As UserControlPlayerTable.UCPlayerTable, originalGroupName As String)
        Dim msg As String = ""
        Dim groupName As String = originalGroupName
        Dim groupDescription As String = ""

        ' get item that we're editing from db if it's there
        Dim groupNameList As List(Of String) = New List(Of String)
        Dim dtg As DTGroupInfo = mDataManager.DataTableGroupInfo
        Dim dr As DataRow
        For Each r As DataRow In dtg.Table.Rows
            ' Columns are read by position here: 0 is the group name and 1 is the description, the
            ' same positions GetGroupList uses.
            Dim itemName As String = CStr(r(0))
            groupNameList.Add(itemName)
        Next

        dr = dtg.Table.Rows.Find(originalGroupName)
        If Not IsNothing(dr) Then
            groupDescription = CStr(dr(1))
        End If

        If DialogResult.OK = DialogNewGroup.RunDialog(groupNameList, groupName, groupDescription, False) Then

            dtg = mDataManager.DataTableGroupInfo
            dr = dtg.Table.Rows.Find(groupName)
            If Not IsNothing(dr) Then
                dtg.SetData(dr, DTGroupInfo.cIndex.description, groupDescription)
                Try
                    dtg.ApplyChangesToDB(msg)
                Catch ex As Exception
                    JWMsgBox.ShowMsgBox(Me, "Database error writing description")
                End Try

            Else
                dr = dtg.Table.Rows.Find(originalGroupName)
                If Not IsNothing(dr) Then
                    dtg.SetData(dr, DTGroupInfo.cIndex.group_name, groupName)
                    dtg.SetData(dr, DTGroupInfo.cIndex.description, groupDescription)

                    Try
                        dtg.ApplyChangesToDB(msg)
                    Catch ex As Exception
                        JWMsgBox.ShowMsgBox(Me, "Database error updating group!")
                        Exit Sub
                    End Try

                    ' need to change all members in the DTGroups table, potentially lots of them
                    ' the update fails if there are thousands.  So what we do is change all the dr sequentially and when we reach the end,
                    ' then do an applychanges.
                    Dim dtmem As DTGroups = mDataManager.DataTableGroups
                    Dim filter As String = String.Format("{0}='{1}'", DTGroups.cIndex.group_name.ToString, JWTools.Util.EscapeFilterValue(originalGroupName, True))
                    Dim rowArray() As DataRow = dtmem.Table.Select(filter)

                    For Each r In rowArray
                        ' Column 0 of DataTableGroups is the group name, the same column the
                        ' filter above selects on.
                        r(0) = groupName
                    Next
                    Try
                        dtmem.ApplyChangesToDB(msg)
                    Catch ex As Exception
                        JWMsgBox.ShowMsgBox(Me, "Database error renaming group!")
                        Exit Sub
                    End Try

                    'now update the view
                    m_UCPlayerTable.RenameGroup(originalGroupName, groupName)
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Builds the flat list shown by the player table. Each group entry is followed by its members,
    ''' so Lobby with two members gives the Lobby group, then player A, then player B. A member is
    ''' skipped when its MAC no longer resolves to a player with a MAC. A player with an empty name
    ''' is shown as "&lt;no label&gt;".
    ''' </summary>
    Private Function GetGroupList() As List(Of PlayerDGVObj)
        Dim dtGI As DTGroupInfo = mDataManager.DataTableGroupInfo
        Dim dtG As DTGroups = mDataManager.DataTableGroups
        Dim PlayerList As List(Of PlayerDGVObj) = New List(Of PlayerDGVObj)

        For Each r As DataRow In dtGI.Table.Rows
            Dim groupName As String = CStr(r(0))
            PlayerList.Add(PlayerDGVObj.CreateGroup(groupName, CStr(r(1))))

            ' The column name comes from DTGroupInfo.cIndex but is applied to DataTableGroups, so
            ' both tables rely on the same group_name column name.
            Dim rowArray() As DataRow = dtG.Table.Select(String.Format("[{0}]='{1}'", DTGroupInfo.cIndex.group_name.ToString, JWTools.Util.EscapeFilterValue(groupName, True)))
            For Each r2 As DataRow In rowArray
                ' find the player and put it in with playerName if available
                Dim player As PlayerObj = PlayerDataObj.Instance.GetPlayerObj(CStr(r2(1)))

                Dim playerName As String = "<no label>"
                If Not IsNothing(player) AndAlso player.MACAddress <> String.Empty Then
                    If player.PlayerName <> String.Empty Then
                        playerName = player.PlayerName
                    End If
                    PlayerList.Add(PlayerDGVObj.CreateGroupedPlayer(groupName, 11, playerName, player.MACAddress, player.IPAddress))
                End If
            Next
        Next

        Return PlayerList
    End Function


    Private Sub DeleteToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles DeleteToolStripMenuItem1.Click
        Dim lst As List(Of PlayerObj)
        lst = m_UCPlayerTable.GetSelectedPlayers
        DeletePlayer(lst)
    End Sub

    Private Sub AddPlayersToGroupToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddPlayersToGroupToolStripMenuItem.Click
        Dim lst As List(Of PlayerObj)
        lst = m_UCPlayerTable.GetSelectedPlayers
        ' The menu path insists on at least one selected player before opening the group picker.
        If lst.Count = 0 Then
            JWMsgBox.ShowMsgBox(Me, "Add Players To Group", "Please select one or more players")
            Exit Sub
        End If
        DoAddPlayersToGroup(lst)


    End Sub

#End Region

#End Region

End Class
