Public Class DialogSelectPlaylist

    Public ReadOnly Property SelectedPlaylist() As String
        Get
            Return CStr(lbPlaylists.SelectedItem)
        End Get
    End Property

    ''' <summary>
    ''' The default instance is reused, so the list is read again each time it is shown.
    ''' </summary>
    Private Sub DialogSelectPlaylist_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then Return
        lbPlaylists.Items.Clear()
        For Each dr As DataRow In Main.DataManager.DataTablePlaylistInfo.Table.Rows
            lbPlaylists.Items.Add(CStr(dr(0)))
        Next
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click, lbPlaylists.DoubleClick
        If lbPlaylists.SelectedItem IsNot Nothing Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub
End Class
