''' <summary>
''' Shows a help page (HelpManager.ShowHelp), under Mono in the desktop's browser; a page that cannot
''' be shown is named in its place.
''' </summary>
Public Class DialogWebHelp

    Public Shared Sub RunDialog(ByVal helpFile As String)
        Using dlg As New DialogWebHelp
            Try
                ' A page may end in an anchor (index.html#section): the file is the part before it.
                Dim anchor As String = If(helpFile.Contains("#"), helpFile.Substring(helpFile.IndexOf("#"c)), "")
                Dim pageFile As String = helpFile.Substring(0, helpFile.Length - anchor.Length)
                If Not System.IO.File.Exists(pageFile) Then Throw New System.IO.FileNotFoundException("Help page not found: " & pageFile)
                Dim page As String = System.IO.Path.GetFullPath(pageFile)
                ' Mono's WebBrowser has no browser engine and shows nothing: the desktop's browser opens the page.
                If Type.GetType("Mono.Runtime") IsNot Nothing Then
                    OpenInBrowser(page)
                    Return
                End If
                dlg.WebBrowser1.Url = New Uri(New Uri(page), anchor)
            Catch ex As Exception
                dlg.WebBrowser1.Visible = False
                dlg.lblMessage.Text = "The help page cannot be shown." & vbNewLine & ex.Message
                dlg.lblMessage.Visible = True
            End Try
            dlg.ShowDialog()
        End Using
    End Sub

    ''' <summary>Opens the page (a file, so without its anchor) with xdg-open, which ends at once with an error code when it finds no browser.</summary>
    Private Shared Sub OpenInBrowser(ByVal page As String)
        Dim p As Process
        Try
            p = Process.Start("xdg-open", """" & page & """")
        Catch ex As System.ComponentModel.Win32Exception
            Throw New InvalidOperationException("No program opens it in a browser here (xdg-open: " & ex.Message & ").", ex)
        End Try
        If p.WaitForExit(3000) AndAlso p.ExitCode <> 0 Then
            Throw New InvalidOperationException("No browser opened it (xdg-open ended with code " & p.ExitCode & ").")
        End If
    End Sub

End Class
