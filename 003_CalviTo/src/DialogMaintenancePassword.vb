''' <summary>
''' Asks for the maintenance password (Ctrl+Alt+M); Main reads tbPassword after OK.
''' </summary>
Public Class DialogMaintenancePassword

    ' The default instance is reused, so each opening starts with an empty box.
    Private Sub DialogMaintenancePassword_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        tbPassword.Text = ""
    End Sub

End Class
