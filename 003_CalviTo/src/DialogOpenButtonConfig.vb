Public Class DialogOpenButtonConfig

    Public ReadOnly Property SelectedConfiguration() As String
        Get
            Return CStr(lbConfigs.SelectedItem)
        End Get
    End Property

    ''' <summary>
    ''' The default instance is reused, so the saved names are read again each time it is shown.
    ''' </summary>
    Private Sub DialogOpenButtonConfig_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then Return
        lbConfigs.Items.Clear()
        For Each dr As DataRow In Main.DataManager.DataTableButtonConfig.Table.Rows
            lbConfigs.Items.Add(CStr(dr(0)))
        Next
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click, lbConfigs.DoubleClick
        If lbConfigs.SelectedItem IsNot Nothing Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub
End Class
