' A dialog that edits eight hardware button rows and one inactivity-loop row in a grid, then turns
' that grid into an MP500ButtonConfiguration. The configuration can be saved to the button
' configuration data table, sent to the selected player, or handed to the USB loader dialog. Load
' builds the rows once, and the cell-click handler fills the type, source and transition cells
' through selection dialogs. Fill and MakeMP700Configuration convert between the grid and the
' configuration object by fixed column positions, so the rows must already exist. Opening and
' saving share the last configuration name, which seeds the save dialog and the caption label.
Imports CCMServerLib

Public Class Dialog6ButtonCfg2
    ''' <summary>
    ''' Guards the row-building part of Load so rows are added only once if the same form instance
    ''' is shown again; the player list and the send button state are still refreshed on every load.
    ''' </summary>
    Private mbInitialized As Boolean = False

    ''' <summary>
    ''' Target of LoadButtonConfigToPlayer, set by the caller through Player or by a user choice in
    ''' the combo; while it is Nothing the send button is disabled on load.
    ''' </summary>
    Private mPlayer As PlayerObj

    ''' <summary>
    ''' Name of the configuration last opened or saved; it prefills the save dialog and is compared
    ''' after a successful save to decide whether the caption changes. Empty means none yet.
    ''' </summary>
    Private m_LastLoadedConfiguration As String = ""

    ''' <summary>
    ''' The grid holds BUTTON_COUNT + 1 rows, the last one (index 8) being the inactivity loop; the
    ''' click handler tests row indexes against a literal 8, so changing the count also means
    ''' changing those checks.
    ''' </summary>
    Const BUTTON_COUNT As Integer = 8

    ''' <summary>
    ''' Positions used by MakeMP700Configuration and Fill; they must match the order in which Load
    ''' adds values to each row. The click handler looks columns up by name instead.
    ''' </summary>
    Const COL_INDEX_ENABLE As Integer = 0
    Const COL_INDEX_ITEM As Integer = 1
    Const COL_INDEX_TYPE As Integer = 2
    Const COL_INDEX_SOURCE As Integer = 3
    Const COL_INDEX_PLAYMODE As Integer = 4
    Const COL_INDEX_LED_MODE As Integer = 5
    Const COL_INDEX_TRANSITION As Integer = 6
    Const COL_INDEX_VIDEO_BTN As Integer = 7
    Const COL_INDEX_PLAYLIST_BTN As Integer = 8
    Const COL_INDEX_PL_LAYOUT_BTN As Integer = 9
    Const COL_INDEX_TRANSITION_BTN As Integer = 10
    Const COL_INDEX_RESET_BTN As Integer = 11


    ''' <summary>
    ''' Set before showing the dialog to preselect a player; FillPlayerList matches it to a combo
    ''' entry by IP address.
    ''' </summary>
    Public Property Player() As PlayerObj
        Get
            Return mPlayer
        End Get
        Set(ByVal value As PlayerObj)
            mPlayer = value
        End Set
    End Property

    ''' <summary>
    ''' Only closes the dialog; the grid is stored or sent through the save, send and USB buttons.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds the grid on the first load only, then refreshes the player combo and enables sending
    ''' only when a player is known.
    ''' </summary>
    Private Sub Dialog6ButtonCfg2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


        If Not mbInitialized Then

            ' EditOnEnter lets a combo cell open on the first click instead of needing a second
            ' one.
            DataGridView1.EditMode = DataGridViewEditMode.EditOnEnter

            Dim bEnabled As Boolean = False


            Dim sMedia As String = "Button 1"
            Dim sType As String = "<not set>"
            Dim sSource As String = "<not set>"


            Dim srcVideo As String = "Video"
            Dim srcPlaylist As String = "Playlist"
            Dim srcPlaylistPlusLayout As String = "Playlist+Layout"
            Dim srcTransition As String = "Transition"
            Dim srcReset As String = "Reset"

            ' Each button row gets twelve values in column order: enabled, label, type and source
            ' placeholders, play mode, LED mode, transition, then the texts of the five button
            ' columns. CellContentClick picks its action from that button text.
            For iBtn As Integer = 1 To BUTTON_COUNT
                bEnabled = True
                sMedia = "Button " & iBtn
                sType = "<not set>"
                sSource = "<not set>"


                Dim vals As New List(Of Object)
                vals.Add(bEnabled)
                vals.Add(sMedia)
                vals.Add(sType)
                vals.Add(sSource)
                vals.Add("play once")
                vals.Add("none")
                vals.Add("none")
                vals.Add(srcVideo)
                vals.Add(srcPlaylist)
                vals.Add(srcPlaylistPlusLayout)
                vals.Add(srcTransition)
                vals.Add(srcReset)

                Dim rownum As Integer = DataGridView1.Rows.Add(vals.ToArray)

            Next

            ' The idle row differs only in play mode "loop" and transition "N/A", since the
            ' transition button does nothing for this row.
            bEnabled = True
            sMedia = "Inactivity Loop"
            sType = "<not set>"
            sSource = "<not set>"


            Dim valsLoop As New List(Of Object)
            valsLoop.Add(bEnabled)
            valsLoop.Add(sMedia)
            valsLoop.Add(sType)
            valsLoop.Add(sSource)
            valsLoop.Add("loop")
            valsLoop.Add("none")
            valsLoop.Add("N/A")
            valsLoop.Add(srcVideo)
            valsLoop.Add(srcPlaylist)
            valsLoop.Add(srcPlaylistPlusLayout)
            valsLoop.Add(srcTransition)
            valsLoop.Add(srcReset)

            DataGridView1.Rows.Add(valsLoop.ToArray)

            ' Makes both combo columns editable on every row before the idle row's own settings
            ' are applied below.
            For Each Item As DataGridViewRow In DataGridView1.Rows
                Dim dgComboBoxCell As DataGridViewComboBoxCell = CType(Item.Cells("colPlayMode"), DataGridViewComboBoxCell)
                dgComboBoxCell.ReadOnly = False

                Dim dgComboBoxCell2 As DataGridViewComboBoxCell = CType(Item.Cells("colLedMode"), DataGridViewComboBoxCell)
                dgComboBoxCell2.ReadOnly = False


            Next


            ' The idle row is always the last row; its play mode is locked to "loop", and its LED
            ' cell gets its own item list, which replaces the list that cell shows.
            If DataGridView1.Rows.Count <> 0 Then
                ' Disable the play mode combo box
                Dim currentRow As DataGridViewRow = DataGridView1.Rows(DataGridView1.Rows.Count - 1)
                Dim dgComboBoxCellPlayMode As DataGridViewComboBoxCell = CType(currentRow.Cells("colPlayMode"), DataGridViewComboBoxCell)
                dgComboBoxCellPlayMode.ReadOnly = True

                Dim dgComboBoxCellLedMode As DataGridViewComboBoxCell = CType(currentRow.Cells("colLedMode"), DataGridViewComboBoxCell)
                dgComboBoxCellLedMode.Items.Clear()
                dgComboBoxCellLedMode.Items.Add("none")
                dgComboBoxCellLedMode.Items.Add("on")
                dgComboBoxCellLedMode.Items.Add("off")
                dgComboBoxCellLedMode.Items.Add("blink")
                dgComboBoxCellLedMode.Items.Add("rotate 1")
                dgComboBoxCellLedMode.Items.Add("rotate 2")
                dgComboBoxCellLedMode.Items.Add("marquee 1")
                dgComboBoxCellLedMode.Items.Add("marquee 2")
                dgComboBoxCellLedMode.Items.Add("marquee 3")
                dgComboBoxCellLedMode.Items.Add("marquee 4")

            End If


            ' Sizes the grid to fit every row, the header and 4 pixels of border, so no scrolling
            ' is needed; e.g. nine rows of 22 pixels and a 23-pixel header give 198 + 23 + 4 =
            ' 225.
            Dim iHeight As Integer = 0
            For Each row As DataGridViewRow In DataGridView1.Rows
                iHeight += row.Height

            Next
            iHeight += DataGridView1.ColumnHeadersHeight
            iHeight += 4 'border

            DataGridView1.Height = iHeight

            ' Selection colours equal the normal colours, so the selected cell is not shown
            ' highlighted.
            DataGridView1.DefaultCellStyle.SelectionBackColor = DataGridView1.DefaultCellStyle.BackColor
            DataGridView1.DefaultCellStyle.SelectionForeColor = DataGridView1.DefaultCellStyle.ForeColor

            mbInitialized = True
        End If

        ' Runs on every load, outside the guard, so the list reflects the current players each
        ' time the dialog opens.
        FillPlayerList()

        ' Sending needs a target; choosing a player in the combo also enables it.
        If Not IsNothing(mPlayer) Then
            Me.btnSetVideos.Enabled = True
        Else
            Me.btnSetVideos.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Header clicks come with row index -1 and are ignored. A checkbox click toggles the cell
    ''' here; a button cell runs the action named by its text on the clicked row.
    ''' </summary>
    Private Sub DataGridView1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

        If e.RowIndex >= 0 Then

            Dim curCell As Object = DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex)
            ' Exact type comparison, so only these two cell types match and any other cell is
            ' ignored.
            If curCell.GetType Is GetType(DataGridViewCheckBoxCell) Then
                Dim cbCell As DataGridViewCheckBoxCell = CType(curCell, DataGridViewCheckBoxCell)
                ' Flips the checkbox directly so one click changes it; an unset value converts to
                ' False and becomes True.
                If CBool(cbCell.Value) = True Then
                    cbCell.Value = False
                Else
                    cbCell.Value = True
                End If
            ElseIf curCell.GetType Is GetType(DataGridViewButtonCell) Then
                Dim btnCell As DataGridViewButtonCell = CType(curCell, DataGridViewButtonCell)
                ' On OK the source gets the chosen file when one was returned, and the type
                ' becomes "video" either way; Cancel leaves the row unchanged.
                If btnCell.Value = "Video" Then
                    Dim sFile As String = ""
                    Dim Rslt As Windows.Forms.DialogResult = DialogSelectVideo.RunDialog(0, sFile)
                    If Rslt = Windows.Forms.DialogResult.OK Then
                        Dim srcCol As DataGridViewColumn = Me.DataGridView1.Columns.Item("colSource")
                        Dim dataCell As DataGridViewCell = Me.DataGridView1.Rows(e.RowIndex).Cells(srcCol.Index)
                        If Not IsNothing(sFile) Then
                            dataCell.Value = sFile
                        End If

                        Dim typeCol As DataGridViewColumn = Me.DataGridView1.Columns.Item("colType")
                        Dim sCurType As String = "video"

                        Me.DataGridView1.Rows(e.RowIndex).Cells(typeCol.Index).Value = sCurType

                    End If
                ElseIf btnCell.Value = "Playlist" Then
                    ' The selected name is read from the playlist dialog after it closes; the type
                    ' becomes "playlist" on OK even if no name came back.
                    Dim Rslt As Windows.Forms.DialogResult = DialogSelectPlaylist.ShowDialog
                    If Rslt = Windows.Forms.DialogResult.OK Then
                        Dim srcCol As DataGridViewColumn = Me.DataGridView1.Columns.Item("colSource")
                        Dim dataCell As DataGridViewCell = Me.DataGridView1.Rows(e.RowIndex).Cells(srcCol.Index)
                        Dim sPlaylist As String = DialogSelectPlaylist.SelectedPlaylist
                        If Not IsNothing(sPlaylist) Then
                            dataCell.Value = sPlaylist
                        End If
                        Dim typeCol As DataGridViewColumn = Me.DataGridView1.Columns.Item("colType")
                        Dim sCurType As String = "playlist"

                        Me.DataGridView1.Rows(e.RowIndex).Cells(typeCol.Index).Value = sCurType

                    End If
                ElseIf btnCell.Value = "Playlist+Layout" Then
                    Dim sPlaylist As String = ""
                    Dim sLayoutName As String = ""
                    Dim nOverlapMode As Integer = 0


                    Dim typeCol As DataGridViewColumn = Me.DataGridView1.Columns.Item("colType")
                    Dim typeCell As DataGridViewCell = Me.DataGridView1.Rows(e.RowIndex).Cells(typeCol.Index)

                    Dim srcCol As DataGridViewColumn = Me.DataGridView1.Columns.Item("colSource")
                    Dim dataCell As DataGridViewCell = Me.DataGridView1.Rows(e.RowIndex).Cells(srcCol.Index)

                    ' A row already holding a playlist+layout value is parsed back into its
                    ' playlist, layout and overlap mode so the dialog opens preset; otherwise it
                    ' starts with empty names and overlap mode 0.
                    If typeCell.Value = "playlist+layout" Then
                        MP500ButtonConfiguration.ParsePlaylistLayoutString(CStr(dataCell.Value), sPlaylist, sLayoutName, nOverlapMode)
                    End If

                    Dim Rslt As Windows.Forms.DialogResult = DialogSelectPlaylistAndLayout.RunDialog(sPlaylist, sLayoutName, nOverlapMode)

                    If Rslt = Windows.Forms.DialogResult.OK Then
                        ' The combined friendly string is stored only when both names are set;
                        ' otherwise the source gets the playlist name alone. The type depends only
                        ' on whether a layout name was returned.
                        If sPlaylist.Length <> 0 AndAlso sLayoutName.Length <> 0 Then
                            dataCell.Value = MP500ButtonConfiguration.MakeFriendlyPlaylistLayoutString(sPlaylist, sLayoutName, nOverlapMode)
                        Else
                            dataCell.Value = sPlaylist
                        End If

                        If sLayoutName.Length <> 0 Then
                            typeCell.Value = "playlist+layout"
                        Else
                            typeCell.Value = "playlist"
                        End If
                    End If
                ElseIf btnCell.Value = "Transition" Then
                    ' No transition for the idle loop
                    If e.RowIndex < 8 Then
                        ' The transition cell shows TransitionType as text, while the
                        ' GPIOTransition object itself lives in the cell's Tag.
                        Dim transitionCol As DataGridViewColumn = Me.DataGridView1.Columns.Item("colTransition")
                        Dim transitionCell As DataGridViewCell = Me.DataGridView1.Rows(e.RowIndex).Cells(transitionCol.Index)

                        Dim tr As GPIOTransition = Nothing
                        ' A cell that was never edited or loaded has no Tag, so an empty
                        ' transition is created for the dialog to start from.
                        If IsNothing(transitionCell.Tag) Then
                            tr = New GPIOTransition("")
                        Else
                            tr = CType(transitionCell.Tag, GPIOTransition)
                        End If

                        ' Only on OK are the cell text and Tag replaced; MakeMP700Configuration
                        ' reads the Tag, not the text.
                        Dim Rslt As Windows.Forms.DialogResult = DialogButtonTransition.RunDialog(tr)
                        If Rslt = Windows.Forms.DialogResult.OK Then
                            transitionCell.Value = tr.TransitionType
                            transitionCell.Tag = tr
                        End If
                    End If
                ElseIf btnCell.Value = "Reset" Then
                    ' Reset returns the row to its defaults: placeholders for source and type, LED
                    ' "none" and enabled. Button rows also get "play once" and a fresh empty
                    ' transition, while the idle row keeps "loop" and has no transition.
                    Dim srcCol As DataGridViewColumn = Me.DataGridView1.Columns.Item("colSource")
                    Dim dataCell As DataGridViewCell = Me.DataGridView1.Rows(e.RowIndex).Cells(srcCol.Index)

                    Dim typeCol As DataGridViewColumn = Me.DataGridView1.Columns.Item("colType")
                    Dim typeCell As DataGridViewCell = Me.DataGridView1.Rows(e.RowIndex).Cells(typeCol.Index)

                    Dim enableCol As DataGridViewColumn = Me.DataGridView1.Columns.Item("colEnable")
                    Dim enableCell As DataGridViewCell = Me.DataGridView1.Rows(e.RowIndex).Cells(enableCol.Index)

                    dataCell.Value = "<not set>"
                    typeCell.Value = "<not set>"

                    Dim currentRow As DataGridViewRow = DataGridView1.Rows(e.RowIndex)
                    Dim dgComboBoxCellPlayMode As DataGridViewComboBoxCell = CType(currentRow.Cells("colPlayMode"), DataGridViewComboBoxCell)
                    If e.RowIndex < 8 Then
                        dgComboBoxCellPlayMode.Value = "play once"
                    End If

                    Dim dgComboBoxCellLedMode As DataGridViewComboBoxCell = CType(currentRow.Cells("colLedMode"), DataGridViewComboBoxCell)
                    dgComboBoxCellLedMode.Value = "none"

                    ' Reset the transition - not for idle loop
                    If Not e.RowIndex >= 8 Then
                        Dim tr As New GPIOTransition("")
                        Dim transitionCol As DataGridViewColumn = Me.DataGridView1.Columns.Item("colTransition")
                        Dim transitionCell As DataGridViewCell = Me.DataGridView1.Rows(e.RowIndex).Cells(transitionCol.Index)
                        transitionCell.Value = tr.TransitionType
                        transitionCell.Tag = tr
                    End If

                    enableCell.Value = True
                End If


            End If
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the sorted player combo from the shared player list, each item being the PlayerObj
    ''' shown as name, MAC and IP. It then selects the player given through Player by IP address, or
    ''' the first sorted entry when none was given.
    ''' </summary>
    Private Sub FillPlayerList()

        cboxPlayer.Items.Clear()
        cboxPlayer.Sorted = True
        Dim plyrList As List(Of PlayerObj) = PlayerDataObj.Instance.GetPlayerObjList
        For Each py As PlayerObj In plyrList
            py.ToStringFormat = PlayerObj.FORMAT_NAME_MAC_IP
            Dim iIndex As Integer = cboxPlayer.Items.Add(py)
            ' The item at the returned index is the player just added, so its Tag refers to
            ' itself; SelectionChangeCommitted reads the player back from it.
            cboxPlayer.Items(iIndex).Tag = py
        Next
        ' Selecting in code does not raise SelectionChangeCommitted, so with no preset player
        ' mPlayer stays Nothing and sending stays disabled until the user picks an entry.
        If IsNothing(mPlayer) Then
            If plyrList.Count <> 0 Then
                cboxPlayer.SelectedIndex = 0
            End If
        Else
            ' With an empty IP no match is attempted, and the cleared combo is left with no
            ' selection.
            If mPlayer.IPAddress.Length <> 0 Then
                For Each item As PlayerObj In cboxPlayer.Items
                    If item.IPAddress = mPlayer.IPAddress Then
                        cboxPlayer.SelectedItem = item
                        Exit For
                    End If
                Next
            End If
        End If


    End Sub

    ''' <summary>
    ''' Reads the first BUTTON_COUNT rows, in row order, into single-button entries, then the last
    ''' row into the idle-loop entry. Cell text such as "&lt;not set&gt;" is copied as it stands. It
    ''' needs the rows built by Load.
    ''' </summary>
    Private Function MakeMP700Configuration() As MP500ButtonConfiguration
        Dim btnConfig As New MP500ButtonConfiguration



        For i As Integer = 0 To BUTTON_COUNT - 1

            Dim ctl As New MP500SingleButtonConfig

            Dim row As DataGridViewRow = DataGridView1.Rows(i)

            Dim bEnabled As Boolean = CBool(row.Cells(COL_INDEX_ENABLE).Value)
            Dim sType As String = CStr(row.Cells(COL_INDEX_TYPE).Value)
            Dim sSource As String = CStr(row.Cells(COL_INDEX_SOURCE).Value)
            Dim sPlayMode As String = CStr(row.Cells(COL_INDEX_PLAYMODE).Value)
            Dim sLedMode As String = CStr(row.Cells(COL_INDEX_LED_MODE).Value)

            ctl.Enabled = bEnabled
            ctl.SourceType = sType
            ctl.SourceValue = sSource
            ctl.PlayMode = sPlayMode
            ctl.LedMode = sLedMode

            ' Rows without a transition object get an empty definition, which Fill later shows as
            ' "none".
            If Not IsNothing(row.Cells(COL_INDEX_TRANSITION).Tag) Then
                Dim tr As GPIOTransition = CType(row.Cells(COL_INDEX_TRANSITION).Tag, GPIOTransition)
                ctl.TransitionDef = tr.ToTransitionDefString
            Else
                ctl.TransitionDef = ""
            End If

            btnConfig.ButtonConfigurationList.Add(ctl)
        Next


        ' The inactivity loop
        Dim idleRow As DataGridViewRow = DataGridView1.Rows(BUTTON_COUNT)

        Dim idleEnabled As Boolean = CBool(idleRow.Cells(COL_INDEX_ENABLE).Value)
        Dim sIdleType As String = CStr(idleRow.Cells(COL_INDEX_TYPE).Value)
        Dim sIdleSource As String = CStr(idleRow.Cells(COL_INDEX_SOURCE).Value)
        Dim sIdlePlayMode As String = CStr(idleRow.Cells(COL_INDEX_PLAYMODE).Value)
        Dim sIdleLedMode As String = CStr(idleRow.Cells(COL_INDEX_LED_MODE).Value)

        ' The idle-loop entry takes no transition, so that column of the idle row is not read.
        Dim inactivityCtl As New MP500IdleLoopConfig

        inactivityCtl.Enabled = idleEnabled
        inactivityCtl.SourceType = sIdleType
        inactivityCtl.SourceValue = sIdleSource
        inactivityCtl.PlayMode = sIdlePlayMode
        inactivityCtl.LedMode = sIdleLedMode

        btnConfig.IdleLoopConfiguration = inactivityCtl

        Return btnConfig
    End Function

    ''' <summary>
    ''' Sends the current grid, not a saved configuration, to the player chosen in the combo or
    ''' given through Player.
    ''' </summary>
    Private Sub btnSetVideos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetVideos.Click
        LoadButtonConfigToPlayer()
    End Sub

    Private Sub cboxPlayer_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboxPlayer.SelectionChangeCommitted
        ' The item's Tag is the PlayerObj itself, set in FillPlayerList, and the late-bound read
        ' returns that player.
        Dim py As PlayerObj = cboxPlayer.SelectedItem.Tag
        mPlayer = py

        Me.btnSetVideos.Enabled = True
    End Sub

    ''' <summary>
    ''' Looks up the chosen name by primary key in the button configuration table, whose column 2
    ''' holds the serialized configuration. A missing row or empty text shows an error and leaves
    ''' the grid unchanged.
    ''' </summary>
    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        Dim rslt As DialogResult = DialogOpenButtonConfig.ShowDialog

        If rslt = Windows.Forms.DialogResult.OK Then
            Dim bError As Boolean = False

            Dim dtType As DTButtonConfig = Main.DataManager.DataTableButtonConfig

            Dim configName As String = DialogOpenButtonConfig.SelectedConfiguration
            ' Does the configuration exist in the button configuration data table?
            Dim dr As DataRow = dtType.Table.Rows.Find(configName)

            If Not IsNothing(dr) Then
                Dim allText As String = CStr(dtType.GetData(dr, 2, ""))


                If allText.Length <> 0 Then

                    Dim bc As MP500ButtonConfiguration = MP500ButtonConfiguration.DeSerialize(allText)

                    ' Fill reports its own errors, so the name and caption are updated whenever
                    ' text was found for the row.
                    Fill(bc)

                    m_LastLoadedConfiguration = configName
                    Me.Label1.Text = "Button Configuration: " & configName

                Else
                    bError = True
                End If
            Else
                bError = True
            End If


            If bError Then
                CodeProject.Dialog.MsgBox.Show(Me, "Error opening configuration", "")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Saves under the name from the save dialog, prefilled with the last name. An existing row is
    ''' overwritten only after a Yes; otherwise a new row is created with the name in column 0 and
    ''' the text in column 2, and then the changes are written to the database.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        DialogSaveButtonConfig.ConfigurationName = m_LastLoadedConfiguration
        Dim rslt As DialogResult = DialogSaveButtonConfig.ShowDialog

        If rslt = Windows.Forms.DialogResult.OK Then
            Dim bc As MP500ButtonConfiguration = MakeMP700Configuration()

            Dim dtType As DTButtonConfig = Main.DataManager.DataTableButtonConfig

            Dim allText As String = ""

            Dim configName As String = DialogSaveButtonConfig.ConfigurationName
            ' Does the configuration exist in the button configuration data table?
            Dim dr As DataRow = dtType.Table.Rows.Find(DialogSaveButtonConfig.ConfigurationName)

            If Not IsNothing(dr) Then

                ' Answering No returns before the table is touched.
                Dim rslt2 As DialogResult = CodeProject.Dialog.MsgBox.Show(Me, configName & " exists. Overwrite?", "", MessageBoxButtons.YesNo)
                If rslt2 = Windows.Forms.DialogResult.No Then
                    Return
                End If

                allText = bc.Serialize
                dtType.SetData(dr, 2, allText)
            Else
                Dim newDR As DataRow = dtType.Table.NewRow

                dtType.SetData(newDR, 0, DialogSaveButtonConfig.ConfigurationName)

                allText = bc.Serialize
                dtType.SetData(newDR, 2, allText)

                dtType.Table.Rows.Add(newDR)
            End If

            Dim errText As String = ""
            ' The stored name and caption change only when the database accepts the changes.
            Dim bRslt As Boolean = dtType.ApplyChangesToDB(errText)
            If Not bRslt Then
                CodeProject.Dialog.MsgBox.Show(Me, "Failed to save configuration.", "")
            Else
                If m_LastLoadedConfiguration <> configName Then
                    m_LastLoadedConfiguration = configName
                    Me.Label1.Text = "Button Configuration: " & configName
                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' Reverse of MakeMP700Configuration, and it expects at least BUTTON_COUNT button entries;
    ''' fewer makes the item lookup throw. The catch then shows a message, and rows already filled
    ''' keep their new values.
    ''' </summary>
    Private Sub Fill(ByVal bc As MP500ButtonConfiguration)

        Try

            For i As Integer = 0 To BUTTON_COUNT - 1

                Dim btnCfg As MP500SingleButtonConfig = bc.ButtonConfigurationList.Item(i)

                Dim row As DataGridViewRow = DataGridView1.Rows(i)

                row.Cells(COL_INDEX_ENABLE).Value = btnCfg.Enabled
                row.Cells(COL_INDEX_TYPE).Value = btnCfg.SourceType
                row.Cells(COL_INDEX_SOURCE).Value = btnCfg.SourceValue
                row.Cells(COL_INDEX_PLAYMODE).Value = btnCfg.PlayMode
                ' An empty LED mode is shown as "none", so the combo still shows an entry from its
                ' list.
                If btnCfg.LedMode = String.Empty Then
                    row.Cells(COL_INDEX_LED_MODE).Value = "none"
                Else
                    row.Cells(COL_INDEX_LED_MODE).Value = btnCfg.LedMode
                End If
                ' An empty definition clears the Tag, so a later save writes an empty transition
                ' again.
                If btnCfg.TransitionDef = String.Empty Then
                    row.Cells(COL_INDEX_TRANSITION).Value = "none"
                    row.Cells(COL_INDEX_TRANSITION).Tag = Nothing
                Else

                    ' The definition is parsed into a GPIOTransition kept in the Tag, so saving
                    ' again writes it back through ToTransitionDefString.
                    Dim tr As GPIOTransition = New GPIOTransition(btnCfg.TransitionDef)

                    row.Cells(COL_INDEX_TRANSITION).Value = tr.TransitionType
                    row.Cells(COL_INDEX_TRANSITION).Tag = tr

                End If
            Next

            ' The idle row's transition cell is left as it is, since the idle-loop entry carries
            ' no transition.
            Dim idleRow As DataGridViewRow = DataGridView1.Rows(BUTTON_COUNT)

            idleRow.Cells(COL_INDEX_ENABLE).Value = bc.IdleLoopConfiguration.Enabled
            idleRow.Cells(COL_INDEX_TYPE).Value = bc.IdleLoopConfiguration.SourceType
            idleRow.Cells(COL_INDEX_SOURCE).Value = bc.IdleLoopConfiguration.SourceValue
            idleRow.Cells(COL_INDEX_PLAYMODE).Value = bc.IdleLoopConfiguration.PlayMode
            If bc.IdleLoopConfiguration.LedMode = String.Empty Then
                idleRow.Cells(COL_INDEX_LED_MODE).Value = "none"
            Else
                idleRow.Cells(COL_INDEX_LED_MODE).Value = bc.IdleLoopConfiguration.LedMode
            End If

        Catch ex As Exception
            JWMsgBox.ShowMsgBox(Me, "Unable to open button configuration!")
        End Try

    End Sub

    Private Sub btnUSBFlashDriveLoader_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUSBFlashDriveLoader.Click
        ' Built from the grid as it stands, so unsaved edits reach the USB loader too.
        Dim bc As MP500ButtonConfiguration = MakeMP700Configuration()

        DialogButtonUSBLoader.RunDialog(bc)


    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        HelpManager.ShowHelp(IO.Path.Combine("tools", "index.html#button-setup"))
    End Sub


    ''' <summary>
    ''' Loads a playlist by name from the playlist info table, deserializing column 2, and replaces
    ''' each image or video item with a new item named from column 1 of the found media row. The
    ''' original name is kept when no row is found. Returns an empty PlayListObj when the name or
    ''' text is missing.
    ''' </summary>
    Public Overloads Function GetPLO(ByVal dtm As DTMedia, ByVal dti As DTImages, ByVal plname As String) As PlayListObj
        Dim dtType As DTPlaylistInfo = Main.DataManager.DataTablePlaylistInfo

        ' Does the playlist exist in the playlist data table?
        Dim dr As DataRow = dtType.Table.Rows.Find(plname)

        Dim pl As New PlayListObj
        If Not IsNothing(dr) Then
            Dim sAllText As String = CStr(dtType.GetData(dr, 2, ""))

            If sAllText.Length <> 0 Then

                pl = PlayListObj.DeSerialize(sAllText)

                ' Replace the image name entries with corresponding UID
                ' Playlist uses the filename
                Dim sVideoName As String = ""
                For i As Integer = 0 To pl.PlayList.Count - 1
                    Dim plItem As PlaylistItem = pl.PlayList(i)
                    If plItem.Type = PlaylistItem.PlaylistItemType.pliImage Then
                        sVideoName = plItem.FileName

                        Dim drImg As DataRow = dti.Table.Rows.Find(sVideoName)

                        ' Only the type, duration and file name are set on the new image item.
                        Dim plItemNew As New PlaylistItem
                        plItemNew.Type = PlaylistItem.PlaylistItemType.pliImage
                        plItemNew.Duration = plItem.Duration
                        If Not IsNothing(drImg) Then
                            plItemNew.FileName = CStr(dtm.GetData(drImg, 1, sVideoName))
                            pl.PlayList(i) = plItemNew
                        Else
                            plItemNew.FileName = sVideoName
                            pl.PlayList(i) = plItemNew
                        End If
                    ElseIf plItem.Type = PlaylistItem.PlaylistItemType.pliVideo Then
                        sVideoName = plItem.FileName

                        Dim dr2 As DataRow = dtm.Table.Rows.Find(sVideoName)

                        Dim plItemNew As New PlaylistItem
                        If Not IsNothing(dr2) Then
                            plItemNew.FileName = CStr(dtm.GetData(dr2, 1, sVideoName))
                            pl.PlayList(i) = plItemNew
                        Else
                            plItemNew.FileName = sVideoName
                            pl.PlayList(i) = plItemNew
                        End If
                    ElseIf plItem.Type = PlaylistItem.PlaylistItemType.pliChannelTuner Then
                        ' Channel tuner items are replaced by copies; item types other than image,
                        ' video and tuner stay in place.
                        Dim itemNew As PlaylistItem = plItem.Copy
                        pl.PlayList(i) = itemNew
                    End If
                Next

            End If
        End If

        Return pl
    End Function


    ''' <summary>
    ''' Builds the configuration from the grid and sends it to the single selected player over a
    ''' PlayerTNET300 set up with the HTTP server port from the application settings.
    ''' </summary>
    Private Sub LoadButtonConfigToPlayer()
        Dim plyrList As New List(Of PlayerObj)
        plyrList.Add(Me.mPlayer)


        Dim bc As MP500ButtonConfiguration = MakeMP700Configuration()

        Dim tnet As New PlayerTNET300
        tnet.Initialize("", CInt(My.Settings.httpServerPort))

        tnet.LoadButtonConfiguration(plyrList, bc)
    End Sub

End Class
