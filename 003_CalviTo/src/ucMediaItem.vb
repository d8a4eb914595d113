' A user control showing one media entry as three labels and a picture, coloured to show whether
' it is selected and able to start a drag. Mouse-down on the control or on any of its child
' controls runs one handler. That handler finds the owning ucMediaList in the parent's Tag,
' updates the list's selection and starts a blocking drag. The drag carries either clones of the
' list's selected items or this item alone. GiveFeedback counts feedback events during the drag,
' and once the drag returns the handler uses that count to settle the final selection.
Partial Public Class ucMediaItem
    Private NotSelectedColor As Color = Color.Bisque
    Private SelectedColor As Color = Color.CadetBlue
    Private EventCount As Integer = 0
    Private DragStartCount As Integer = 0
    Private bSelected As Boolean
    Private mFileSize As Long
    Private DragStarted As Integer = 5

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Me.BackColor = NotSelectedColor
        ' Sending the children's MouseDown here means a click on the picture or a label selects
        ' and drags just like a click on the control's background.
        AddHandler PictureBox1.MouseDown, AddressOf Me.ucMediaItem_MouseDown
        AddHandler lblFileName.MouseDown, AddressOf Me.ucMediaItem_MouseDown
        AddHandler lblSize.MouseDown, AddressOf Me.ucMediaItem_MouseDown

    End Sub

    Public Property Selected() As Boolean
        Get
            Selected = bSelected
        End Get
        Set(ByVal value As Boolean)
            bSelected = value
            If bSelected Then
                Me.BackColor = SelectedColor
            Else
                Me.BackColor = NotSelectedColor
            End If
        End Set
    End Property

    ''' <summary>
    ''' The parameter named Tag hides the control's own Tag, so Me.Tag is needed to store it.
    ''' </summary>
    Public Sub SetMediaItemData(ByVal topText As String, ByVal middleText As String, ByVal bottomText As String, ByVal pvi As Bitmap, ByVal Tag As Object)
        lblFileName.Text = topText
        lblSize.Text = middleText
        lblOptional.Text = bottomText
        PictureBox1.Image = pvi
        Me.Tag = Tag
    End Sub

    ''' <summary>
    ''' The copy gets the same Bitmap object and Tag, and it starts unselected, so its colour
    ''' matches its default bSelected of False.
    ''' </summary>
    Public Function Clone() As ucMediaItem
        Dim cmi As New ucMediaItem
        cmi.lblFileName.Text = Me.lblFileName.Text
        cmi.lblSize.Text = Me.lblSize.Text
        cmi.lblOptional.Text = Me.lblOptional.Text
        cmi.mFileSize = Me.mFileSize
        cmi.PictureBox1.Image = Me.PictureBox1.Image
        cmi.Tag = Me.Tag
        cmi.BackColor = NotSelectedColor
        Clone = cmi
    End Function

    Private Sub ucMediaItem_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' Reset so the count reflects only the drag started by this click.
        DragStartCount = 0
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Return
        End If
        ' The parent must carry its ucMediaList in Tag; without one, nothing is selected or
        ' dragged.
        If Me.Parent.Tag Is Nothing Then Exit Sub
        Dim ml As ucMediaList = Me.Parent.Tag
        Dim ddObj As New ucMediaList.DragDropData
        ddObj.sourceFLP = Me.Parent
        ' An already-selected item leaves the selection alone, so an existing multi-selection
        ' survives into the drag.
        If Not Selected Then
            If My.Computer.Keyboard.ShiftKeyDown Then
                ml.ShiftDownSelect(Me)
            ElseIf My.Computer.Keyboard.CtrlKeyDown Then
                ml.ControlKeySelect(Me)
            Else
                ml.SelectOne(Me)
            End If
            Refresh()
        End If

        If ml.CopyOnly Then
            'make new items and put those in the drag drop object instead
            Clone()
            ddObj.items = ml.ClonedSelectedItems

            ' DoDragDrop blocks until the drop finishes or is cancelled, so the code below runs
            ' after the drag.
            DoDragDrop(ddObj, DragDropEffects.All)

        Else
            ddObj.items = New List(Of ucMediaItem)
            ddObj.items.Add(Me)
            DoDragDrop(ddObj, DragDropEffects.All)
        End If
        ' Selection is applied again after the drag. If five feedback events were counted,
        ' ControlKeySelect runs; if fewer arrived, as with a click that barely moves, SelectOne
        ' leaves only this item selected.
        If My.Computer.Keyboard.ShiftKeyDown Then
            ml.ShiftDownSelect(Me)
        ElseIf My.Computer.Keyboard.CtrlKeyDown Then
            ml.ControlKeySelect(Me)
        ElseIf DragStartCount = DragStarted Then
            'dragging of more than 1 item from the playlist has been performed
            ml.ControlKeySelect(Me)
        Else
            ml.SelectOne(Me)
        End If

    End Sub

    Private Sub ucMediaItem_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragOver


    End Sub

    Private Sub ucMediaItem_GiveFeedback(ByVal sender As Object, ByVal e As System.Windows.Forms.GiveFeedbackEventArgs) Handles Me.GiveFeedback
        ' The count stops at DragStarted (5), so the equality test after the drag holds however
        ' long the drag lasts.
        If DragStartCount < DragStarted Then
            DragStartCount += 1
        End If
    End Sub

    Private Sub ucMediaItem_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter

    End Sub

    Public Function IsSameMedia(ByVal obj As Object) As Boolean
        ' A non-ucMediaItem argument makes CType throw. Nothing passes the cast but fails on the
        ' next line. Items match when their file-name label texts are equal.
        Dim mi As ucMediaItem = CType(obj, ucMediaItem)
        If mi.lblFileName.Text = Me.lblFileName.Text Then
            IsSameMedia = True
        Else
            IsSameMedia = False
        End If

    End Function

End Class
