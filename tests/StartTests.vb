Imports System.Windows.Forms

''' <summary>The program starts, creates or loads its database and settings, and closes.</summary>
<Collection("Program")>
Public Class StartTests
    <Fact>
    Public Sub FirstStartCreatesTheDatabase_SecondLoadsIt_CloseSavesTheWindow()
        Program.Close()
        Dim db = Program.DatabaseFile
        If File.Exists(db) Then File.Delete(db)
        ' a first start on an empty settings folder, as on a new machine
        Dim settings = Configuration.ConfigurationManager.OpenExeConfiguration(Configuration.ConfigurationUserLevel.PerUserRoamingAndLocal).FilePath
        If File.Exists(settings) Then File.Delete(settings)
        CalviTo.My.MySettings.Default.Reload()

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
        ' the next start reads what the program saved, and the settings it never assigned keep their defaults
        CalviTo.My.MySettings.Default.Reload()
        Assert.Equal(New Drawing.Size(801, 601), CalviTo.My.MySettings.Default.MySize)
        Assert.Equal("False", CalviTo.My.MySettings.Default.enableInteractivity)

        main = Program.Start()
        Assert.Equal(New Drawing.Size(801, 601), Program.Ui(Function() main.Size))
        Assert.NotNull(Program.Ui(Function() main.DataManager.DataTableWebsiteInfo.Table.Rows.Find("start-test site")))
    End Sub
End Class
