Imports CalviTo
Imports CCMServerLib
Imports VistaDB.Provider

''' <summary>
''' Tests the database layer directly against a file of its own in a temporary folder, with no
''' running program.
''' </summary>
Public Class DataTests
    Implements IDisposable

    Private ReadOnly mDir As String = Path.Combine(Path.GetTempPath(), "datatests_" & Guid.NewGuid().ToString("N"))
    ' Joined with "\" as Main.StartAndPlayerTree.vb joins the program's database path.
    Private ReadOnly mDB As String = mDir & "\qsMP80.vdb3"

    Public Sub New()
        Directory.CreateDirectory(mDir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(mDir, True)
    End Sub

    Private Function Open() As DataManagerQS
        ' A new manager over the file. The assert shows the error text FillDataTables returned.
        ' Calling Open a second time gives a manager that reads back what the first one wrote.
        Dim dm As New DataManagerQS(New DBILocal("Data Source=" & mDB))
        Dim err As String = ""
        Assert.True(dm.FillDataTables(err), err)
        Return dm
    End Function

    Private Sub RunSql(ByVal sql As String)
        ' Opens a separate VistaDB connection for each statement; Using disposes both the command
        ' and the connection.
        Using conn As New VistaDBConnection("Data Source=" & mDB), cmd As New VistaDBCommand(sql, conn)
            conn.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    <Fact>
    Public Sub CreateQSDB_MakesADatabaseThatFillsEveryTable()
        ' A non-database file is written first, so CreateQSDB has to replace an existing file.
        File.WriteAllText(mDB, "not a database")
        Dim r As DatabaseManager.DBResult = DatabaseManager.CreateQSDB(mDB)
        Assert.True(r.Success, r.ErrorMsg)
        ' Checks that the "\"-joined path and Path.Combine name the same file.
        Assert.True(File.Exists(Path.Combine(mDir, "qsMP80.vdb3")))
        Open()
    End Sub

    <Fact>
    Public Sub RowsAddedChangedAndDeleted_AreThereAfterANewFill()
        Assert.True(DatabaseManager.CreateQSDB(mDB).Success)
        Dim dm As DataManagerQS = Open()
        Dim err As String = ""

        Dim pt As DTPlayerInfo = dm.DataTablePlayerInfo
        For Each mac As String In {"00:11:22:33:44:55", "00:11:22:33:44:66"}
            Dim p As DataRow = pt.Table.NewRow()
            pt.SetData(p, DTPlayerInfo.eColumns.MACAddress, mac)
            pt.SetData(p, DTPlayerInfo.eColumns.IPAddress, "127.0.0.1")
            pt.SetData(p, DTPlayerInfo.eColumns.Name, "old")
            pt.Table.Rows.Add(p)
        Next
        Dim gt As DTGroups = dm.DataTableGroups
        For Each g As String In {"lobby", "hall"}
            Dim r As DataRow = gt.Table.NewRow()
            gt.SetData(r, DTGroups.cIndex.group_name, g)
            gt.SetData(r, DTGroups.cIndex.MacAddress, "00:11:22:33:44:55")
            gt.Table.Rows.Add(r)
        Next
        Dim mt As DTMedia = dm.DataTableMedia
        Dim m As DataRow = mt.Table.NewRow()
        m(DTMedia.cIndex.file_name) = "a.mp4"
        m(DTMedia.cIndex.media_size) = 3000000000L
        mt.Table.Rows.Add(m)
        Assert.True(pt.ApplyChangesToDB(err), err)
        Assert.True(gt.ApplyChangesToDB(err), err)
        Assert.True(mt.ApplyChangesToDB(err), err)

        Dim changed As DataRow = pt.Table.Rows.Find("00:11:22:33:44:55")
        pt.SetData(changed, DTPlayerInfo.eColumns.Name, "new")
        ' The value is stored as a Char; the read-back uses "N"c as its default.
        pt.SetData(changed, DTPlayerInfo.eColumns.InSync, "Y"c)
        pt.Table.Rows.Find("00:11:22:33:44:66").Delete()
        gt.Table.Rows.Find({"hall", "00:11:22:33:44:55"}).Delete()
        Assert.True(pt.ApplyChangesToDB(err), err)
        Assert.True(gt.ApplyChangesToDB(err), err)

        ' A second manager fills fresh from the file, so the checks below see only what was
        ' written to the database.
        Dim dm2 As DataManagerQS = Open()
        Dim p2 As DataRow = dm2.DataTablePlayerInfo.Table.Rows.Find("00:11:22:33:44:55")
        Assert.Equal("new", dm2.DataTablePlayerInfo.GetData(p2, DTPlayerInfo.eColumns.Name, ""))
        Assert.Equal("Y"c, CChar(dm2.DataTablePlayerInfo.GetData(p2, DTPlayerInfo.eColumns.InSync, "N"c)))
        Assert.Null(dm2.DataTablePlayerInfo.Table.Rows.Find("00:11:22:33:44:66"))
        ' Of the two groups only "lobby" is left.
        Assert.Equal(1, dm2.DataTableGroups.Table.Rows.Count)
        Assert.NotNull(dm2.DataTableGroups.Table.Rows.Find({"lobby", "00:11:22:33:44:55"}))
        Assert.Equal(3000000000L, dm2.DataTableMedia.Table.Rows.Find("a.mp4")(DTMedia.cIndex.media_size))
    End Sub

    <Fact>
    Public Sub UpgradeDB_AddsTheTablesAnOlderFileLacks()
        Assert.True(DatabaseManager.CreateQSDB(mDB).Success)
        For Each t As String In {"tbl_website_info", "tbl_schedules2", "tbl_kiosk_project", "tbl_group_info", "tbl_groups"}
            RunSql("DROP TABLE " & t)
        Next
        Dim err As String = ""
        ' Filling must fail while the file lacks the dropped tables.
        Assert.False(New DataManagerQS(New DBILocal("Data Source=" & mDB)).FillDataTables(err))

        ' Open afterwards asserts that every table fills again after the upgrade.
        Assert.True(DatabaseManager.UpgradeDB(mDB, "8.0.0.0"))
        Open()
    End Sub
End Class
