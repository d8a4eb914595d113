''' <summary>
''' A scrolling column of ucMediaItem tiles. The tiles find this list through their parent panel's
''' Tag. Tiles dragged from a CopyOnly list arrive as clones; tiles dropped on another list move,
''' and tiles dragged onto a CopyOnly list leave their list.
''' </summary>
Public Class ucMediaList
    ''' <summary>
    ''' The tile last clicked through SelectOne or ControlKeySelect, where ShiftDownSelect starts
    ''' its range; it may be Nothing or a tile that has since left this list.
    ''' </summary>
    Private mAnchor As ucMediaItem
    ''' <summary>
    ''' On a CopyOnly list a drag shows Move, and a drop takes the dragged tiles out of their source
    ''' list without adding them here.
    ''' </summary>
    Public CopyOnly As Boolean = False

    ''' <summary>
    ''' The drag payload; the Tag of sourceFLP leads back to the list the drag came from.
    ''' </summary>
    Public Class DragDropData
        Public sourceFLP As FlowLayoutPanel
        Public items As List(Of ucMediaItem)
    End Class

    Public Sub New()
        InitializeComponent()
        ' The drop handler and other lists cast a panel's Tag to ucMediaList, so every panel must
        ' carry its owning list here.
        flp.Tag = Me
    End Sub

    Public ReadOnly Property Items() As List(Of ucMediaItem)
        Get
            Return flp.Controls.Cast(Of ucMediaItem).ToList()
        End Get
    End Property

    Public Function SelectedItems() As List(Of ucMediaItem)
        Return Items.Where(Function(i) i.Selected).ToList()
    End Function

    Public Function ClonedSelectedItems() As List(Of ucMediaItem)
        Return SelectedItems.Select(Function(i) i.Clone()).ToList()
    End Function

    Public Sub AddItem(ByVal item As ucMediaItem, Optional ByVal index As Integer = -1)
        ' Tiles cover the panel, so drags over a tile and drops on it are routed to the same
        ' handlers as the panel itself.
        AddHandler item.DragOver, AddressOf flp_DragOver
        AddHandler item.DragDrop, AddressOf flp_DragDrop
        flp.Controls.Add(item)
        If index >= 0 Then flp.Controls.SetChildIndex(item, index)
    End Sub

    Public Sub RemoveItem(ByVal item As ucMediaItem)
        RemoveHandler item.DragOver, AddressOf flp_DragOver
        RemoveHandler item.DragDrop, AddressOf flp_DragDrop
        flp.Controls.Remove(item)
    End Sub

    Public Sub Clear()
        ' Items builds a new list, so removing tiles from the panel during this loop does not
        ' disturb the loop.
        For Each item As ucMediaItem In Items
            RemoveItem(item)
        Next
    End Sub

    Public Sub SelectOne(ByVal item As ucMediaItem)
        For Each i As ucMediaItem In Items
            i.Selected = (i Is item)
        Next
        mAnchor = item
    End Sub

    Public Sub ControlKeySelect(ByVal item As ucMediaItem)
        item.Selected = Not item.Selected
        mAnchor = item
    End Sub

    ''' <summary>Selects the tiles from the last clicked one to this one.</summary>
    Public Sub ShiftDownSelect(ByVal item As ucMediaItem)
        Dim lst As List(Of ucMediaItem) = Items
        Dim a As Integer = lst.IndexOf(mAnchor)
        ' With the anchor at 2 and a click on 5, tiles 2 to 5 end up selected and all others
        ' cleared; with no anchor in the list, only the clicked tile is selected.
        If a < 0 Then a = lst.IndexOf(item)
        Dim b As Integer = lst.IndexOf(item)
        For i As Integer = 0 To lst.Count - 1
            lst(i).Selected = (i >= Math.Min(a, b) AndAlso i <= Math.Max(a, b))
        Next
    End Sub

    Private Sub flp_DragOver(ByVal sender As Object, ByVal e As DragEventArgs) Handles flp.DragOver
        If e.Data.GetDataPresent(GetType(DragDropData)) Then
            e.Effect = If(CopyOnly, DragDropEffects.Move, DragDropEffects.Copy)
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub flp_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles flp.DragDrop
        Dim dd As DragDropData = e.Data.GetData(GetType(DragDropData))
        Dim source As ucMediaList = dd.sourceFLP.Tag
        ' A drop from a CopyOnly list onto itself does nothing; otherwise only tiles still inside
        ' the source panel are removed.
        If CopyOnly Then
            If source IsNot Me Then
                For Each item As ucMediaItem In dd.items
                    If item.Parent Is source.flp Then source.RemoveItem(item)
                Next
            End If
            Return
        End If
        ' The drop point comes in screen coordinates; the tile under it gives the insert index,
        ' and empty space means the end.
        Dim target As Control = flp.GetChildAtPoint(flp.PointToClient(New Point(e.X, e.Y)))
        Dim index As Integer = If(target Is Nothing, flp.Controls.Count, flp.Controls.GetChildIndex(target))
        For Each item As ucMediaItem In dd.items
            ' A tile moved within this list from index 1 to a target at 4 leaves a gap, so the
            ' index falls to 3 before the tile is inserted there.
            If item.Parent Is flp AndAlso flp.Controls.GetChildIndex(item) < index Then index -= 1
            If item.Parent IsNot Nothing Then CType(item.Parent.Tag, ucMediaList).RemoveItem(item)
            ' Min keeps the index valid after removals have shortened the panel; each next tile
            ' then goes right after the previous one.
            AddItem(item, Math.Min(index, flp.Controls.Count))
            index += 1
        Next
    End Sub
End Class
