''' <summary>
''' Picks the group to add players to; a name typed that is not in the list asks for a new group.
''' name is written only when the dialog returns OK.
''' </summary>
Public Class DialogGroupPick

    Public Shared Function RunDialog(ByVal names As List(Of String), ByRef name As String) As DialogResult
        Using dlg As New DialogGroupPick
            dlg.cbGroup.Items.AddRange(names.ToArray())
            dlg.cbGroup.Text = name
            Dim result As DialogResult = dlg.ShowDialog()
            If result = DialogResult.OK Then name = dlg.cbGroup.Text.Trim()
            Return result
        End Using
    End Function

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If cbGroup.Text.Trim().Length = 0 Then
            JWMsgBox.ShowMsgBox(Me, "Please enter a group name")
        Else
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

End Class
