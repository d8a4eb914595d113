''' <summary>
''' Edits one GPIOTransition in a modal form. RunDialog fills the lists and spinners from the object
''' and shows the form. Only when OK_Button has set the result to OK are the controls copied back
''' into that same object.
''' </summary>
Public Class DialogButtonTransition

    ''' <summary>
    ''' Shows the transition's settings and writes them back into the same object on OK. Motion
    ''' entries are listed in the order of the GPIOTransition.MOTION_* values.
    ''' </summary>
    Public Shared Function RunDialog(ByVal transition As GPIOTransition) As DialogResult
        Dim dlg As New DialogButtonTransition
        dlg.cboxType.Items.AddRange(New Object() {GPIOTransition.TRANSITION_TYPE_NONE, GPIOTransition.TRANSITION_TYPE_FADE, GPIOTransition.TRANSITION_TYPE_SLIDE})
        Dim motions As Object() = {"left to right", "right to left", "top to bottom", "bottom to top"}
        dlg.cboxInMotion.Items.AddRange(motions)
        dlg.cboxOutMotion.Items.AddRange(motions)

        dlg.cboxType.SelectedItem = transition.TransitionType
        ' Clamped because setting NumericUpDown.Value outside Minimum..Maximum throws. For
        ' example, with a maximum of 100 a stored 250 shows as 100, and 100 is what OK writes
        ' back.
        dlg.nudDuration.Value = Math.Max(dlg.nudDuration.Minimum, Math.Min(dlg.nudDuration.Maximum, transition.Duration))
        ' InMotion and OutMotion are used directly as list indexes, so they must be -1 (no
        ' selection) or 0 to 3; any other value throws.
        dlg.cboxInMotion.SelectedIndex = transition.InMotion
        dlg.cboxOutMotion.SelectedIndex = transition.OutMotion
        dlg.nudPause.Value = Math.Max(dlg.nudPause.Minimum, Math.Min(dlg.nudPause.Maximum, transition.PauseTime))
        dlg.tbImage.Text = transition.Image

        Dim result As DialogResult = dlg.ShowDialog()
        If result = DialogResult.OK Then
            transition.TransitionType = CStr(dlg.cboxType.SelectedItem)
            transition.Duration = CInt(dlg.nudDuration.Value)
            transition.InMotion = dlg.cboxInMotion.SelectedIndex
            transition.OutMotion = dlg.cboxOutMotion.SelectedIndex
            transition.PauseTime = CInt(dlg.nudPause.Value)
            transition.Image = dlg.tbImage.Text
        End If
        Return result
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
