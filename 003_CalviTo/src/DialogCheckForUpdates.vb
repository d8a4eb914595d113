''' <summary>
''' Runs the update check each time it is shown, at the address Main's start-up check uses, and
''' shows the answer.
''' </summary>
Public Class DialogCheckForUpdates

    Private WithEvents mUC As CLAppUpdate.UpdateChecker

    Private Sub DialogCheckForUpdates_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        lblResult.Text = "Checking for updates..."
        mUC = New CLAppUpdate.UpdateChecker
        mUC.StartCheckUpdate(Main.UpdateCheckURL())
    End Sub

    ' Raised on a background thread; the label is set on the UI thread.
    Private Sub mUC_UpdateCompleted(ByVal r As CLAppUpdate.UpdateChecker.UpdateResult) Handles mUC.UpdateCompleted
        Dim answer As String
        If r.gotError Then
            answer = "Unable to check for updates."
        ElseIf r.updateObj.update_available Then
            answer = "An update is available."
        Else
            answer = "No update is available."
        End If
        Me.BeginInvoke(New Action(Sub() lblResult.Text = answer))
    End Sub

End Class
