''' <summary>
''' The player list: one row per player, then (in group mode) each group followed by its players.
''' Every row's Tag is a PlayerDGVObj; a player row outside the groups has an empty GroupName. The
''' status image is kept per MAC address, so all rows of one player show the same image. The table
''' only shows; changes to players and groups are asked of the owner through the events.
''' </summary>
Public Class UCPlayerTable

    Public Event SelectionChanged(ByVal sender As UCPlayerTable)
    Public Event DeletePlayerRequested(ByVal sender As UCPlayerTable, ByVal pList As List(Of PlayerObj))
    Public Event EditPlayer(ByVal sender As UCPlayerTable, ByVal player As PlayerObj)
    Public Event AddPlayerToGroupRequested(ByVal sender As UCPlayerTable, ByVal pList As List(Of PlayerObj))
    Public Event RemovePlayerFromGroupRequest(ByVal sender As UCPlayerTable, ByVal groupName As String, ByVal pList As List(Of PlayerObj))
    Public Event DeleteGroupRequest(ByVal sender As UCPlayerTable, ByVal groupName As String)
    Public Event EditGroupRequest(ByVal sender As UCPlayerTable, ByVal originalGroupName As String)

    ''' <summary>Shows the groups below the players.</summary>
    Public Property GroupMode As Boolean
    ''' <summary>Offers Delete only while exactly one player is selected.</summary>
    Public Property SinglePlayerDelete As Boolean

    Private mPlayers As New Dictionary(Of String, PlayerObj)
    Private mNodeImages As New Dictionary(Of String, Integer)
    Private mImageCache As New Dictionary(Of Integer, Image)
    Private mFilter As String = ""

    Public Sub Populate(ByVal pList As List(Of PlayerObj), ByVal gList As List(Of PlayerDGVObj))
        mPlayers.Clear()
        DataGridView1.Rows.Clear()
        For Each p As PlayerObj In pList
            mPlayers(p.MACAddress) = p
            AddRow(DataGridView1.Rows.Count, PlayerDGVObj.CreateGroupedPlayer("", PlayerTreeViewImageIndexes.DisconnectedRed, p.PlayerName, p.MACAddress, p.IPAddress))
        Next
        For Each g As PlayerDGVObj In gList
            AddRow(DataGridView1.Rows.Count, g)
        Next
    End Sub

    Public Sub SelectItem(ByVal mac As String)
        For Each r As DataGridViewRow In DataGridView1.Rows
            If Not RowObj(r).IsGroup AndAlso RowObj(r).MAC = mac Then
                SelectRow(r)
                Exit For
            End If
        Next
    End Sub

    Public Sub SelectItemByIndex(ByVal index As Integer)
        If index >= 0 AndAlso index < DataGridView1.Rows.Count Then SelectRow(DataGridView1.Rows(index))
    End Sub

    ''' <summary>
    ''' The players of the selected player rows, in table order, each once.
    ''' </summary>
    Public Function GetSelectedPlayers() As List(Of PlayerObj)
        Dim lst As New List(Of PlayerObj)
        For Each r As DataGridViewRow In DataGridView1.Rows
            Dim o As PlayerDGVObj = RowObj(r)
            If r.Selected AndAlso Not o.IsGroup AndAlso mPlayers.ContainsKey(o.MAC) AndAlso Not lst.Contains(mPlayers(o.MAC)) Then
                lst.Add(mPlayers(o.MAC))
            End If
        Next
        Return lst
    End Function

    Public Sub UpdatePlayer(ByVal p As PlayerObj)
        If mPlayers.ContainsKey(p.MACAddress) Then mPlayers(p.MACAddress) = p
        For Each r As DataGridViewRow In DataGridView1.Rows
            If Not RowObj(r).IsGroup AndAlso RowObj(r).MAC = p.MACAddress Then
                RowObj(r).PlayerName = p.PlayerName
                RowObj(r).IP = p.IPAddress
            End If
        Next
        DataGridView1.Invalidate()
    End Sub

    Public Sub DeletePlayers(ByVal pList As List(Of PlayerObj))
        Dim macs As New List(Of String)
        For Each p As PlayerObj In pList
            macs.Add(p.MACAddress)
            mPlayers.Remove(p.MACAddress)
        Next
        RemoveRows(Function(o) Not o.IsGroup AndAlso macs.Contains(o.MAC))
    End Sub

    Public Function GetNodeImage(ByVal mac As String) As Integer
        If mNodeImages.ContainsKey(mac) Then Return mNodeImages(mac)
        Return PlayerTreeViewImageIndexes.DisconnectedRed
    End Function

    Public Sub SetNodeImage(ByVal mac As String, ByVal imgIndex As Integer)
        If mNodeImages.ContainsKey(mac) AndAlso mNodeImages(mac) = imgIndex Then Return
        mNodeImages(mac) = imgIndex
        DataGridView1.Invalidate()
    End Sub

    ''' <summary>
    ''' Shows the columns of a PlayerObj name format (Main's View menu): 1 name, 2 IP, 3 MAC,
    ''' 4 MAC and name, 5 all three, any other (0 and 6) name and IP.
    ''' </summary>
    Public Sub ShowColumnsByPlayerObjFormat(ByVal mode As Integer)
        colName.Visible = (mode <> 2 AndAlso mode <> 3)
        colIP.Visible = (mode <> 1 AndAlso mode <> 3 AndAlso mode <> 4)
        colMAC.Visible = (mode >= 3 AndAlso mode <= 5)
        DataGridView1.Invalidate()
    End Sub

    Public Function GetGroupNameList() As List(Of String)
        Dim lst As New List(Of String)
        For Each r As DataGridViewRow In DataGridView1.Rows
            If RowObj(r).IsGroup Then lst.Add(RowObj(r).GroupName)
        Next
        Return lst
    End Function

    Public Sub AddGroup(ByVal name As String, ByVal pList As List(Of PlayerObj))
        AddRow(DataGridView1.Rows.Count, PlayerDGVObj.CreateGroup(name, ""))
        If Not IsNothing(pList) Then AddPlayersToGroup(name, pList)
    End Sub

    ''' <summary>
    ''' Adds the players missing from the group after its last member.
    ''' </summary>
    Public Sub AddPlayersToGroup(ByVal name As String, ByVal pList As List(Of PlayerObj))
        Dim last As Integer = -1
        Dim members As New List(Of String)
        For Each r As DataGridViewRow In DataGridView1.Rows
            If RowObj(r).GroupName = name Then
                last = r.Index
                members.Add(RowObj(r).MAC)
            End If
        Next
        If last < 0 Then Return
        For Each p As PlayerObj In pList
            If Not members.Contains(p.MACAddress) Then
                last += 1
                AddRow(last, PlayerDGVObj.CreateGroupedPlayer(name, PlayerTreeViewImageIndexes.DisconnectedRed, p.PlayerName, p.MACAddress, p.IPAddress))
            End If
        Next
    End Sub

    Public Sub RemovePlayersFromAllGroups(ByVal macs As List(Of String))
        RemoveRows(Function(o) Not o.IsGroup AndAlso o.GroupName.Length <> 0 AndAlso macs.Contains(o.MAC))
    End Sub

    Public Sub RemovePlayersFromGroup(ByVal group As String, ByVal macs As List(Of String))
        RemoveRows(Function(o) Not o.IsGroup AndAlso o.GroupName = group AndAlso macs.Contains(o.MAC))
    End Sub

    Public Sub RemoveGroup(ByVal group As String)
        RemoveRows(Function(o) o.GroupName = group)
    End Sub

    Public Sub RenameGroup(ByVal oldName As String, ByVal newName As String)
        For Each r As DataGridViewRow In DataGridView1.Rows
            If RowObj(r).GroupName = oldName Then RowObj(r).GroupName = newName
        Next
        DataGridView1.Invalidate()
    End Sub

    ''' <summary>
    ''' Hides the player rows whose name, IP or MAC does not contain the text (any case). Group
    ''' rows stay visible.
    ''' </summary>
    Public Sub ApplyFilter(ByVal text As String)
        mFilter = text.ToLower()
        For Each r As DataGridViewRow In DataGridView1.Rows
            r.Visible = PassesFilter(RowObj(r))
        Next
    End Sub

    Private Function PassesFilter(ByVal o As PlayerDGVObj) As Boolean
        Return o.IsGroup OrElse (o.PlayerName & " " & o.IP & " " & o.MAC).ToLower().Contains(mFilter)
    End Function

    Private Function RowObj(ByVal r As DataGridViewRow) As PlayerDGVObj
        Return CType(r.Tag, PlayerDGVObj)
    End Function

    Private Sub AddRow(ByVal index As Integer, ByVal o As PlayerDGVObj)
        If Not GroupMode AndAlso o.GroupName.Length <> 0 Then Return
        ' The row is complete before it is inserted: inserting can move the selection, and the
        ' SelectionChanged handlers read the rows' tags.
        Dim r As New DataGridViewRow
        r.CreateCells(DataGridView1)
        r.Tag = o
        If o.IsGroup Then
            r.DefaultCellStyle.Font = New Font(DataGridView1.Font, FontStyle.Bold)
            r.DefaultCellStyle.BackColor = SystemColors.Control
        ElseIf o.GroupName.Length <> 0 Then
            r.DefaultCellStyle.Padding = New Padding(16, 0, 0, 0)
        End If
        r.Visible = PassesFilter(o)
        DataGridView1.Rows.Insert(index, r)
    End Sub

    Private Sub RemoveRows(ByVal match As Func(Of PlayerDGVObj, Boolean))
        For i As Integer = DataGridView1.Rows.Count - 1 To 0 Step -1
            If match(RowObj(DataGridView1.Rows(i))) Then DataGridView1.Rows.RemoveAt(i)
        Next
    End Sub

    Private Sub SelectRow(ByVal r As DataGridViewRow)
        If Not r.Visible Then Return
        DataGridView1.ClearSelection()
        DataGridView1.CurrentCell = r.Cells(colImage.Index)
        r.Selected = True
    End Sub

    ''' <summary>
    ''' The status images are those of the ImageList of the UCPlayerMain holding this table.
    ''' </summary>
    Private Function StatusImage(ByVal index As Integer) As Image
        If Not mImageCache.ContainsKey(index) Then
            Dim c As Control = Parent
            Do Until c Is Nothing OrElse TypeOf c Is UCPlayerMain
                c = c.Parent
            Loop
            If c Is Nothing OrElse index < 0 OrElse index >= CType(c, UCPlayerMain).ImageList1.Images.Count Then Return Nothing
            mImageCache(index) = CType(c, UCPlayerMain).ImageList1.Images(index)
        End If
        Return mImageCache(index)
    End Function

    Private Sub DataGridView1_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles DataGridView1.CellFormatting
        Dim o As PlayerDGVObj = RowObj(DataGridView1.Rows(e.RowIndex))
        If o.IsGroup Then
            ' The group's name goes in the first shown text column.
            Dim first As DataGridViewColumn = If(colName.Visible, colName, If(colIP.Visible, colIP, colMAC))
            If e.ColumnIndex = colImage.Index Then
                e.Value = Nothing
            Else
                e.Value = If(e.ColumnIndex = first.Index, o.GroupName, "")
            End If
        ElseIf e.ColumnIndex = colImage.Index Then
            e.Value = StatusImage(If(mNodeImages.ContainsKey(o.MAC), mNodeImages(o.MAC), o.ImageIndex))
        ElseIf e.ColumnIndex = colName.Index Then
            e.Value = If(o.PlayerName.Length = 0, "<unnamed>", o.PlayerName)
        ElseIf e.ColumnIndex = colIP.Index Then
            e.Value = o.IP
        Else
            e.Value = o.MAC
        End If
        e.FormattingApplied = True
    End Sub

    Private Sub DataGridView1_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DataGridView1.SelectionChanged
        RaiseEvent SelectionChanged(Me)
    End Sub

    ' A right click selects the row under the mouse unless it is already part of the selection.
    Private Sub DataGridView1_CellMouseDown(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseDown
        If e.Button = MouseButtons.Right AndAlso e.RowIndex >= 0 AndAlso Not DataGridView1.Rows(e.RowIndex).Selected Then
            SelectRow(DataGridView1.Rows(e.RowIndex))
        End If
    End Sub

    Private Sub DataGridView1_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick
        If e.RowIndex < 0 Then Return
        Dim o As PlayerDGVObj = RowObj(DataGridView1.Rows(e.RowIndex))
        If o.IsGroup Then
            RaiseEvent EditGroupRequest(Me, o.GroupName)
        ElseIf mPlayers.ContainsKey(o.MAC) Then
            RaiseEvent EditPlayer(Me, mPlayers(o.MAC))
        End If
    End Sub

    ''' <summary>
    ''' The group the current row belongs to, or "" on a player row outside the groups.
    ''' </summary>
    Private Function CurrentGroup() As String
        If IsNothing(DataGridView1.CurrentRow) Then Return ""
        Return RowObj(DataGridView1.CurrentRow).GroupName
    End Function

    Private Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        Dim count As Integer = GetSelectedPlayers().Count
        Dim onGroup As Boolean = Not IsNothing(DataGridView1.CurrentRow) AndAlso RowObj(DataGridView1.CurrentRow).IsGroup
        EditPlayerToolStripMenuItem.Enabled = (count = 1)
        DeletePlayerToolStripMenuItem.Enabled = (count = 1 OrElse (count > 1 AndAlso Not SinglePlayerDelete))
        AddToGroupToolStripMenuItem.Enabled = GroupMode AndAlso count <> 0
        RemoveFromGroupToolStripMenuItem.Enabled = Not onGroup AndAlso CurrentGroup().Length <> 0
        EditGroupToolStripMenuItem.Enabled = onGroup
        DeleteGroupToolStripMenuItem.Enabled = onGroup
    End Sub

    Private Sub EditPlayerToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EditPlayerToolStripMenuItem.Click
        RaiseEvent EditPlayer(Me, GetSelectedPlayers()(0))
    End Sub

    Private Sub DeletePlayerToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeletePlayerToolStripMenuItem.Click
        RaiseEvent DeletePlayerRequested(Me, GetSelectedPlayers())
    End Sub

    Private Sub AddToGroupToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddToGroupToolStripMenuItem.Click
        RaiseEvent AddPlayerToGroupRequested(Me, GetSelectedPlayers())
    End Sub

    ' Only the selected players of the current row's group are removed from it.
    Private Sub RemoveFromGroupToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RemoveFromGroupToolStripMenuItem.Click
        Dim group As String = CurrentGroup()
        Dim lst As New List(Of PlayerObj)
        For Each r As DataGridViewRow In DataGridView1.SelectedRows
            Dim o As PlayerDGVObj = RowObj(r)
            If Not o.IsGroup AndAlso o.GroupName = group AndAlso mPlayers.ContainsKey(o.MAC) Then lst.Add(mPlayers(o.MAC))
        Next
        RaiseEvent RemovePlayerFromGroupRequest(Me, group, lst)
    End Sub

    Private Sub EditGroupToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EditGroupToolStripMenuItem.Click
        RaiseEvent EditGroupRequest(Me, CurrentGroup())
    End Sub

    Private Sub DeleteGroupToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeleteGroupToolStripMenuItem.Click
        RaiseEvent DeleteGroupRequest(Me, CurrentGroup())
    End Sub

End Class

''' <summary>
''' Status images of the player table, as indexes into UCPlayerMain's ImageList1 (its legend:
''' 13 video playing, 18 no video, 11 no communication).
''' </summary>
Public Enum PlayerTreeViewImageIndexes
    DisconnectedRed = 11
    BlueMessageScreen = 13
    VideoOff = 18
End Enum
