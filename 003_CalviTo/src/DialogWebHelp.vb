''' <summary>
''' Shows a help page (HelpManager.ShowHelp); a page that cannot be shown is named in its place.
''' </summary>
Public Class DialogWebHelp

    Public Shared Sub RunDialog(ByVal helpFile As String)
        Using dlg As New DialogWebHelp
            Try
                If Not System.IO.File.Exists(helpFile) Then Throw New System.IO.FileNotFoundException("Help page not found: " & helpFile)
                dlg.WebBrowser1.Url = New Uri(System.IO.Path.GetFullPath(helpFile))
            Catch ex As Exception
                dlg.WebBrowser1.Visible = False
                dlg.lblMessage.Text = "The help page cannot be shown." & vbNewLine & ex.Message
                dlg.lblMessage.Visible = True
            End Try
            dlg.ShowDialog()
        End Using
    End Sub

End Class
