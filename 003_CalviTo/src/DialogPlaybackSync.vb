' Shows a single shared, modeless dialog that reads and sets the playback sync mode of the players
' listed in the player database. Each player gets one grid row with a select box, the player
' object and checkboxes for sync source, sync client, no sync and offset adjust. The buttons hand
' the selected players to Main.TNETLoader as a get or set action, with TLEventHandler registered
' as the callback. Result events may come in off the UI thread, so FillPlayers and EnableItems
' marshal to it, redraw the checkboxes and re-enable the buttons. A hidden ColColorCode cell
' stores each row's colour state so the grid-wide selection colour can follow it.
Imports System.Runtime.InteropServices

Public Class DialogPlaybackSync

    'Enum EnableState
    Public Enum EnableState
        es_reading_sync_state = 0
        es_start_load_app = 1
        es_load_app_error = 2
        es_load_app_success = 3
        es_start_get_ver = 4
    End Enum


    Public Enum RowColorCode
        color_good
        color_normal
        color_nocomm
        color_notselected
    End Enum

    'GUI updates from background
    Private Delegate Sub EnableItemsDelegate(ByVal enable As Boolean)
    Private Delegate Sub FillPlayersDelegate(ByVal results As List(Of TNETLoader.SyncResult))

    ''' <summary>
    ''' The one instance that RunDialog reuses on every call, so only one copy of the dialog is ever
    ''' open.
    ''' </summary>
    Private Shared DLG As New DialogPlaybackSync

    Private mAllowClose As Boolean = False

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Shows the dialog without blocking the caller, because it sets Visible rather than calling
    ''' ShowDialog. On the first show, the Load handler runs Initialize a second time. A call made
    ''' while the dialog is open leaves the grid, its ticks and any pending action as they are.
    ''' </summary>
    Public Shared Sub RunDialog(ByVal owner As IWin32Window, ByVal selectedPlayerIP As String)
        If (DLG.Visible = False) Then
            DLG.mAllowClose = False
            DLG.Initialize()
            DLG.Owner = owner
            DLG.Visible = True
        Else
            'Don't do anything - we're already showing.
        End If
    End Sub

    Private Sub DialogPlaybackSync_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Selection colours are made equal to the normal cell colours, so a selected row looks
        ' unselected until colorCodeRow or SelectionChanged picks a colour.
        DGVPlayers.DefaultCellStyle.SelectionBackColor = DGVPlayers.DefaultCellStyle.BackColor
        DGVPlayers.DefaultCellStyle.SelectionForeColor = DGVPlayers.DefaultCellStyle.ForeColor

        Initialize()
    End Sub

    ''' <summary>
    ''' Callback registered with SetTLEventHandler before each PerformAction. Both result events
    ''' redraw the grid, then re-enable the buttons that were disabled when the action started.
    ''' ETOperationComplete and any other event type change nothing.
    ''' </summary>
    Private Sub TLEventHandler(ByVal eo As TNETLoader.TLEventObj)
        Dim et As TNETLoader.TLEventType = eo.EventType

        Select Case et
            Case TNETLoader.TLEventType.ET_get_sync_results
                Dim esr As TNETLoader.ed_get_sync_results = eo.EventTypeData
                FillPlayers(esr.syncResults)
                EnableItems(True)

            Case TNETLoader.TLEventType.ET_set_sync_results
                Dim esr As TNETLoader.ed_set_sync_results = eo.EventTypeData
                FillPlayers(esr.getSyncResults)
                EnableItems(True)

            Case TNETLoader.TLEventType.ETOperationComplete

        End Select
    End Sub

  
    ''' <summary>
    ''' Rebuilds the grid from the player database, so any earlier ticks and colours are lost. The
    ''' buttons are disabled while rows are added.
    ''' </summary>
    Private Sub Initialize()
        EnableItems(False)

        'Get the players in the database
        Dim pl As List(Of PlayerObj)
        pl = PlayerDataObj.Instance().GetPlayerObjList()

        DGVPlayers.Rows.Clear()

        For Each p As PlayerObj In pl
            ' Values are filled into the columns by position: False, the PlayerObj itself, then
            ' three False values. Cells after the fifth keep their defaults. The player object
            ' stored here is what later code reads back through the ColPlayer cell.
            Dim row As New List(Of Object)
            row.Add(False)
            row.Add(p)
            row.Add(False)
            row.Add(False)
            row.Add(False)
            DGVPlayers.Rows.Add(row.ToArray)
        Next

        EnableItems(True)
    End Sub

    ''' <summary>
    ''' Collects the players whose ColSelect box is ticked and starts an asynchronous read of their
    ''' sync mode. The buttons stay disabled until TLEventHandler receives a result event. If no row
    ''' is ticked, an empty list is sent.
    ''' </summary>
    Private Sub GetConfiguration()
        Dim gsm As New TNETLoader.args_get_player_sync_mode
        Dim pdo As PlayerDataObj = PlayerDataObj.Instance()

        'Get  the list of players to retrieve from the dialog 
        Dim players As New List(Of PlayerObj)
        For Each DGVRow As DataGridViewRow In DGVPlayers.Rows
            If DGVRow.Cells("ColSelect").Value = True Then
                players.Add(DGVRow.Cells("ColPlayer").Value)
            End If
        Next
        gsm.players = players
        EnableItems(False)
        With Main.TNETLoader
            .SetTLEventHandler(AddressOf TLEventHandler)
            .PerformAction(TNETLoader.Commands.get_player_sync_mode, gsm)
        End With
    End Sub

    ''' <summary>
    ''' Invoke is synchronous, so when TLEventHandler calls this from another thread, the grid is
    ''' fully redrawn before EnableItems is queued.
    ''' </summary>
    Private Sub FillPlayers(ByVal results As List(Of TNETLoader.SyncResult))
        If InvokeRequired Then
            Invoke(New FillPlayersDelegate(AddressOf FillPlayers), New Object() {results})
        Else
            'Init everything to false.
            For Each r As DataGridViewRow In DGVPlayers.Rows
                colorCodeRow(r, RowColorCode.color_normal)
                Dim scSS As DataGridViewCheckBoxCell = r.Cells("ColSyncSource")
                Dim scSC As DataGridViewCheckBoxCell = r.Cells("ColSyncClient")
                Dim scNS As DataGridViewCheckBoxCell = r.Cells("ColNoSync")
                Dim scOA As DataGridViewCheckBoxCell = r.Cells("ColOffsetAdjust")

                scSS.Value = False
                scSC.Value = False
                scNS.Value = False
                scOA.Value = False
            Next

            'Now, fill it in with the correct values
            For Each sr As TNETLoader.SyncResult In results
                ' A result is matched to a row by MAC address, and only the first matching row is
                ' updated. Results for players not in the grid are ignored.
                For Each r As DataGridViewRow In DGVPlayers.Rows
                    Dim p As PlayerObj = r.Cells("ColPlayer").Value
                    If p.MACAddress = sr.pobj.MACAddress Then
                        Dim scSS As DataGridViewCheckBoxCell = r.Cells("ColSyncSource")
                        Dim scSC As DataGridViewCheckBoxCell = r.Cells("ColSyncClient")
                        Dim scNS As DataGridViewCheckBoxCell = r.Cells("ColNoSync")
                        Dim scOA As DataGridViewCheckBoxCell = r.Cells("ColOffsetAdjust")

                        If sr.gotError Then
                            'Leave the background color as it is
                            Exit For
                        Else
                            colorCodeRow(r, RowColorCode.color_good)

                            'Parse the response.
                            Dim resstr As String = ""
                            Dim offsetyn As Boolean = False

                            'The response is either "server", or "client,<true/false for offset>" or "none"
                            If sr.ResultMessage.Contains(",") Then
                                Dim parts() As String = sr.ResultMessage.Split(",")
                                If parts.Count > 1 Then
                                    resstr = parts(0)
                                    If parts(1) = "true" Then
                                        offsetyn = True
                                    End If
                                End If
                            Else
                                resstr = sr.ResultMessage
                            End If

                            'Now, figure out what mode the player is in
                            If resstr = "server" Then
                                scSS.Value = True
                            ElseIf resstr = "client" Then
                                scSC.Value = True
                            ElseIf resstr = "none" Then
                                scNS.Value = True
                            End If

                            'offset stuff
                            If offsetyn Then
                                scOA.Value = True
                            End If
                            Exit For
                        End If
                    End If

                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' BeginInvoke only queues the call and returns, so a background caller does not wait for the
    ''' buttons to change state.
    ''' </summary>
    Private Sub EnableItems(ByVal enable As Boolean)
        If InvokeRequired Then
            BeginInvoke(New EnableItemsDelegate(AddressOf EnableItems), New Object() {enable})
        Else
            btnExit.Enabled = enable
            btnApply.Enabled = enable
            btnGetConfiguration.Enabled = enable
            btnSelectAll.Enabled = enable
            btnSelectNone.Enabled = enable

        End If
    End Sub
    'Transform checkbox clicks to the underlying cell values, which is weird.
    Private Sub DGVPlayers_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DGVPlayers.CellContentClick
        'Ignore column and row headers
        If (e.RowIndex >= 0) Then
            Dim dc As DataGridViewCell = DGVPlayers.Rows(e.RowIndex).Cells(e.ColumnIndex)
            ' The exact type check means only checkbox cells are toggled. Clicks on the player
            ' column or other cells fall through untouched.
            If dc.GetType Is GetType(DataGridViewCheckBoxCell) Then
                Dim cb As DataGridViewCheckBoxCell = dc
                ' Convert.ToBoolean turns an empty (Nothing) value into False, so the first click
                ' on a blank box ticks it.
                If (Convert.ToBoolean(cb.Value)) Then
                    cb.Value = False
                Else
                    cb.Value = True
                End If

                'Handle special case of changing other values
                Dim col As DataGridViewColumn = DGVPlayers.Columns(e.ColumnIndex)
                ' The loop covers every other row. Any such row whose source box is ticked has it
                ' cleared and No Sync ticked instead.
                If String.Compare(col.Name, "ColSyncSource") = 0 Then
                    'if sync source is selected, de-select all other sync sources.
                    For ctr = 0 To DGVPlayers.RowCount - 1
                        cb = DGVPlayers.Rows(ctr).Cells(e.ColumnIndex)
                        If ctr <> e.RowIndex AndAlso cb.Value = True Then
                            DirectCast(DGVPlayers.Rows(ctr).Cells("ColNoSync"), DataGridViewCheckBoxCell).Value = True
                            cb.Value = False
                        End If
                    Next

                    'Don't allow client to be selected, since we only allow one sync source.
                    dc = DGVPlayers.Rows(e.RowIndex).Cells("ColSyncClient")
                    cb = DirectCast(dc, DataGridViewCheckBoxCell)
                    cb.Value = False

                    'Don't allow none to be selected, since we must have source.
                    dc = DGVPlayers.Rows(e.RowIndex).Cells("ColNoSync")
                    cb = DirectCast(dc, DataGridViewCheckBoxCell)
                    cb.Value = False

                ElseIf String.Compare(col.Name, "ColNoSync") = 0 Then
                    'If no sync, don't change - since no change in selection should occur.

                    'Don't allow client to be selected, since we only allow one sync source.
                    dc = DGVPlayers.Rows(e.RowIndex).Cells("ColSyncClient")
                    cb = DirectCast(dc, DataGridViewCheckBoxCell)
                    cb.Value = False

                    'Don't allow sync source to be selected, since we only want ONE sync source.
                    dc = DGVPlayers.Rows(e.RowIndex).Cells("ColSyncSource")
                    cb = DirectCast(dc, DataGridViewCheckBoxCell)
                    cb.Value = False

                ElseIf String.Compare(col.Name, "ColSyncClient") = 0 Then
                    'If sync client, then don't allow sync source to be selected, since we only want ONE sync source.
                    'Don't allow none to be selected, since we must have source.
                    dc = DGVPlayers.Rows(e.RowIndex).Cells("ColNoSync")
                    cb = DirectCast(dc, DataGridViewCheckBoxCell)
                    cb.Value = False

                    'Don't allow sync source to be selected, since we only want ONE sync source.
                    dc = DGVPlayers.Rows(e.RowIndex).Cells("ColSyncSource")
                    cb = DirectCast(dc, DataGridViewCheckBoxCell)
                    cb.Value = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the set request from the ticked rows by writing the requested mode into each player's
    ''' Tag. Client takes priority over no sync, and no sync over source, if more than one is
    ''' ticked. Worked examples: client with offset ticked gives "client,true"; source with offset
    ''' clear gives "server,false"; no mode ticked gives "none". The buttons stay disabled until the
    ''' set-results event reaches TLEventHandler.
    ''' </summary>
    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        EnableItems(False)

        Dim _players As New List(Of PlayerObj)

        For ctr = 0 To DGVPlayers.RowCount - 1
            Dim cbx As DataGridViewCheckBoxCell = DGVPlayers.Rows(ctr).Cells("ColSelect")
            ' Comparing with False, instead of testing for True, includes any row whose select
            ' value is not equal to False.
            If Not cbx.Value = False Then
                Dim pobj As PlayerObj = DGVPlayers.Rows(ctr).Cells("ColPlayer").Value
                Dim cbxsc As DataGridViewCheckBoxCell = DGVPlayers.Rows(ctr).Cells("ColSyncClient")
                Dim cbxoa As DataGridViewCheckBoxCell = DGVPlayers.Rows(ctr).Cells("ColOffsetAdjust")
                If Convert.ToBoolean(cbxsc.Value) = True Then
                    ' Boolean.ToString gives "True" or "False", and lowering it matches the
                    ' lower-case "true" that FillPlayers looks for when parsing replies.
                    pobj.Tag = String.Format("client,{0}", (Convert.ToBoolean(cbxoa.Value).ToString().ToLower))
                ElseIf DirectCast(DGVPlayers.Rows(ctr).Cells("ColNoSync"), DataGridViewCheckBoxCell).Value = True Then
                    pobj.Tag = "none"
                ElseIf DirectCast(DGVPlayers.Rows(ctr).Cells("ColSyncSource"), DataGridViewCheckBoxCell).Value = True Then
                    pobj.Tag = String.Format("server,{0}", (Convert.ToBoolean(cbxoa.Value).ToString().ToLower))
                Else
                    'Don't save this just yet - user must select a configuration
                    pobj.Tag = "none"
                End If
                _players.Add(pobj)
            End If
        Next


        ' The player objects are passed by reference, so their Tag values are what the set action
        ' reads. Unticked players are not sent.
        Dim ssm As New TNETLoader.args_set_player_sync_mode
        ssm.players = _players

        With Main.TNETLoader
            .SetTLEventHandler(AddressOf TLEventHandler)
            .PerformAction(TNETLoader.Commands.set_player_sync_mode, ssm)
        End With
    End Sub

    Private Sub btnGetConfiguration_Click(sender As Object, e As EventArgs) Handles btnGetConfiguration.Click
        GetConfiguration()
    End Sub

    ''' <summary>
    ''' Only the ColSelect boxes change. Mode ticks stay as they are, and nothing is sent until
    ''' Apply or Get Configuration is clicked.
    ''' </summary>
    Private Sub btnSelectNone_Click(sender As Object, e As EventArgs) Handles btnSelectNone.Click
        For Each row As DataGridViewRow In DGVPlayers.Rows
            row.Cells("ColSelect").Value = False
        Next
    End Sub

    Private Sub btnSelectAll_Click(sender As Object, e As EventArgs) Handles btnSelectAll.Click
        For Each row As DataGridViewRow In DGVPlayers.Rows
            row.Cells("ColSelect").Value = True
        Next
    End Sub

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        HelpManager.ShowHelp(System.IO.Path.Combine("tools", "index.html#playback-sync"))
    End Sub

  
    Private Sub enableCell(ByVal dc As DataGridViewCell, ByVal enabled As Boolean)

        dc.ReadOnly = Not enabled
        If enabled Then
            dc.Style.BackColor = Color.LightGreen
            dc.Style.ForeColor = dc.OwningColumn.DefaultCellStyle.ForeColor
        Else
            dc.Style.BackColor = Color.LightGray
            dc.Style.ForeColor = Color.DarkGray
        End If
    End Sub

    ''' <summary>
    ''' Sets both colours on every cell of the row and records "good" or an empty string in
    ''' ColColorCode for SelectionChanged. The no-comm and not-selected codes give the same grey
    ''' look. The grid-wide selection colour changes only if this row is currently selected, because
    ''' DefaultCellStyle applies to every row.
    ''' </summary>
    Private Sub colorCodeRow(ByVal dr As DataGridViewRow, ByVal code As RowColorCode)
        For Each dc As DataGridViewCell In dr.Cells
            Select Case code
                Case RowColorCode.color_good
                    dc.Style.BackColor = Color.LightGreen
                    dc.Style.ForeColor = dc.OwningColumn.DefaultCellStyle.ForeColor
                    dr.Cells("ColColorCode").Value = "good"
                Case RowColorCode.color_normal
                    dc.Style.BackColor = dc.OwningColumn.DefaultCellStyle.BackColor
                    dc.Style.ForeColor = dc.OwningColumn.DefaultCellStyle.ForeColor
                    dr.Cells("ColColorCode").Value = ""
                Case RowColorCode.color_notselected, RowColorCode.color_nocomm
                    dc.Style.BackColor = Color.LightGray
                    dc.Style.ForeColor = Color.DarkGray
                    dr.Cells("ColColorCode").Value = ""
            End Select
        Next
        If dr.Selected Then
            Select Case code
                Case RowColorCode.color_good
                    DGVPlayers.DefaultCellStyle.SelectionBackColor = Color.LightGreen
                    DGVPlayers.DefaultCellStyle.SelectionForeColor = DGVPlayers.DefaultCellStyle.ForeColor
                Case RowColorCode.color_normal, RowColorCode.color_nocomm, RowColorCode.color_notselected
                    DGVPlayers.DefaultCellStyle.SelectionBackColor = DGVPlayers.DefaultCellStyle.BackColor
                    DGVPlayers.DefaultCellStyle.SelectionForeColor = DGVPlayers.DefaultCellStyle.ForeColor
            End Select

        End If

    End Sub

    ''' <summary>
    ''' Only the first selected row decides the shared selection colour: green when its ColColorCode
    ''' is "good", otherwise the normal background. With several rows selected, the others take the
    ''' same colour.
    ''' </summary>
    Private Sub DGVPlayers_SelectionChanged(sender As Object, e As EventArgs) Handles DGVPlayers.SelectionChanged
        If (DGVPlayers.SelectedRows.Count <> 0) Then
            If DGVPlayers.SelectedRows(0).Cells("ColColorCode").Value = "good" Then
                DGVPlayers.DefaultCellStyle.SelectionBackColor = Color.LightGreen
                DGVPlayers.DefaultCellStyle.SelectionForeColor = DGVPlayers.DefaultCellStyle.ForeColor
            Else
                DGVPlayers.DefaultCellStyle.SelectionBackColor = DGVPlayers.DefaultCellStyle.BackColor
                DGVPlayers.DefaultCellStyle.SelectionForeColor = DGVPlayers.DefaultCellStyle.ForeColor
            End If
        End If
    End Sub
End Class
