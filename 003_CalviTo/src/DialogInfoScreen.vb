''' <summary>
''' Shows the name, ID and IP of the player whose MAC address PresetSelectedPlayer stored, read
''' again each time the form becomes visible. When that address finds no player, a no-player line is
''' shown instead.
''' </summary>
Public Class DialogInfoScreen
    Private mMacAddress As String = ""

    Public Sub PresetSelectedPlayer(ByVal macAddress As String)
        mMacAddress = macAddress
    End Sub

    Private Sub DialogInfoScreen_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then Return
        Dim p As PlayerObj = PlayerDataObj.Instance.GetPlayerObj(mMacAddress)
        If p Is Nothing Then
            tbInfo.Text = "No player selected."
        Else
            tbInfo.Text = String.Format("Name: {0}{3}ID: {1}{3}IP: {2}", p.PlayerName, p.MACAddress, p.IPAddress, vbCrLf)
        End If
    End Sub
End Class
