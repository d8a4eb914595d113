''' <summary>
''' Edits the paths of the MPlayer and FFmpeg programs. Both boxes are filled from Main each time
''' the dialog appears, and either path can be picked with a file browser. On OK, both texts are
''' passed to Main's setters as they stand.
''' </summary>
Public Class DialogSetup

    ''' <summary>
    ''' The default instance is reused, so the current paths are read each time it is shown.
    ''' </summary>
    Private Sub DialogSetup_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then Return
        tbMPlayer.Text = Main.MPlayerPath()
        tbFFmpeg.Text = Main.FFmpegPath()
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMPlayer.Click, btnFFmpeg.Click
        ' One handler serves both Browse buttons: the sender decides which box is read and filled,
        ' and the browser starts at that box's current path.
        Dim tb As TextBox = If(sender Is btnMPlayer, tbMPlayer, tbFFmpeg)
        Dim fdlg As New OpenFileDialog
        fdlg.FileName = tb.Text
        fdlg.Filter = "Programs|*.exe|All files|*.*"
        If fdlg.ShowDialog(Me) = DialogResult.OK Then tb.Text = fdlg.FileName
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Main.SetMPlayerPath(tbMPlayer.Text)
        Main.SetFFmpegPath(tbFFmpeg.Text)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
