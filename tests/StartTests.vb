Imports System.Windows.Forms

''' <summary>Job 1: the program starts, creates or loads its database, and closes.</summary>
<Collection("Program")>
Public Class StartTests
    <Fact>
    Public Sub FirstStartCreatesTheDatabase_SecondLoadsIt_CloseSavesTheWindow()
        Program.Close()
        Dim db = Program.DatabaseFile
        If File.Exists(db) Then File.Delete(db)

        Dim main = Program.Start()
        Assert.True(File.Exists(db))
        Assert.True(Program.Ui(Function() main.Visible))
        Program.Ui(Sub()
                       Dim t = main.DataManager.DataTableWebsiteInfo
                       Dim r = t.Table.NewRow()
                       r(0) = "start-test site" : r(1) = "" : r(2) = "http://127.0.0.1/"
                       t.Table.Rows.Add(r)
                       Dim err = ""
                       Assert.True(t.ApplyChangesToDB(err), err)
                       main.Size = New Drawing.Size(801, 601)
                   End Sub)
        Program.Close()
        CalviTo.My.MySettings.Default.Reload()
        Assert.Equal(New Drawing.Size(801, 601), CalviTo.My.MySettings.Default.MySize)

        main = Program.Start()
        Assert.NotNull(Program.Ui(Function() main.DataManager.DataTableWebsiteInfo.Table.Rows.Find("start-test site")))
    End Sub
End Class
