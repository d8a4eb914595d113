Imports System.Drawing
Imports System.IO.Compression
Imports CalviTo
Imports CCMServerLib
Imports LayoutDesigner
Imports LayoutLib

<Collection("Program")>
Public Class DesignerTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance of the class for each test, so every test gets its own temp
    ''' folder, named with a GUID in "N" form (no hyphens), and no two tests share files.
    ''' </summary>
    Private ReadOnly mDir As String = Path.Combine(Path.GetTempPath(), "designertests_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Design zones made by MakeDesign point at this file, so publishing finds a real image.
    ''' </summary>
    Private ReadOnly mImage As String = Path.Combine(mDir, "logo.png")

    ''' <summary>
    ''' Runs before each test: it creates the folder first, because Save fails when the directory is
    ''' missing, and writes a blank 8x8 PNG.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(mDir)
        Using bm As New Bitmap(8, 8)
            bm.Save(mImage, Imaging.ImageFormat.Png)
        End Using
    End Sub

    ''' <summary>
    ''' The recursive delete also removes everything a test wrote under the folder, such as
    ''' published pages, zips and the database file.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(mDir, True)
    End Sub

    ''' <summary>A design file: a canvas with an image zone showing mImage.</summary>
    Private Function MakeDesign() As String
        ' The canvas holds one 100x100 image zone whose file is mImage. Every call writes the same
        ' lobby.ldf in mDir, so a second call overwrites the first.
        Dim lc As New LayoutCanvas()
        Dim z As New LZImage()
        z.Name = "logo"
        z.Width = 100
        z.Height = 100
        z.ImageFile.FileName = mImage
        lc.LayoutZones.Add(z)
        Dim f As String = Path.Combine(mDir, "lobby.ldf")
        File.WriteAllText(f, lc.Serialize())
        Return f
    End Function

    <Fact>
    Public Sub NewLayout_AddsATemplateRowWithAPreview_ThatPublishes()
        Dim main As CalviTo.Main = Program.Start()
        Dim t As DTTemplateInfo = Program.Ui(Function() main.DataManager.DataTableTemplateInfo)
        ' Names in column 0 are taken before NewLayout, so the new row can be found as the one
        ' name not in this list.
        Dim before As List(Of String) = Program.Ui(Function() t.Table.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))).ToList())

        Program.Ui(Sub() LayoutDesignerManager.Instance.NewLayout())

        ' Single throws unless exactly one row is new, so the test fails if NewLayout added no row
        ' or more than one.
        Dim row As DataRow = Program.Ui(Function() t.Table.Rows.Cast(Of DataRow)().Single(Function(r) Not before.Contains(CStr(r(0)))))
        ' Column 0 holds the layout name and column 3 the path of its design file, which is then
        ' published and deleted in Finally.
        Dim name As String = row(0), design As String = row(3)
        Try
            ' Unchanged means the new row was already committed, not left pending as Added.
            Assert.Equal(DataRowState.Unchanged, row.RowState)
            ' Column 4 is the preview key. Any preview other than the shared NoPreviewImage object
            ' proves one was made.
            Assert.NotSame(PreviewManager.Instance.NoPreviewImage, Program.Ui(Function() PreviewManager.Instance.GetPreview(CStr(row(4)))))
            Dim opts As New LayoutCanvasConversion.PublishOptionsLayout With {.LayoutName = name, .PublishFolder = mDir}
            Dim err As String = ""
            Assert.True(LayoutCanvasConversion.PublishLayout(design, opts, New LayoutCanvasConversion.PublishResults(), err), err)
            ' Published files land in an Html subfolder under names passed through
            ' WebsiteUtil.WebSafeName.
            Assert.True(File.Exists(Path.Combine(mDir, "Html", WebsiteUtil.WebSafeName(name) & ".html")))
            Assert.True(File.Exists(Path.Combine(mDir, "Html", WebsiteUtil.WebSafeName(name) & "_config.json")))
        Finally
            ' The Finally block removes the row from the running program's database and deletes
            ' the design file, even when an assertion failed.
            Program.Ui(Sub()
                           row.Delete()
                           t.ApplyChangesToDB("")
                       End Sub)
            File.Delete(design)
        End Try
    End Sub

    <Fact>
    Public Sub PublishLayout_WritesThePageAndItsStartConfigAndListsTheMedia()
        Dim out As String = Path.Combine(mDir, "out")
        Dim opts As New LayoutCanvasConversion.PublishOptionsLayout With {.LayoutName = "Main Lobby", .PlaylistName = "news.pl", .PublishFolder = out}
        Dim res As New LayoutCanvasConversion.PublishResults()
        Dim err As String = ""

        ' The err text is the assertion message, so a failed publish reports why.
        Assert.True(LayoutCanvasConversion.PublishLayout(MakeDesign(), opts, res, err), err)

        ' WebSafeName turns "Main Lobby" into "Main_Lobby", so the page is Main_Lobby.html.
        Assert.True(File.Exists(Path.Combine(out, "Html", "Main_Lobby.html")))
        Dim cfg As String = File.ReadAllText(Path.Combine(out, "Html", WebsiteUtil.WebSafeName("Main Lobby") & "_config.json"))
        Assert.Contains("""Main_Lobby.html""", cfg)
        Assert.Contains("""news.pl""", cfg)
        ' The image zone's file is reported as an "image" media item under its full path.
        Assert.Contains(res.MediaItems, Function(m) m.Type = "image" AndAlso m.Name = mImage)
    End Sub

    <Fact>
    Public Sub PublishLayout_OfAMissingDesignFile_FailsWithAMessage()
        Dim opts As New LayoutCanvasConversion.PublishOptionsLayout With {.LayoutName = "Lobby", .PublishFolder = mDir}
        Dim err As String = ""

        ' A design path that does not exist makes PublishLayout return False and put the file name
        ' into err.
        Assert.False(LayoutCanvasConversion.PublishLayout(Path.Combine(mDir, "gone.ldf"), opts, New LayoutCanvasConversion.PublishResults(), err))
        Assert.Contains("gone.ldf", err)
    End Sub

    <Fact>
    Public Sub PerformCCM2ExportFromLD_WritesAZipHoldingThePage()
        Dim eo As New Publish.PerformCCM2ExportFromLDParmeters With {.layoutName = "Lobby", .playlistName = "f9", .ldfile = MakeDesign(), .AndroidCCMPublish = True}
        Dim zip As String = Path.Combine(mDir, "Lobby.zip")
        Dim err As String = ""

        Assert.True(Publish.PerformCCM2ExportFromLD(eo, zip, err), err)

        Using z As ZipArchive = ZipFile.OpenRead(zip)
            ' Backslashes are turned into slashes so the entry matches whichever separator the
            ' archive stored.
            Assert.Contains(z.Entries, Function(e) e.FullName.Replace("\", "/") = "Html/Lobby.html")
        End Using
    End Sub

    <Fact>
    Public Sub ProcessMediaItemList_ResolvesNamesToFilesAndReportsWhatIsMissing()
        ' The fresh database lives in the temp folder, apart from the running program's data.
        Dim db As String = Path.Combine(mDir, "qsMP80.vdb3")
        Assert.True(DatabaseManager.CreateQSDB(db).Success)
        Dim dm As New DataManagerQS(New DBILocal("Data Source=" & db))
        Dim err As String = ""
        ' The tables have to be filled before NewRow can be called on them.
        Assert.True(dm.FillDataTables(err), err)
        ' Image rows map a name in column 0 to a path in column 1; media rows do the same for
        ' videos.
        Dim img As DataRow = dm.DataTableImages.Table.NewRow()
        img(0) = "logo.png"
        img(1) = mImage
        dm.DataTableImages.Table.Rows.Add(img)
        Dim vid As DataRow = dm.DataTableMedia.Table.NewRow()
        vid(0) = "clip.mp4"
        vid(1) = "/media/clip.mp4"
        dm.DataTableMedia.Table.Rows.Add(vid)
        Dim plo As New PlayListObj()
        plo.PlayList.Add(New PlaylistItem With {.FileName = "clip.mp4", .Type = PlaylistItem.PlaylistItemType.pliVideo})
        Dim pl As DataRow = dm.DataTablePlaylistInfo.Table.NewRow()
        pl(0) = "news"
        ' Column 2 holds the serialized playlist, here one video item named clip.mp4.
        pl(2) = plo.Serialize()
        dm.DataTablePlaylistInfo.Table.Rows.Add(pl)
        ' The list holds an image that resolves, a playlist that resolves and a music name that is
        ' in no table.
        Dim items As New List(Of MediaItem) From {New MediaItem("image", "logo.png"), New MediaItem("playlist", "news"), New MediaItem("music", "gone.mp3")}
        Dim videos As New List(Of String), images As New List(Of String), music As New List(Of String), playlists As New List(Of String), errors As New List(Of String)

        ' The call returns False because gone.mp3 is missing, yet it still fills the lists for
        ' what it found. The playlist's video comes out as its stored path "/media/clip.mp4" in
        ' videos even though no video was asked for directly.
        Assert.False(PublishUtil.ProcessMediaItemList(dm, items, videos, images, music, playlists, errors))

        Assert.Equal({mImage}, images)
        Assert.Equal({"/media/clip.mp4"}, videos)
        Assert.Equal({"news"}, playlists)
        Assert.Empty(music)
        Assert.Contains(errors, Function(e) e.Contains("gone.mp3"))
        ' Each playlist name becomes a .pl file in the given folder, here news.pl with a "VIDEO,
        ' clip.mp4" line.
        Assert.True(PublishUtil.CreateTNETPlaylistFiles(dm, playlists, mDir, errors))
        Assert.Contains("VIDEO, clip.mp4", File.ReadAllText(Path.Combine(mDir, "news.pl")))
    End Sub

End Class
