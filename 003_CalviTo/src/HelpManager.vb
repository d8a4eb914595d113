''' <summary>
''' Opens the bundled help pages in DialogWebHelp. The path is built under HelpFiles/site next to
''' the executable, and index.html is used when the start file is empty.
''' </summary>
Public Class HelpManager

    Public Shared Sub ShowHelp(ByVal StartFile As String)
        Dim helpPath As String = System.IO.Path.Combine(Application.StartupPath, "HelpFiles", "site")

        Dim helpStart As String = ""
        If StartFile = String.Empty Then
            helpStart = System.IO.Path.Combine(helpPath, "index.html")
        Else
            helpStart = System.IO.Path.Combine(helpPath, StartFile)
        End If

        DialogWebHelp.RunDialog(helpStart)
    End Sub

    Public Shared Sub ShowHelp()
        ShowHelp("")
    End Sub


End Class
