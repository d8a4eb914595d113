''' <summary>
''' Asks for the name under which a button configuration is saved. The names already in the
''' button-config table are listed, and picking one copies it into the name box so that it can be
''' overwritten. ConfigurationName returns the trimmed text. OK_Button_Click closes with OK only
''' when that text is not empty.
''' </summary>
Public Class DialogSaveButtonConfig

    Public Property ConfigurationName() As String
        Get
            ' Trimmed, so a name made only of spaces counts as empty in OK_Button_Click.
            Return tbName.Text.Trim()
        End Get
        Set(ByVal value As String)
            tbName.Text = value
        End Set
    End Property

    ''' <summary>
    ''' The saved names are listed so that one can be picked to overwrite.
    ''' </summary>
    Private Sub DialogSaveButtonConfig_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' Hiding the dialog also raises VisibleChanged; the list is rebuilt only when the dialog
        ' appears.
        If Not Me.Visible Then Return
        lbConfigs.Items.Clear()
        For Each dr As DataRow In Main.DataManager.DataTableButtonConfig.Table.Rows
            lbConfigs.Items.Add(CStr(dr(0)))
        Next
    End Sub

    Private Sub lbConfigs_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbConfigs.SelectedIndexChanged
        If lbConfigs.SelectedItem IsNot Nothing Then tbName.Text = CStr(lbConfigs.SelectedItem)
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If ConfigurationName.Length = 0 Then
            JWMsgBox.ShowMsgBox(Me, "Please enter a name.")
            Return
        End If
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
