Imports System.Drawing
Imports LayoutLib

''' <summary>
''' Checks LayoutLib's website output and serialization. Most tests build a canvas with MakeCanvas
''' and pass it to WebsiteCreator.GenerateWebSite with the half-size definition from HalfSizeDef.
''' They then read the written lobby.html back as text and match fragments of its markup, CSS and
''' script. Each instance creates its own temp folder in the constructor and deletes it with all its
''' contents in Dispose, so one test's output files never reach another test. The remaining tests
''' cover the serialize and deserialize round trip and the web-safe name conversion.
''' </summary>
Public Class LayoutLibTests
    Implements IDisposable

    ''' <summary>
    ''' The GUID in "N" format makes the folder name unique for each instance, so tests that run in
    ''' parallel never write into the same folder.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "layoutlibtests_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The delete is recursive because the generator writes the page, resized images and the
        ' script file into this folder.
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>A 1920x1080 canvas with a button and a change area holding a second button.</summary>
    Private Shared Function MakeCanvas() As LayoutCanvas
        ' HalfSizeDef targets 960x540, exactly half of this canvas, so every zone position and
        ' size is expected in the page at half its value here.
        Dim lc As New LayoutCanvas() With {.CanvasName = "Lobby", .CanvasWidth = 1920, .CanvasHeight = 1080}
        ' The space in the name and the ampersand in the text let the tests check both the
        ' web-safe id (Play_Button) and HTML escaping (&amp;).
        Dim btn As New LZButton() With {.Name = "Play Button", .Text = "Play & Go", .LeftX = 100, .TopY = 200, .Width = 400, .Height = 100,
                                        .BackgroundColor = New LayoutColor(Color.Red), .ButtonOperation = LZButton.ACTION_ON_DOWN}
        btn.ActionList.Add(New LayoutClickAction() With {.Script = "window.location.href='next.html';"})
        lc.LayoutZones.Add(btn)
        Dim area As New LZChangeArea() With {.Name = "Area 1"}
        ' The inner button sits in a multi-zone inside the change area, so the page test can check
        ' that nested zones are rendered as well.
        Dim mz As New LZMultiZone()
        mz.LayoutZones.Add(New LZButton() With {.Name = "Inner", .Text = "Inside", .Width = 200, .Height = 50})
        area.ChangeAreas.Add(mz)
        lc.LayoutZones.Add(area)
        Return lc
    End Function

    Private Shared Function HalfSizeDef() As WebsiteDef
        Return New WebsiteDef() With {.baseName = "lobby", .wsType = WebsiteCreator.WebSiteTypes.WEBSITE_ANDROID, .Width = 960, .Height = 540}
    End Function

    <Fact>
    Public Sub GenerateWebSite_WritesButtonPageAndJQuery()
        Dim err As String = ""
        ' The generator's message in err becomes the assertion message when the call returns
        ' False.
        Assert.True(New WebsiteCreator().GenerateWebSite(MakeCanvas(), HalfSizeDef(), dir, err), err)

        Dim page As String = File.ReadAllText(Path.Combine(dir, "lobby.html"))
        Assert.Contains("<p id=""pPlay_Button"">Play &amp; Go</p>", page)
        ' A scale of 960/1920 = 0.5 turns TopY 200 into top 100px and LeftX 100 into left 50px;
        ' Width 400 likewise becomes the 200px checked below.
        Assert.Contains("top: 100px; left: 50px;", page)
        Assert.Contains("div#Play_Button", page)
        Assert.Contains(" background-color: #FF0000;", page)
        Assert.Contains(" width: 200px;", page)
        Assert.Contains("$('#Play_Button').on('touchstart mousedown', function(e){", page)
        ' The action's script must follow a typeof-guarded call to resetInactivityTimer, so the
        ' handler runs on a page that does not define that function; the bare
        ' if(resetInactivityTimer) form must not appear.
        Assert.Matches("if \(typeof resetInactivityTimer == 'function'\) \{resetInactivityTimer\(\);\}\s+window\.location\.href='next\.html';", page)
        Assert.DoesNotContain("if(resetInactivityTimer)", page)
        Assert.Contains("<div id=""Area_1"">", page)
        Assert.Contains(">Inside</p>", page)
        Assert.Contains("<script type=""text/javascript"" src=""jquery-1.10.2.min.js""></script>", page)
        Assert.DoesNotContain("$INSERTED_", page)
        Assert.DoesNotContain("unloadPage", page)
        ' The script file is written next to the page; its contents are recognised by their header
        ' comment.
        Assert.StartsWith("/*! jQuery v1.", File.ReadAllText(Path.Combine(dir, "jquery-1.10.2.min.js")))
    End Sub

    <Fact>
    Public Sub GenerateWebSite_ResizesBackgroundAndZoneImages()
        Dim src As String = Path.Combine(dir, "bg.png")
        ' The 100x50 source is far smaller than the target, which shows the background is
        ' stretched to the site size rather than copied as it is.
        Using bm As New Bitmap(100, 50)
            bm.Save(src, Imaging.ImageFormat.Png)
        End Using
        Dim lc As LayoutCanvas = MakeCanvas()
        lc.BackgroundImage = New LayoutImage(src)
        lc.LayoutZones.Add(New LZImage() With {.Name = "Side Logo", .Width = 200, .Height = 100, .ImageFile = New LayoutImage(src)})
        Dim err As String = ""
        Assert.True(New WebsiteCreator().GenerateWebSite(lc, HalfSizeDef(), dir, err), err)

        Dim page As String = File.ReadAllText(Path.Combine(dir, "lobby.html"))
        Assert.Contains("background-image:url(lobbybg.png)", page)
        ' the zone's picture is named after the zone, space included: the url is quoted so the rule holds
        Dim zoneImage As String = System.Text.RegularExpressions.Regex.Match(page, "background-image: url\('([^']*Side Logo[^']*)'\)").Groups(1).Value
        Assert.True(File.Exists(Path.Combine(dir, zoneImage)), page)
        Using bg As New Bitmap(Path.Combine(dir, "lobbybg.png"))
            Assert.Equal(New Size(960, 540), bg.Size)
        End Using
    End Sub

    <Fact>
    Public Sub GenerateWebSite_MissingBackgroundImage_ReturnsFalse()
        Dim lc As LayoutCanvas = MakeCanvas()
        lc.BackgroundImage = New LayoutImage(Path.Combine(dir, "missing.jpg"))
        Dim err As String = ""
        ' A missing image makes the call return False instead of throwing, and err names the full
        ' path of the missing file.
        Assert.False(New WebsiteCreator().GenerateWebSite(lc, HalfSizeDef(), dir, err))
        Assert.Contains("File not found: " & Path.Combine(dir, "missing.jpg"), err)
    End Sub

    ''' <summary>Every action on the inactivity list runs from the one timeout function.</summary>
    <Fact>
    Public Sub GenerateWebSite_InactivityTimeoutRunsEveryAction()
        Dim lc As LayoutCanvas = MakeCanvas()
        lc.enableInactivityTimer = True
        lc.InactivityTimeoutActionList.Add(New LayoutClickAction() With {.Script = "first();"})
        lc.InactivityTimeoutActionList.Add(New LayoutClickAction() With {.Script = "second();"})
        Dim err As String = ""
        Assert.True(New WebsiteCreator().GenerateWebSite(lc, HalfSizeDef(), dir, err), err)

        Dim page As String = File.ReadAllText(Path.Combine(dir, "lobby.html"))
        ' Exactly one definition is allowed, even though two actions are listed.
        Assert.Single(System.Text.RegularExpressions.Regex.Matches(page, "function resetTimerExpired\(\)"))
        ' Both scripts must sit in list order in that one function body, which ends with "};".
        Assert.Matches("function resetTimerExpired\(\) \{[\s\S]*first\(\);[\s\S]*second\(\);\s+\};", page)
    End Sub

    ''' <summary>Opacity is written with a decimal point where the culture uses a comma.</summary>
    <Fact>
    Public Sub GenerateWebSite_WritesOpacityWithAPoint()
        ' The culture is saved and restored in Finally because changing the thread's culture would
        ' otherwise affect later tests that run on the same thread.
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Dim lc As LayoutCanvas = MakeCanvas()
        CType(lc.LayoutZones(0), LZButton).Opacity = 0.5
        Dim err As String = ""
        ' de-DE writes 0.5 as "0,5", which CSS cannot read; the check below needs the point
        ' whatever the current culture is.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Assert.True(New WebsiteCreator().GenerateWebSite(lc, HalfSizeDef(), dir, err), err)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        Assert.Contains(" opacity: 0.5;", File.ReadAllText(Path.Combine(dir, "lobby.html")))
    End Sub

    <Fact>
    Public Sub LayoutCanvas_SerializeRoundTrip()
        Dim lc2 As LayoutCanvas = LayoutCanvas.DeSerialize(MakeCanvas().Serialize())

        Assert.Equal("Lobby", lc2.CanvasName)
        Dim btn As LZButton = Assert.IsType(Of LZButton)(lc2.LayoutZones(0))
        Assert.Equal("Play & Go", btn.Text)
        ' ARGB values are compared because Color equality also compares names and known-color
        ' state, not just the channels.
        Assert.Equal(Color.Red.ToArgb(), btn.BackgroundColor.ToSystemColor().ToArgb())
        Assert.Equal("window.location.href='next.html';", btn.ActionList(0).CreateOnClickCode())
        Dim area As LZChangeArea = Assert.IsType(Of LZChangeArea)(lc2.LayoutZones(1))
        Assert.Equal("Inside", Assert.IsType(Of LZButton)(area.ChangeAreas(0).LayoutZones(0)).Text)
        ' Input that cannot be parsed yields Nothing instead of an exception.
        Assert.Null(LayoutCanvas.DeSerialize("not a layout"))
    End Sub

    <Fact>
    Public Sub WebSafeName_RoundTrips()
        Assert.Equal("My_Layout_1", WebsiteUtil.WebSafeName("My Layout 1"))
        Assert.Equal("My Layout 1", WebsiteUtil.FromWebSafeName("My_Layout_1"))
        ' A name that already holds an underscore comes back unchanged, so underscores in the
        ' input are kept apart from those made from spaces.
        Assert.Equal("a_b.c d", WebsiteUtil.FromWebSafeName(WebsiteUtil.WebSafeName("a_b.c d")))
        ' A ".html" suffix added after encoding survives decoding untouched.
        Assert.Equal("My Layout.html", WebsiteUtil.FromWebSafeName(WebsiteUtil.WebSafeName("My Layout") & ".html"))
    End Sub
End Class
