''' <summary>
''' Names and describes a group, new (newGroup True) or edited. It refuses an empty name and a name
''' another group already has; the name it opened with may stay. name and description are written
''' only when the dialog returns OK.
''' </summary>
Public Class DialogNewGroup

    Private mNames As List(Of String)
    Private mOriginalName As String

    Public Shared Function RunDialog(ByVal names As List(Of String), ByRef name As String, ByRef description As String, ByVal newGroup As Boolean) As DialogResult
        Using dlg As New DialogNewGroup
            dlg.Text = If(newGroup, "New Group", "Edit Group")
            dlg.mNames = names
            dlg.mOriginalName = name
            dlg.tbName.Text = name
            dlg.tbDescription.Text = description
            Dim result As DialogResult = dlg.ShowDialog()
            If result = DialogResult.OK Then
                name = dlg.tbName.Text.Trim()
                description = dlg.tbDescription.Text
            End If
            Return result
        End Using
    End Function

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim newName As String = tbName.Text.Trim()
        If newName.Length = 0 Then
            JWMsgBox.ShowMsgBox(Me, "Please enter a group name")
        ElseIf newName <> mOriginalName AndAlso mNames.Contains(newName, StringComparer.OrdinalIgnoreCase) Then
            JWMsgBox.ShowMsgBox(Me, "A group with this name already exists: " & newName)
        Else
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

End Class
