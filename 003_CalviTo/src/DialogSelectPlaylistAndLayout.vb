''' <summary>
''' Lets the user pick a playlist, an optional layout and a timeout. The shared RunDialog fills both
''' lists from the playlist and template tables. It writes the choice back through its ByRef
''' arguments only when the result is OK. OK_Button_Click keeps the dialog open until a playlist is
''' selected.
''' </summary>
Public Class DialogSelectPlaylistAndLayout

    ''' <summary>
    ''' Opens with the given playlist, layout and timeout (seconds) selected and returns the new
    ''' choice on OK. The empty layout entry means no layout.
    ''' </summary>
    Public Shared Function RunDialog(ByRef playlist As String, ByRef layout As String, ByRef timeout As Integer) As DialogResult
        Dim dlg As New DialogSelectPlaylistAndLayout
        For Each dr As DataRow In Main.DataManager.DataTablePlaylistInfo.Table.Rows
            dlg.cboxPlaylist.Items.Add(CStr(dr(0)))
        Next
        ' A blank first entry stands for no layout, so an empty layout argument selects it.
        dlg.cboxLayout.Items.Add("")
        For Each dr As DataRow In Main.DataManager.DataTableTemplateInfo.Table.Rows
            dlg.cboxLayout.Items.Add(CStr(dr(0)))
        Next
        dlg.cboxPlaylist.SelectedItem = playlist
        dlg.cboxLayout.SelectedItem = layout
        ' Clamped to between 0 and the control's Maximum: with a Maximum of 600, a timeout of 900
        ' is shown as 600.
        dlg.nudTimeout.Value = Math.Max(0, Math.Min(timeout, CInt(dlg.nudTimeout.Maximum)))

        Dim result As DialogResult = dlg.ShowDialog()
        If result = DialogResult.OK Then
            playlist = CStr(dlg.cboxPlaylist.SelectedItem)
            ' When no layout is selected, the result is the empty string, the same as choosing the
            ' blank entry.
            layout = If(CStr(dlg.cboxLayout.SelectedItem), "")
            timeout = CInt(dlg.nudTimeout.Value)
        End If
        Return result
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If cboxPlaylist.SelectedItem Is Nothing Then
            JWMsgBox.ShowMsgBox(Me, "Please select a playlist.")
            Return
        End If
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
