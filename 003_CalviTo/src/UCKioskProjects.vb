Public Class UCKioskProjects
    Private Sub btnNewProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewProject.Click
        ' Only New Project is handled here; grid and clear buttons are not.
        LayoutDesignerManager.Instance.NewProject()
    End Sub
End Class
