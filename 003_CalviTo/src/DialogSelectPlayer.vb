''' <summary>
''' Chooses several players. On OK they become the selection of the player table, which the
''' player screen acts on once Main refreshes its view.
''' </summary>
Public Class DialogSelectPlayer
    Private mMacAddress As String = ""

    Public Sub PresetSelectedPlayer(ByVal macAddress As String)
        mMacAddress = macAddress
    End Sub

    Private Sub DialogSelectPlayer_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then Return
        clbPlayers.Items.Clear()
        For Each p As PlayerObj In PlayerDataObj.Instance.GetPlayerObjList
            p.ToStringFormat = PlayerObj.FORMAT_NAME_MAC_IP
            clbPlayers.Items.Add(p, p.MACAddress = mMacAddress)
        Next
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim macs As New List(Of String)
        For Each p As PlayerObj In clbPlayers.CheckedItems
            macs.Add(p.MACAddress)
        Next
        ' Every row of the player table carries its PlayerDGVObj in the Tag.
        Dim table As UCPlayerTable = CType(Main.Controls.Find("UcPlayerTable1", True)(0), UCPlayerTable)
        table.DataGridView1.ClearSelection()
        For Each r As DataGridViewRow In table.DataGridView1.Rows
            Dim o As PlayerDGVObj = CType(r.Tag, PlayerDGVObj)
            r.Selected = r.Visible AndAlso Not o.IsGroup AndAlso macs.Contains(o.MAC)
        Next
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
