Public Class ImportOldData
    ' Folder path of the application is different between versions
    ' If anything in the MP80 is not compatible, we can just handle put in the try block
    Public Shared Function TryImport() As Boolean
        Dim old_AppData_folder = System.IO.Path.GetDirectoryName(Application.UserAppDataPath) 'General App Data
        Dim new_app_folder = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(old_AppData_folder), "QS Pro MP80")

        ' No qsMP80.vdb3 in the "QS Pro MP80" folder beside old_AppData_folder means there is
        ' nothing to import.
        If Not System.IO.File.Exists(IO.Path.Combine(new_app_folder, "qsMP80.vdb3")) Then
            Return False
        End If

        ' A copy failure is only shown to the user; True is still returned.
        Try
            Util.CopyDirectory(new_app_folder, old_AppData_folder, False)
        Catch ex As Exception
            JWMsgBox.ShowMsgBox(My.Forms.Main, "Error importing data from previous version!")
        End Try

        Return True
    End Function

End Class
