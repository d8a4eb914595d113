''' <summary>
''' Turns a layout canvas and a website definition into one HTML page plus the support files it
''' needs, and writes them all into one directory. GenerateWebSite is the entry point. It may add a
''' shared overlay image zone to the canvas, then calls GenerateWebPageWithSharedOverlay or
''' GenerateWebPage, and both return the page text and append extra files to a shared list.
''' GenerateWebPage collects styles, HTML and JavaScript components from every zone implementing
''' IWebsiteCreator, adds canvas-level script, and passes the components to CreateJSCode, whose
''' JSCodeCreateInfo flags then decide the body attributes and the included script files. Both
''' GenerateWebSite and GenerateWebPage change the canvas and zones they are given.
''' </summary>
Public Class WebsiteCreator

    ''' <summary>
    ''' Target kind, carried as wd.wsType; it picks the output file names, whether font-face and
    ''' shared-overlay handling apply, and is forwarded to every zone's CreateWebsiteComponents.
    ''' </summary>
    Public Enum WebSiteTypes
        WEBSITE_MP500 'contains pictureflex colortouch screen
        WEBSITE_MP700
        WEBSITE_NORMAL
        WEBSITE_HTML_PREVIEW
        WEBSITE_ANDROID
    End Enum


    Public Enum WebsiteFolderStructure
        FOLDER_STRUCTURE_MP7XX
        FOLDER_STRUCTURE_NONE
        FOLDER_STRUCTURE_A0710
        FOLDER_STRUCTURE_TIERED_WEBSITE 'sharing a single CSS folder, so we get a lot of consistency
    End Enum


    Public Enum WebsiteNaming
        NAMING_SINGLE_FOLDER_PLAYER
        NAMING_WEBSITE
    End Enum
    ''' <summary>
    ''' Carried as wd.LayoutOption. HORIZONTALLY_CENTERED_WEBPAGE selects the base_html_website
    ''' template and every other value the base_html_MP700 template. The four SCALE_TO_BROWSER
    ''' values add the autoscale script, and the two AUTO_RESIZE values also rerun it on window
    ''' resize.
    ''' </summary>
    Public Enum WebsiteLayoutOptions
        ABSOLUTE_POSITIONING
        PERCENTAGE_POSITIONING
        HORIZONTALLY_CENTERED_WEBPAGE
        SCALE_TO_BROWSER
        SCALE_TO_BROWSER_MAINTAIN_RATIO
        SCALE_TO_BROWSER_AUTO_RESIZE
        SCALE_TO_BROWSER_MAINTAIN_RATIO_AUTO_RESIZE
    End Enum
    ''' <summary>
    ''' Values are distinct bits (1 and 2) so they can be ORed together; the combined value is
    ''' passed through untouched to each zone as wd.BrowserOptions.
    ''' </summary>
    Public Enum BrowserOptions
        DIV_RENDERS_BORDER_ON_INSIDE = &H1
        IE_VERTICAL_ALIGN = &H2

    End Enum

    ''' <summary>
    ''' Shared result of one GenerateWebPage pass. GenerateWebPage may set jquery_required before
    ''' calling CreateJSCode, CreateJSCode sets the other flags and lists, and GenerateWebPage reads
    ''' all of them afterwards to build the body attributes, the script and link tags, and the extra
    ''' files.
    ''' </summary>
    Private Class JSCodeCreateInfo
        ''' <summary>
        ''' Set by CreateJSCode when it emits a loadPage function; GenerateWebPage then adds
        ''' onload='loadPage();' to the body.
        ''' </summary>
        Public onloadRequired As Boolean = False
        ''' <summary>
        ''' Set when an unloadPage function is emitted; GenerateWebPage then adds
        ''' onunload='unloadPage();' to the body.
        ''' </summary>
        Public onunloadRequired As Boolean = False
        ''' <summary>
        ''' When True, GenerateWebPage writes the embedded jQuery file into the output list and adds
        ''' a script tag for it.
        ''' </summary>
        Public jquery_required As Boolean = False
        Public additionalFiles As New List(Of WebFile)
        ''' <summary>
        ''' Embedded resource names, kept free of duplicates by CreateJSCode; each one is written
        ''' out under the same name and referenced by a script tag.
        ''' </summary>
        Public externalScripts As New List(Of String)
        ''' <summary>
        ''' Embedded stylesheet resource names, deduplicated like externalScripts; each one is
        ''' written out and referenced by a link tag.
        ''' </summary>
        Public externalCSS As New List(Of String)
        ''' <summary>
        ''' Embedded image resource names; they are written as byte streams and get no tag in the
        ''' page.
        ''' </summary>
        Public externalImages As New List(Of String)
        ''' <summary>
        ''' Set once, at the first JSCZoneSetCommands component; GenerateWebPage then emits
        ''' zoneSetArray and zoneSetHideAll after the rest of the script.
        ''' </summary>
        Public zoneSetCommandsRequired As Boolean = False
    End Class

    ''' <summary>
    ''' Fixed screen sizes in pixels: 1366x768 and 1024x768.
    ''' </summary>
    Public Const MP700_HEIGHT As Integer = 768
    Public Const MP700_WIDTH As Integer = 1366
    Public Const MP500_HEIGHT As Integer = 768
    Public Const MP500_WIDTH As Integer = 1024
    ''' <summary>
    ''' Returns False with errMsg set when the directory is missing or the main page can't be
    ''' written. Otherwise it writes the support files in list order and stops at the first one that
    ''' fails, leaving files already written in place.
    ''' </summary>
    Public Function GenerateWebSite(ByVal LC As LayoutCanvas, ByVal wd As WebsiteDef, ByVal TopLevelDir As String, ByRef errMsg As String) As Boolean
        Dim webfilelist As List(Of WebFile)
        Dim webdata As String
        Dim outputfile As String
        Dim success As Boolean = True
        'make sure the top level directory exists
        If (Not System.IO.Directory.Exists(TopLevelDir)) Then
            ' The check comes before any generation, so a missing directory leaves no partial
            ' output and no changed canvas.
            errMsg = String.Format("Directory not found: {0}", TopLevelDir)
            Return False
        End If

        webfilelist = New List(Of WebFile)
        ' Both conditions must hold for the shared overlay path; otherwise a single page is built
        ' from the canvas as it is.
        If wd.SharedOverlay And WebsiteUtil.IsAndroidOrMP700(wd.wsType) Then
            'first try to detect if this layout needs the shared overlay
            Dim processSharedOverlay As Boolean = False
            ' Only the first LZVideoMP700 zone decides: both branches leave the loop there, and
            ' the flag is set only when that zone has its transition image enabled and a non-empty
            ' background image file name.
            For Each LZ As LayoutZone In LC.LayoutZones
                If TypeOf LZ Is LZVideoMP700 Then
                    Dim vidmp7XX As LZVideoMP700 = DirectCast(LZ, LZVideoMP700)
                    If Not vidmp7XX.TransitionImageEnable OrElse vidmp7XX.BackgroundImage.FileName.Length = 0 Then
                        Exit For
                    End If
                    processSharedOverlay = True
                    Exit For
                End If
            Next
            ' A second pass builds an image zone from the video zone's background image. If there
            ' are several video zones, each one overwrites the image properties, so the last video
            ' zone wins. Every other zone has VideoOverlay cleared, so only the new image goes
            ' onto the overlay page. These changes are made to the caller's canvas.
            If processSharedOverlay Then
                'create a layout image object for the shared overlay 
                Dim BackgroundImageItem As New LZImage()

                'initialize its properties based on the transition image
                For Each LZ As LayoutZone In LC.LayoutZones
                    If TypeOf LZ Is LZVideoMP700 Then
                        Dim vidmp7XX As LZVideoMP700 = DirectCast(LZ, LZVideoMP700)
                        BackgroundImageItem.ImageFile = New LayoutImage(vidmp7XX.BackgroundImage.FileName)
                        BackgroundImageItem.LeftX = vidmp7XX.LeftX
                        BackgroundImageItem.TopY = vidmp7XX.TopY
                        BackgroundImageItem.Width = vidmp7XX.Width
                        BackgroundImageItem.Height = vidmp7XX.Height
                        ' The new image is added to the zone list only after this loop, so its
                        ' VideoOverlay stays True and GenerateWebPageWithSharedOverlay later
                        ' routes it to the overlay canvas.
                        BackgroundImageItem.VideoOverlay = True
                        BackgroundImageItem.Name = "video_overlay"

                        'adjust the size and position of the image if needed
                        BackgroundImageItem.UseCustomPositioning = True
                        ' The offsets move the image's top-left corner while the right and bottom
                        ' edges stay on the video zone's edges. For example, an 800x600 video with
                        ' offsets 20 and 10 gives an image at 20,10 sized 780x590.
                        BackgroundImageItem.CustomLeftX = vidmp7XX.TransitionImageLeftXOffset
                        BackgroundImageItem.CustomTopY = vidmp7XX.TransitionImageTopYOffset
                        BackgroundImageItem.CustomWidth = vidmp7XX.Width - vidmp7XX.TransitionImageLeftXOffset
                        BackgroundImageItem.CustomHeight = vidmp7XX.Height - vidmp7XX.TransitionImageTopYOffset

                    Else
                        ' Clearing the flag on every non-video zone, including any zone that had
                        ' it set before, keeps those zones on the background page.
                        LZ.VideoOverlay = False
                    End If
                Next

                'add the new image to the collection
                LC.LayoutZones.Add(BackgroundImageItem)
            End If
            ' This is called even when no overlay image was added, because it falls back to
            ' GenerateWebPage when no zone carries VideoOverlay.
            webdata = GenerateWebPageWithSharedOverlay(LC, wd, webfilelist)
        Else
            webdata = GenerateWebPage(LC, wd, webfilelist)
        End If
        outputfile = ""
        ' With baseName "kiosk" and PageName "home", Android and MP700 sites write
        ' "kiosk_home.html" and a WEBSITE_NORMAL site writes "home.html". With no PageName the
        ' result is "kiosk.html". Paths are joined with a backslash.
        If wd.PageName.Length <> 0 Then
            If WebsiteUtil.IsAndroidOrMP700(wd.wsType) Then
                outputfile = String.Format("{0}\{1}_{2}.html", TopLevelDir, wd.baseName, wd.PageName)
            ElseIf wd.wsType = WebSiteTypes.WEBSITE_NORMAL Then
                outputfile = String.Format("{0}\{1}.html", TopLevelDir, wd.PageName)
            End If
        Else
            outputfile = String.Format("{0}\{1}.html", TopLevelDir, wd.baseName)
        End If
        ' Any message from StringToFile is replaced by this method's own message, and no support
        ' file is written once the main page fails.
        If Not FileUtils.StringToFile(webdata, outputfile, errMsg) Then
            'failed to write file
            errMsg = "Failed to write file " + outputfile
            Return False
        End If
        'now handle any additional files (css, images, javascript, xml files, etc)
        'that need to be written
        For Each wf In webfilelist
            ' Only the file-name part of OutputFileName is used, so every support file lands flat
            ' in TopLevelDir. For example, "img\a.png" becomes TopLevelDir\a.png, and two files
            ' with the same bare name overwrite each other.
            Dim OutputFN As String = System.IO.Path.GetFileName(wf.OutputFileName)
            Dim outputPathAndFN = TopLevelDir + "\" + OutputFN
            If wf.FileDataType = WebFile.fileDataTypes.string_data Then
                ' Text files such as stylesheets, scripts and the shared overlay page are written
                ' as-is, and their error text is discarded in favour of the line appended below.
                If Not FileUtils.StringToFile(wf.StringData, outputPathAndFN, "") Then
                    errMsg = errMsg + "Failed to write " + outputPathAndFN + vbCrLf
                    success = False
                End If
            ElseIf wf.FileDataType = WebFile.fileDataTypes.bitmap_object Then
                Dim writeerr As String = ""
                Dim bm As Drawing.Bitmap = wf.BitmapObj
                ' The in-memory bitmap is rescaled to ResizeWidth by ResizeHeight for ResizeToFit
                ' and MaintainRatio; MaintainRatioCrop and any other option keep its original
                ' size.
                Select Case wf.ResizeOption
                    Case ResizingOptions.ResizeToFit
                        bm = ImageScaler.ResizeImage(wf.ResizeWidth, wf.ResizeHeight, bm)
                    Case ResizingOptions.MaintainRatio
                        bm = ImageScaler.ResizeImage(wf.ResizeWidth, wf.ResizeHeight, bm)
                    Case ResizingOptions.MaintainRatioCrop
                        'nothing to be done here.
                End Select


                Try
                    ' The format comes from the output name: a name ending in lowercase ".png" is
                    ' saved as PNG, and every other name is saved as JPEG.
                    If outputPathAndFN.EndsWith(".png") Then

                        bm.Save(outputPathAndFN, System.Drawing.Imaging.ImageFormat.Png)
                    Else
                        bm.Save(outputPathAndFN, System.Drawing.Imaging.ImageFormat.Jpeg)
                    End If

                Catch ex As Exception
                    ' Only whether an exception happened matters; its text is used solely as the
                    ' failure flag below.
                    writeerr = ex.Message
                End Try

                If writeerr.Length <> 0 Then
                    errMsg = "Failed to write " + outputPathAndFN + vbCrLf
                    success = False
                End If



            ElseIf wf.FileDataType = WebFile.fileDataTypes.file Then
                ' Any resize option needs both target dimensions non-zero and an existing source
                ' file. The scaler reads the source and writes the scaled copy straight to the
                ' output path.
                If wf.ResizeOption <> ResizingOptions.NoResize Then
                    If wf.ResizeWidth = 0 OrElse wf.ResizeHeight = 0 Then
                        errMsg = errMsg + "Invalid height and width for " + wf.ExistingFileName + vbCrLf
                        success = False

                    ElseIf IO.File.Exists(wf.ExistingFileName) Then
                        Select Case wf.ResizeOption
                            Case ResizingOptions.ResizeToFit
                                ' ResizeToFit stretches the image to exactly ResizeWidth by
                                ' ResizeHeight, keeping the source image format.
                                If ImageScaler.ScaleImageMaintainFormat(wf.ExistingFileName, outputPathAndFN, wf.ResizeWidth, wf.ResizeHeight) = False Then
                                    errMsg = errMsg + "Failed to scale image " + wf.ExistingFileName + vbCrLf
                                    success = False
                                End If
                            Case ResizingOptions.MaintainRatio
                                ' The final argument False keeps the aspect ratio without
                                ' cropping, and True in the next case crops to fill; the scaler
                                ' itself decides the exact geometry.
                                If ImageScaler.ScaleImageMaintainFormatAndAspectRatio(wf.ExistingFileName, outputPathAndFN, wf.ResizeWidth, wf.ResizeHeight, False) = False Then
                                    errMsg = errMsg + "Failed to scale image " + wf.ExistingFileName + vbCrLf
                                    success = False
                                End If
                            Case ResizingOptions.MaintainRatioCrop
                                If ImageScaler.ScaleImageMaintainFormatAndAspectRatio(wf.ExistingFileName, outputPathAndFN, wf.ResizeWidth, wf.ResizeHeight, True) = False Then
                                    errMsg = errMsg + "Failed to scale image " + wf.ExistingFileName + vbCrLf
                                    success = False
                                End If
                        End Select


                    Else
                        errMsg = errMsg + "File not found: " + wf.ExistingFileName + vbCrLf
                        success = False
                    End If
                Else

                    Try
                        ' Unscaled files are copied byte for byte, replacing any file already at
                        ' the target path.
                        IO.File.Copy(wf.ExistingFileName, outputPathAndFN, True)
                    Catch ex As Exception
                        errMsg = errMsg + "Failed to copy image " + wf.ExistingFileName + vbCrLf
                        success = False
                    End Try
                End If

            ElseIf wf.FileDataType = WebFile.fileDataTypes.stream_data Then
                Dim StreamOut As IO.FileStream = Nothing

                Try
                    ' FileMode.Create truncates an existing file, so a shorter stream never leaves
                    ' old bytes behind.
                    StreamOut = New IO.FileStream(outputPathAndFN, IO.FileMode.Create, IO.FileAccess.Write)
                    StreamOut.Write(wf.StreamData, 0, (wf.StreamData.Length))
                Catch ex As Exception
                    errMsg = "Failed to write " + outputPathAndFN + vbCrLf
                    success = False
                Finally
                    ' The Finally block closes the stream even when Write throws, so the handle is
                    ' released before the next file is processed.
                    If Not IsNothing(StreamOut) Then
                        StreamOut.Close()
                    End If
                End Try
            End If
            ' The first failed file ends the loop, so later files in the list are never attempted.
            If (Not success) Then
                Exit For
            End If
        Next
        Return success
    End Function

    ''' <summary>
    ''' Builds the full HTML text for one canvas and appends every file the page refers to onto
    ''' additionalFileList. The steps run in this order: body CSS, background image, font faces,
    ''' zones, dynamic data, inactivity timer, actions, scaling script, CreateJSCode, zone-set
    ''' helpers, template substitution, then script includes. In portrait mode it changes the
    ''' canvas's LZVideoMP700 zones in place.
    ''' </summary>
    Private Function GenerateWebPage(ByVal LC As LayoutCanvas, ByVal wd As WebsiteDef, ByRef additionalFileList As List(Of WebFile)) As String
        Dim StyleOutString As String = ""
        Dim JSTotalComponentList As String = ""
        Dim JSCInfo As New JSCodeCreateInfo
        Dim BodyOutString As String = ""
        Dim StylesOutString As String = ""
        Dim ourLayoutSize As New LayoutSize(LC.CanvasWidth, LC.CanvasHeight)
        Dim defaultLayoutSize As New LayoutSize(wd.Width, wd.Height)
        ' Built from the canvas size and the website size (wd.Width by wd.Height) and handed to
        ' each zone, so zones can convert their canvas coordinates for the page.
        Dim ourCC As CoordConvert = New CoordConvert(ourLayoutSize, defaultLayoutSize)
        Dim JSCList As New List(Of JSComponent)
        Dim StyleBuilder As New System.Text.StringBuilder()



        ' Only Android pages get a fixed line-height of 1.2 on the html element.
        If wd.wsType = WebSiteTypes.WEBSITE_ANDROID Then

            StyleBuilder.AppendLine("html")
            StyleBuilder.AppendLine("{")
            StyleBuilder.AppendLine("line-height:1.2;")
            StyleBuilder.AppendLine("}")
            StyleBuilder.AppendLine()
        End If

        StyleBuilder.AppendLine("body")
        StyleBuilder.AppendLine("{")

        StyleBuilder.AppendLine(String.Format(" background-color: {0};", LC.BackgroundColor.ToHTMLHex))
        If wd.HideScrollbars Then
            StyleBuilder.AppendLine(" overflow: hidden;")
        End If

        StyleBuilder.AppendLine(" margin: 0px;")
        StyleBuilder.AppendLine(" padding: 0px;")
        If wd.DisableTextSelection Then
            StyleBuilder.AppendLine(" -webkit-touch-callout: none;")
            StyleBuilder.AppendLine(" -webkit-user-select: none;")
            StyleBuilder.AppendLine(" -khtml-user-select: none;")
            StyleBuilder.AppendLine(" -moz-user-select: none;")
            StyleBuilder.AppendLine(" -ms-user-select: none;")
            StyleBuilder.AppendLine(" user-select: none;")
        End If


        ' if we are in portrait mode, then we need to rotate the body
        If LC.PortraitMode = True Then
            ' The body takes the swapped dimensions before it is rotated. For example, CanvasWidth
            ' 1920 and CanvasHeight 1080 give a body 1080 wide and 1920 tall.
            StyleBuilder.AppendLine(String.Format("width: {0}px;", LC.CanvasHeight))
            StyleBuilder.AppendLine(String.Format("height: {0}px;", LC.CanvasWidth))

            ' we need to translate the frame into the new window, so that it stays
            ' in the same place.
            Dim translation As Integer = Math.Round((LC.CanvasHeight - LC.CanvasWidth) / 2.0, 0)
            ' The translation is round((CanvasHeight - CanvasWidth) / 2), so the example above
            ' gives -420. Clockwise emits translate(-420px,-420px) rotate(90deg), and
            ' counter-clockwise negates it to translate(420px,420px) rotate(-90deg). Only the
            ' -webkit- transform is written.
            If LC.RotationClockwise = True Then
                StyleBuilder.AppendLine(String.Format(" -webkit-transform: scale(1)  translate({0}px,{0}px) rotate(90deg);", translation))
            Else
                StyleBuilder.AppendLine(String.Format(" -webkit-transform: scale(1)  translate({0}px,{0}px) rotate(-90deg);", -translation))
            End If
        End If

        StyleBuilder.AppendLine("}")
        StyleBuilder.AppendLine()


        ' The body rule is frozen here; font-face CSS and zone styles are appended to this string
        ' later.
        StyleOutString = StyleBuilder.ToString()
        ' The background div is always wd.Width by wd.Height at 0,0. The image is renamed to
        ' baseName plus its bare file name with no separator, so "kiosk" and "bg.jpg" become
        ' "kioskbg.jpg", and GenerateWebSite writes it under that name.
        If LC.BackgroundImage.FileName.Length <> 0 Then
            'html code for background image in the zone
            'background-image:url(1920_1080_bg_1.jpg); background-repeat:no-repeat;
            Dim bgHTML As String = "    <div style=""width:$WIDTH$px; height:$HEIGHT$px; $BACKGROUND_STYLE$ top: $TOPY$px; left: $LEFTX$px; position: absolute;"">" & vbCrLf & "    </div>" & vbCrLf
            ' Replace takes strings, so the Integer values are converted implicitly by Visual
            ' Basic.
            bgHTML = bgHTML.Replace("$WIDTH$", wd.Width)
            bgHTML = bgHTML.Replace("$HEIGHT$", wd.Height)
            bgHTML = bgHTML.Replace("$TOPY$", 0)
            bgHTML = bgHTML.Replace("$LEFTX$", 0)

            Dim bgPathAndFN As String = ""
            Dim bgStyle As String = ""
            bgPathAndFN = wd.baseName & System.IO.Path.GetFileName(LC.BackgroundImage.FileName)
            If LC.BackgroundTileMode = False Then
                bgStyle = "background-image:url(" & bgPathAndFN & "); background-repeat:no-repeat;"
                bgHTML = bgHTML.Replace("$BACKGROUND_STYLE$", bgStyle)
                BodyOutString = BodyOutString & bgHTML
                ' An untiled background is scaled to exactly the website size. The height argument
                ' comes before the width here, matching the order CreateResizableImageWebFile is
                ' called with throughout this method.
                Dim webFilebg = WebFile.CreateResizableImageWebFile(LC.BackgroundImage.FileName, bgPathAndFN, wd.Height, wd.Width, ResizingOptions.ResizeToFit)
                additionalFileList.Add(webFilebg)
            Else
                ' A scaled tile is both resized on disk to BackgroundTileSize and given the same
                ' background-size in CSS, so the browser repeats it at that size.
                If LC.BackgroundTileScale Then
                    'scaling image
                    'background-image:url(1920_1080_bg_1.jpg); background-repeat:no-repeat;	background-size: 960px 540px;
                    bgStyle = String.Format("background-image:url({0}); background-repeat:repeat; background-size: {1}px {2}px;", bgPathAndFN, LC.BackgroundTileSize.Width, LC.BackgroundTileSize.Height)
                    Dim webFilebg = WebFile.CreateResizableImageWebFile(LC.BackgroundImage.FileName, bgPathAndFN, LC.BackgroundTileSize.Height, LC.BackgroundTileSize.Width, ResizingOptions.ResizeToFit)
                    additionalFileList.Add(webFilebg)

                Else
                    'not scaling image
                    bgStyle = String.Format("background-image:url({0}); background-repeat:repeat;", bgPathAndFN)
                    ' An unscaled tile is copied unchanged and repeated at its natural size.
                    Dim webFilebg = WebFile.CreateWebFile(LC.BackgroundImage.FileName, bgPathAndFN)
                    additionalFileList.Add(webFilebg)
                End If
                bgHTML = bgHTML.Replace("$BACKGROUND_STYLE$", bgStyle)
                BodyOutString = BodyOutString & bgHTML


            End If

        End If

        'processFontFaceDefs
        If wd.UseFontFace Then
            ' Font faces are emitted only for the MP700, normal and Android types. Each definition
            ' adds its CSS3 rule to the styles and copies its font file out under its bare file
            ' name.
            If wd.wsType = WebSiteTypes.WEBSITE_MP700 OrElse wd.wsType = WebSiteTypes.WEBSITE_NORMAL OrElse wd.wsType = WebSiteTypes.WEBSITE_ANDROID Then
                For Each ff In LC.FontFaceDefs
                    StyleOutString = StyleOutString & ff.CreateCSS3Code("")
                    StyleOutString = StyleOutString & vbCrLf
                    Dim wf As WebFile = WebFile.CreateWebFile(ff.FontFile, System.IO.Path.GetFileName(ff.FontFile))
                    additionalFileList.Add(wf)
                Next

            End If

        End If
        ' Counts only the zones that pass the interface check, so numbering skips unsupported
        ' zones; the third supported zone of base "kiosk" becomes "kioskz3".
        Dim ZoneCount As Integer = 1
        For Each LZ As LayoutZone In LC.LayoutZones


            'if the zone is not supported, then skip it
            If IsNothing(LZ.GetType.GetInterface("IWebsiteCreator")) Then
                Continue For
            End If

            ' Video zones are drawn as in landscape mode. In portrait mode their corner is moved
            ' and their size swapped so that the body rotation above puts them back in place. The
            ' zone's LeftX, TopY, Width, Height and BackgroundColor are overwritten on the canvas
            ' object itself.
            If LC.PortraitMode AndAlso TypeOf LZ Is LZVideoMP700 Then
                'In the case of video in MP700 we need to offset it's position
                Dim vid As LZVideoMP700 = DirectCast(LZ, LZVideoMP700)

                'the frame video is drawn as though it is landscape mode
                'we need to position it so when it is rotated it will be in
                'the correct position.

                Dim left As Double = Convert.ToDouble(vid.LeftX)
                ' TopY is negated so the rotation maths works with y increasing upwards, and it is
                ' negated back when the result is stored.
                Dim top As Double = Convert.ToDouble(-vid.TopY)


                'translate the frame to compensate for the move the window
                'back to the original location
                Dim translation As Double = Convert.ToDouble(LC.CanvasHeight - LC.CanvasWidth) / 2.0
                ' The same half-difference used in the body transform, unrounded here, is added to
                ' both coordinates to match the translated frame.
                left = left + translation
                top = top + translation

                ' The corner that becomes the top-left after rotation differs by direction:
                ' clockwise takes the bottom-left, with top moved down by the height, and
                ' counter-clockwise takes the top-right, with left moved right by the width.
                If LC.RotationClockwise = True Then
                    'adjust y for corner of window
                    top = top - Convert.ToDouble(vid.Height)

                    'need to rotate midpoint of frame and window
                    rotate90(LC.RotationClockwise, left, top, Convert.ToDouble(LC.CanvasWidth / 2.0) + translation, -Convert.ToDouble(LC.CanvasHeight) / 2.0 + translation)

                Else
                    'counter clock wise canvas rotation
                    'adjust x for cornr of window
                    left = left + Convert.ToDouble(vid.Width)

                    'need to rotate midpoint of frame and window
                    rotate90(LC.RotationClockwise, left, top, Convert.ToDouble(LC.CanvasWidth / 2.0) + translation, -Convert.ToDouble(LC.CanvasHeight) / 2.0 + translation)
                End If

                'set new values
                vid.LeftX = CType(Math.Round(left, 0), Integer)
                ' The rotated y is negated back to screen coordinates and rounded to whole pixels.
                vid.TopY = CType(Math.Round(-top), Integer)

                Dim tmpWidth As Integer = vid.Width
                Dim tmpHeight As Integer = vid.Height
                ' A quarter turn swaps the zone's extent, so width and height are exchanged.
                vid.Height = tmpWidth
                vid.Width = tmpHeight

                'need to update background color for dialog mode, since in mp750 we need to have it transparent
                'so we can stack the various background layers on top of each other
                vid.BackgroundColor = New LayoutColor(Drawing.Color.Transparent)
            End If


            Dim IWC As IWebsiteCreator = DirectCast(LZ, IWebsiteCreator)
            Dim ZoneFunctionName As String = ""
            ' With baseName "kiosk", PageName "home" and zone "clock", names come out as
            ' "kiosk_home_clock", or "kiosk_home_setA_clock" with ZoneSetClass "setA", or
            ' "kiosk_tpl_clock" for a template zone with TemplateName "tpl". Without a PageName
            ' they become "tpl_clock", "kiosk_setA_clock" and "kiosk_clock".
            If wd.UseZoneName Then
                'zone name will be "baseplayername" underscore zonename
                If wd.PageName.Length <> 0 Then
                    If LZ.IsTemplate Then
                        ZoneFunctionName = String.Format("{0}_{1}_{2}", wd.baseName, wd.TemplateName, LZ.Name)
                    ElseIf LZ.ZoneSetClass.Length <> 0 Then
                        ZoneFunctionName = String.Format("{0}_{1}_{2}_{3}", wd.baseName, wd.PageName, LZ.ZoneSetClass, LZ.Name)
                    Else
                        ZoneFunctionName = String.Format("{0}_{1}_{2}", wd.baseName, wd.PageName, LZ.Name)
                    End If
                Else
                    If LZ.IsTemplate Then
                        ZoneFunctionName = String.Format("{0}_{1}", wd.TemplateName, LZ.Name)
                    ElseIf LZ.ZoneSetClass.Length <> 0 Then
                        ZoneFunctionName = String.Format("{0}_{1}_{2}", wd.baseName, LZ.ZoneSetClass, LZ.Name)
                    Else
                        ZoneFunctionName = String.Format("{0}_{1}", wd.baseName, LZ.Name)
                    End If
                End If
            Else
                If LZ.IsTemplate Then
                    ' Without zone names, a template zone takes TemplateName plus "z" and the
                    ' running count, for example "tplz2", and other zones take baseName, for
                    ' example "kioskz2".
                    ZoneFunctionName = wd.TemplateName + "z" & ZoneCount
                Else
                    ZoneFunctionName = wd.baseName + "z" & ZoneCount
                End If

            End If
            ZoneCount = ZoneCount + 1
            Dim isInEditMode As Boolean = False

            ' EditModeAllZones puts every zone in edit mode. Otherwise only zones whose Name
            ' appears in EditModeZones are in edit mode, with an exact, case-sensitive match.
            If wd.EditModeAllZones Then
                isInEditMode = True
            ElseIf wd.EditModeZones.Count <> 0 AndAlso wd.EditModeZones.Contains(LZ.Name) Then
                isInEditMode = True
            End If

            ' The zone returns its CSS, its HTML fragment, its JavaScript components and the files
            ' it needs; the pieces are gathered in zone order.
            Dim wsComp As WebsiteComponents = IWC.CreateWebsiteComponents(wd.wsType, wd.BrowserOptions, ourCC, ZoneFunctionName, isInEditMode)

            StylesOutString = wsComp.styles
            If StylesOutString.Length <> 0 Then

                StyleOutString = StyleOutString + StylesOutString + vbCrLf
            End If


            Dim sectionHTML As String = wsComp.htmlText
            If sectionHTML.Length <> 0 Then
                BodyOutString = BodyOutString + sectionHTML

            End If

            JSCList.AddRange(wsComp.JSComponents)


            ' Files needed by template zones are not added to the output list; only their styles,
            ' HTML and script are used.
            If Not LZ.IsTemplate Then
                additionalFileList.AddRange(wsComp.AdditionalFiles)
            End If

        Next

        'process layout canvas dynamic data, inactivity timer, and action lists


        If LC.enableDynamicData Then
            'add js required to process the xml packets
            'and have the results pushed out to the various zones
            Dim foundAtLeastOneDynamicData As Boolean = False
            ' The dynamic data setup is added only if some zone produced a JSCDynamicData
            ' component, even when the canvas enables dynamic data.
            For Each jsc As JSComponent In JSCList
                If TypeOf (jsc) Is JSCDynamicData Then
                    foundAtLeastOneDynamicData = True
                End If
            Next
            If foundAtLeastOneDynamicData Then
                Dim bd As New Text.StringBuilder
                Dim initCode = New JSCJQueryDocReadyCode()
                ' This runs at document ready and parses __jsonstr, which is declared in the
                ' function block built just below, so both parts must be emitted together.
                bd.AppendLine("var ds = new _data_set_process(JSON.parse(__jsonstr));")
                bd.AppendLine("ds.kickstart();")
                initCode.SetCode(bd.ToString())
                JSCList.Add(initCode)

                Dim dynCode As New JSCFunctions
                bd.Clear()
                Dim jsondata As String = LC.dynamicData.ConvertToJSONArray()
                ' The doubled braces in the format produce literal braces, so interval 5 gives var
                ' __jsonstr = '{"interval":5,"data":[...]}' with the converted array in place of
                ' the dots, inside single quotes.
                bd.AppendLine(String.Format("var __jsonstr = '{{""interval"":{0},""data"":{1}}}';", LC.dynamicDataInterval, jsondata))
                dynCode.AppendCode(bd.ToString())
                Dim jsformat As String = "dynamic_data_js.txt"
                Dim unusedError As String = ""
                Dim functext = EmbeddedResource.GetFile(jsformat, unusedError)
                dynCode.AppendCode(functext)
                JSCList.Add(dynCode)
                JSCInfo.jquery_required = True

            End If
        End If

        If LC.enableInactivityTimer Then
            'only add code if at least one action is placed in the inactivitytimerlist
            If LC.InactivityTimeoutActionList.Count <> 0 Then
                ' Start mode "page" resets the timer at document ready. With "manual" the
                ' buttonStartInactivityTimer flag is false, and every other mode sets it true.
                If LC.inactivityStartMode = "page" Then
                    ' if we are starting at page start, we need to add
                    ' a jquery call to alert us to page start
                    Dim bdStart As New Text.StringBuilder
                    Dim initCode = New JSCJQueryDocReadyCode()
                    bdStart.AppendLine("    resetInactivityTimer();")
                    initCode.SetCode(bdStart.ToString())
                    JSCList.Add(initCode)

                End If
                Dim inactCode As New JSCFunctions
                Dim bd As New Text.StringBuilder
                If LC.inactivityStartMode = "manual" Then
                    bd.AppendLine("var buttonStartInactivityTimer = false;")
                Else
                    bd.AppendLine("var buttonStartInactivityTimer = true;")
                End If

                ' process every action into one function and add it to the list
                bd.AppendLine("function resetTimerExpired() {")
                ' Every timeout action becomes one line of resetTimerExpired, and each action's
                ' own JavaScript components are added to the list too.
                For Each act As LayoutClickAction In LC.InactivityTimeoutActionList
                    bd.AppendLine("    " & act.CreateOnClickCode())
                    JSCList.AddRange(act.GetJSComponents)
                Next
                bd.AppendLine("};")
                bd.AppendLine()
                inactCode.AppendCode(bd.ToString())
                Dim jsformat As String = "inactivity_js.txt"
                Dim unusedError As String = ""
                Dim functext = EmbeddedResource.GetFile(jsformat, unusedError)

                ' The duration is in seconds and the script expects milliseconds, so 30 becomes
                ' 30000 in place of $TIMEOUT$.
                Dim ts As Integer = LC.inactivityTimerDuration * 1000
                functext = functext.Replace("$TIMEOUT$", ts.ToString)
                inactCode.AppendCode(functext)
                JSCList.Add(inactCode)
                JSCInfo.jquery_required = True
            End If
        End If

        ' The click, end-of-file and external end-of-file lists share one document-ready block.
        ' The end-of-file handler code is placed first, then the external handler, then the click
        ' code.
        If LC.ActionList.Count <> 0 OrElse LC.EOFActionList.Count <> 0 OrElse
            LC.ExternalEOFActionList.Count <> 0 Then

            'add jquery code if there are click events and action lists
            Dim clearEOFHandler As Boolean = False
            Dim jc = New JSCJQueryDocReadyCode()
            Dim sb As New System.Text.StringBuilder()
            'process the click events
            If LC.ActionList.Count <> 0 Then
                For Each act As LayoutClickAction In LC.ActionList
                    sb.AppendLine("    " & act.CreateOnClickCode())
                    JSCList.AddRange(act.GetJSComponents)

                    'for now we set this true if we have a click event that
                    'that starts video. If there are ever other events we use
                    'the eof timer for, well need to update this function
                    'to return multiple values for the different actions to know on.
                    If act.ClearEOFHandler Then clearEOFHandler = True
                Next
            End If

            'process the end of file list, and external eof lists
            'we are forcing EOF list to come before the ExternalEOF list, always.
            'since SSP does not have a concept of ExternalEOF list.
            Dim sb_eof As New System.Text.StringBuilder()
            If LC.EOFActionList.Count > 0 Then
                ' The handler is stored in a global and also made the current handler, so code
                ' elsewhere can clear it and later restore it from the global.
                sb_eof.AppendLine("    gDorsatiaEOFHandler = function() {")
                For Each act As LayoutClickAction In LC.EOFActionList
                    sb_eof.AppendLine("    " & act.CreateOnClickCode())
                    JSCList.AddRange(act.GetJSComponents)
                Next
                sb_eof.AppendLine("    };")
                sb_eof.AppendLine("    dorsatiaEOFHandler = gDorsatiaEOFHandler;")
                ' This marker adds nothing itself; CreateJSCode uses it to declare the handler
                ' variables and insert the end-of-file script.
                JSCList.Add(New JSCEofHandler())
            ElseIf clearEOFHandler Then
                sb_eof.AppendLine("    dorsatiaEOFHandler = gDorsatiaEOFHandler;")
            End If
            If LC.ExternalEOFActionList.Count > 0 Then
                sb_eof.AppendLine("    gDorsatiaExternalEOFHandler = function() {")
                For Each act As LayoutClickAction In LC.ExternalEOFActionList
                    sb_eof.AppendLine("    " & act.CreateOnClickCode())
                    JSCList.AddRange(act.GetJSComponents)
                Next
                sb_eof.AppendLine("    };")
                sb_eof.AppendLine("    dorsatiaExternalEOFHandler = gDorsatiaExternalEOFHandler;")
                JSCList.Add(New JSCExternalEofHandler())
            ElseIf clearEOFHandler Then
                sb_eof.AppendLine("    dorsatiaExternalEOFHandler = gDorsatiaExternalEOFHandler;")
            End If
            'set all the code into the document ready code
            sb_eof.Append(sb)
            jc.SetCode(sb_eof.ToString())
            JSCList.Add(jc)


        End If

        'handle page scaling options
        If wd.LayoutOption = WebsiteCreator.WebsiteLayoutOptions.SCALE_TO_BROWSER OrElse
            wd.LayoutOption = WebsiteCreator.WebsiteLayoutOptions.SCALE_TO_BROWSER_MAINTAIN_RATIO Then

            Dim autoScaleJSText As String
            Dim outputText As String
            Dim jsformat As String = "autoscale_js.txt"
            Dim unusedError As String = ""
            autoScaleJSText = EmbeddedResource.GetFile(jsformat, unusedError)
            Dim initCode = New JSCInitCode()
            outputText = autoScaleJSText.Replace("$WIDTH$", wd.Width)
            outputText = outputText.Replace("$HEIGHT$", wd.Height)

            If (wd.LayoutOption = WebsiteLayoutOptions.SCALE_TO_BROWSER) Then
                outputText = outputText.Replace("$MAINTAIN_RATIO$", "false")
            Else
                outputText = outputText.Replace("$MAINTAIN_RATIO$", "true")
            End If

            initCode.SetCode(outputText)
            JSCList.Add(initCode)

        ElseIf wd.LayoutOption = WebsiteCreator.WebsiteLayoutOptions.SCALE_TO_BROWSER_AUTO_RESIZE OrElse
            wd.LayoutOption = WebsiteCreator.WebsiteLayoutOptions.SCALE_TO_BROWSER_MAINTAIN_RATIO_AUTO_RESIZE Then

            ' The auto-resize options wrap the same script in doResize(), which is called once
            ' from loadPage and again on every jQuery window resize event.
            Dim autoResizeScaleJSText As New System.Text.StringBuilder
            Dim outputText As String
            autoResizeScaleJSText.AppendLine("function doResize() {")

            Dim jsformat As String = "autoscale_js.txt"
            Dim unusedError As String = ""
            outputText = EmbeddedResource.GetFile(jsformat, unusedError)

            Dim CodeClass = New JSCFunctions()
            outputText = outputText.Replace("$WIDTH$", wd.Width)
            outputText = outputText.Replace("$HEIGHT$", wd.Height)

            If (wd.LayoutOption = WebsiteLayoutOptions.SCALE_TO_BROWSER_AUTO_RESIZE) Then
                outputText = outputText.Replace("$MAINTAIN_RATIO$", "false")
            Else
                outputText = outputText.Replace("$MAINTAIN_RATIO$", "true")
            End If
            autoResizeScaleJSText.Append(outputText)
            autoResizeScaleJSText.AppendLine("}")
            CodeClass.SetCode(autoResizeScaleJSText.ToString())
            JSCList.Add(CodeClass)

            Dim initCode = New JSCInitCode()
            initCode.SetCode("  doResize();" + vbCrLf)
            JSCList.Add(initCode)

            Dim jc As New JSCJQueryDocReadyCode()
            autoResizeScaleJSText.Clear()
            autoResizeScaleJSText.AppendLine("  $( window ).resize(function() {")
            autoResizeScaleJSText.AppendLine("    doResize();")
            autoResizeScaleJSText.AppendLine("  });")
            jc.SetCode(autoResizeScaleJSText.ToString())
            JSCList.Add(jc)
            JSCInfo.jquery_required = True
        End If


        ' Must run after every component has been gathered and before the code below, because it
        ' sets the JSCInfo flags that the zone-set, onload and include steps read.
        JSTotalComponentList = JSTotalComponentList & CreateJSCode(JSCList, JSCInfo)

        ' zoneSetArray lists the distinct non-empty ZoneSetClass values in zone order, so classes
        ' "a", "b", "a" give ['a','b']. zoneSetHideAll hides every element carrying one of those
        ' classes.
        If JSCInfo.zoneSetCommandsRequired Then
            Dim sb As New System.Text.StringBuilder()
            sb.Append("var zoneSetArray=[")
            Dim firstZoneSetClass As Boolean = True
            Dim zoneSetArray As New List(Of String)
            For Each lz As LayoutZone In LC.LayoutZones
                ' Every zone on the canvas is scanned here, including zones skipped earlier for
                ' lacking IWebsiteCreator.
                If lz.ZoneSetClass = String.Empty Then
                    Continue For
                End If
                If zoneSetArray.Contains(lz.ZoneSetClass) = False Then
                    If firstZoneSetClass = False Then
                        sb.Append($",'{lz.ZoneSetClass}'")
                    Else
                        firstZoneSetClass = False
                        sb.Append($"'{lz.ZoneSetClass}'")
                    End If
                    zoneSetArray.Add(lz.ZoneSetClass)
                End If
            Next
            sb.AppendLine("];")
            sb.AppendLine(" function zoneSetHideAll(){")
            sb.AppendLine("  for(i=0;i<zoneSetArray.length;i++) {")
            sb.AppendLine("  $("".""+zoneSetArray[i]).hide();")
            sb.AppendLine("  }")
            sb.AppendLine(" }")
            JSTotalComponentList = JSTotalComponentList & vbCrLf
            JSTotalComponentList = JSTotalComponentList + sb.ToString()


        End If

        Dim onloadline As String = ""
        If JSCInfo.onloadRequired Then
            onloadline = onloadline & " onload='loadPage();'"
        End If
        If JSCInfo.onunloadRequired Then
            onloadline = onloadline & " onunload='unloadPage();'"
        End If

        Dim wholeHTML As String = ""
        ' Only the horizontally centred option uses the website template and fills $CANVAS_WIDTH$;
        ' the other template instead takes the left and top margins from wd.
        If wd.LayoutOption = WebsiteLayoutOptions.HORIZONTALLY_CENTERED_WEBPAGE Then
            Dim unusedError As String = ""

            wholeHTML = EmbeddedResource.GetFile("base_html_website.txt", unusedError)

            wholeHTML = wholeHTML.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(LC.CanvasName))
            wholeHTML = wholeHTML.Replace("$MYTITLE$", wd.HtmlTitle)

            wholeHTML = wholeHTML.Replace("$INSERTED_STYLES$", StyleOutString)
            wholeHTML = wholeHTML.Replace("$INSERTED_JAVASCRIPT$", JSTotalComponentList)
            wholeHTML = wholeHTML.Replace("$BODY_ATTRIBUTES$", onloadline)
            wholeHTML = wholeHTML.Replace("$INSERTED_ZONES$", BodyOutString)
            wholeHTML = wholeHTML.Replace("$CANVAS_WIDTH$", String.Format("{0}px;", wd.Width))
            wholeHTML = wholeHTML.Replace("$INSERTED_HEADER_ELEMENTS$", LC.AdditionalHeaderText)

        Else
            Dim unusedError As String = ""
            wholeHTML = EmbeddedResource.GetFile("base_html_MP700.txt", unusedError)
            wholeHTML = wholeHTML.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(LC.CanvasName))
            wholeHTML = wholeHTML.Replace("$MYTITLE$", wd.HtmlTitle)

            wholeHTML = wholeHTML.Replace("$INSERTED_STYLES$", StyleOutString)
            wholeHTML = wholeHTML.Replace("$INSERTED_JAVASCRIPT$", JSTotalComponentList)
            wholeHTML = wholeHTML.Replace("$BODY_ATTRIBUTES$", onloadline)
            wholeHTML = wholeHTML.Replace("$LEFTMARGIN$", wd.LeftXOffset)
            wholeHTML = wholeHTML.Replace("$TOPMARGIN$", wd.TopYOffset)
            wholeHTML = wholeHTML.Replace("$INSERTED_ZONES$", BodyOutString)
            wholeHTML = wholeHTML.Replace("$INSERTED_HEADER_ELEMENTS$", LC.AdditionalHeaderText)
        End If
        ' Each embedded script and stylesheet is added as a text file under its resource name plus
        ' a tag, and images are added as byte streams with no tag. All the tags replace
        ' $INSERTED_SCRIPTS$ last, so template text that contains that marker earlier is also
        ' filled.
        Dim scriptsInclude As String = ""
        If JSCInfo.jquery_required Then
            Dim jqueryFN As String = "jquery-1.10.2.min.js"
            Dim unusedError As String = ""
            Dim jqueryscript = EmbeddedResource.GetFile(jqueryFN, unusedError)
            additionalFileList.Add(WebFile.CreateStringDataWebFile(jqueryFN, jqueryscript))
            scriptsInclude = scriptsInclude + String.Format("<script type=""text/javascript"" src=""{0}""></script>{1}", jqueryFN, vbCrLf)
        End If
        For Each fn In JSCInfo.externalScripts
            Dim unusedError As String = ""
            Dim jsscript = EmbeddedResource.GetFile(fn, unusedError)
            additionalFileList.Add(WebFile.CreateStringDataWebFile(fn, jsscript))
            scriptsInclude = scriptsInclude + String.Format("<script type=""text/javascript"" src=""{0}""></script>{1}", fn, vbCrLf)
        Next
        For Each fn In JSCInfo.externalCSS
            Dim unusedError As String = ""
            Dim cssscript = EmbeddedResource.GetFile(fn, unusedError)
            additionalFileList.Add(WebFile.CreateStringDataWebFile(fn, cssscript))
            scriptsInclude = scriptsInclude + String.Format("<link rel=""stylesheet"" href=""{0}""/>{1}", fn, vbCrLf)
        Next
        For Each fn In JSCInfo.externalImages
            Dim unusedError As String = ""
            Dim imgbytes() As Byte = EmbeddedResource.GetByteArray(fn, unusedError)
            Dim wf As WebFile = WebFile.CreateStreamWebFile(fn, imgbytes)
            additionalFileList.Add(wf)
        Next
        If JSCInfo.additionalFiles.Count <> 0 Then
            additionalFileList.AddRange(JSCInfo.additionalFiles)
        End If
        wholeHTML = wholeHTML.Replace("$INSERTED_SCRIPTS$", scriptsInclude)
        Return wholeHTML

    End Function

    ''' <summary>
    ''' Sorts the components into sections and returns the script in this order: variables,
    ''' end-of-file globals, request chain, date sync, functions, loadPage, unloadPage,
    ''' document-ready block, processDynamicData. Tests run in order, so a component matched by an
    ''' earlier ComponentType test never reaches the type checks below. The result flags go into
    ''' createInfo.
    ''' </summary>
    Private Function CreateJSCode(ByVal jsList As List(Of JSComponent), ByRef createInfo As JSCodeCreateInfo) As String
        Dim JSTotalComponentList As String = ""
        Dim JSVariables As String = ""
        Dim JSFunctions As String = ""
        Dim JSJQUERYStart As String = ""
        Dim JSInitcode As String = ""
        Dim JSUnloadComponents As String = ""
        Dim JSJQUERYEnd As String = ""
        Dim JSDynamicData As String = ""
        Dim needXMLRequestChain As Boolean = False
        Dim needDateTimeSync As Boolean = False
        Dim dateTimeSyncFunctionCalls As String = ""
        Dim foundEOFHandler = False
        Dim foundExternalEOFHandler = False
        Dim InitScript As String

        For Each jc In jsList
            If jc.ComponentType = JSComponent.jscType.jsc_variable Then
                JSVariables = JSVariables + jc.MakeJSCode
            ElseIf jc.ComponentType = JSComponent.jscType.jsc_xml_request_chain Then
                needXMLRequestChain = True
            ElseIf jc.ComponentType = JSComponent.jscType.jsc_function Then
                JSFunctions = JSFunctions + jc.MakeJSCode
            ElseIf jc.ComponentType = JSComponent.jscType.jsc_timer Then

                ' Timer code goes into loadPage ahead of the plain init code.
                JSJQUERYStart = JSJQUERYStart + jc.MakeJSCode
            ElseIf jc.ComponentType = JSComponent.jscType.jsc_init_code Then
                JSInitcode = JSInitcode + jc.MakeJSCode
            ElseIf jc.ComponentType = JSComponent.jscType.jsc_unload_code Then
                JSUnloadComponents = JSUnloadComponents + jc.MakeJSCode
            ElseIf TypeOf jc Is JSCJQueryDocReadyCode Then
                JSJQUERYEnd = JSJQUERYEnd + jc.MakeJSCode
                createInfo.jquery_required = True
            ElseIf TypeOf (jc) Is JSCJQueryPlugin Then

                Dim jqjc = DirectCast(jc, JSCJQueryPlugin)
                ' Scripts and stylesheets are recorded once per name however many plugins ask for
                ' them; empty names are ignored.
                If jqjc.ExternalScript.Length <> 0 AndAlso createInfo.externalScripts.Contains(jqjc.ExternalScript) = False Then
                    createInfo.externalScripts.Add(jqjc.ExternalScript)
                End If
                If jqjc.ExternalCSS.Length <> 0 AndAlso createInfo.externalCSS.Contains(jqjc.ExternalCSS) = False Then
                    createInfo.externalCSS.Add(jqjc.ExternalCSS)
                End If
                For Each im In jqjc.ExternalImages
                    If createInfo.externalImages.Contains(im) = False Then
                        createInfo.externalImages.Add(im)
                    End If
                Next
                createInfo.jquery_required = True
            ElseIf TypeOf jc Is JSCJQuery Then
                createInfo.jquery_required = True
            ElseIf TypeOf jc Is JSCDateTimeSync Then
                needDateTimeSync = True
                ' Each sync component adds a call such as "updateClock(timedata);" that replaces
                ' $FUNCTIONS_TO_CALL$ in the sync template.
                dateTimeSyncFunctionCalls = dateTimeSyncFunctionCalls & $"    {TryCast(jc, JSCDateTimeSync).FunctionName}(timedata);{vbCrLf}"
            ElseIf TypeOf jc Is JSCZoneSetCommands Then
                createInfo.jquery_required = True
                ' Only the first zone-set component adds the hide-all call, so it runs once at
                ' document ready whatever the number of zone sets.
                If createInfo.zoneSetCommandsRequired = False Then
                    JSJQUERYEnd = JSJQUERYEnd & $"     zoneSetHideAll();{vbCrLf}"
                    createInfo.zoneSetCommandsRequired = True
                    createInfo.jquery_required = True
                End If
            ElseIf TypeOf jc Is JSCDynamicData Then
                JSDynamicData = JSDynamicData & jc.MakeJSCode
            ElseIf TypeOf jc Is JSCEofHandler Then
                foundEOFHandler = True
            ElseIf TypeOf jc Is JSCExternalEofHandler Then
                foundExternalEOFHandler = True
            End If


        Next

        JSTotalComponentList = JSVariables
        JSTotalComponentList = JSTotalComponentList & vbCrLf
        If foundEOFHandler Then
            JSTotalComponentList = JSTotalComponentList & "var dorsatiaEOFHandler = null;"
            JSTotalComponentList = JSTotalComponentList & vbCrLf
            JSTotalComponentList = JSTotalComponentList & "var gDorsatiaEOFHandler = null;"
            JSTotalComponentList = JSTotalComponentList & vbCrLf
        End If
        If foundExternalEOFHandler Then
            JSTotalComponentList = JSTotalComponentList & "var dorsatiaExternalEOFHandler = null;"
            JSTotalComponentList = JSTotalComponentList & vbCrLf
            JSTotalComponentList = JSTotalComponentList & "var gDorsatiaExternalEOFHandler = null;"
            JSTotalComponentList = JSTotalComponentList & vbCrLf
        End If


        If needXMLRequestChain Then
            Dim unusedError As String = ""

            Dim xmlFunctions As String = EmbeddedResource.GetFile("xml_request_chain_js.txt", unusedError)
            JSTotalComponentList = JSTotalComponentList & xmlFunctions
        End If

        If needDateTimeSync Then
            Dim unusedError As String = ""
            Dim txt As String = EmbeddedResource.GetFile("date_time_sync.txt", unusedError)
            txt = txt.Replace("$FUNCTIONS_TO_CALL$", dateTimeSyncFunctionCalls)
            JSTotalComponentList = JSTotalComponentList & txt

            ' The clock sync runs once at load and then every 30000 ms (30 seconds); this also
            ' guarantees loadPage is emitted.
            JSInitcode = JSInitcode & $"    setInterval(_clock_sync,30000);{vbCrLf}"
            JSInitcode = JSInitcode & $"    _clock_sync();{vbCrLf}"

        End If

        JSTotalComponentList = JSTotalComponentList + JSFunctions
        InitScript = JSJQUERYStart & JSInitcode
        ' loadPage is written only when there is timer or init code, and only then does the body
        ' get an onload attribute.
        If InitScript.Length <> 0 Then
            JSTotalComponentList = JSTotalComponentList & "function loadPage()" & vbCrLf & "{" & vbCrLf
            JSTotalComponentList = JSTotalComponentList & InitScript
            JSTotalComponentList = JSTotalComponentList & "}" & vbCrLf
            createInfo.onloadRequired = True
        End If
        If JSUnloadComponents.Length <> 0 Then
            JSTotalComponentList = JSTotalComponentList & "function unloadPage()" & vbCrLf & "{" & vbCrLf
            JSTotalComponentList = JSTotalComponentList & JSUnloadComponents
            JSTotalComponentList = JSTotalComponentList & "}" & vbCrLf
            createInfo.onunloadRequired = True
        End If
        If JSJQUERYEnd.Length <> 0 Then
            JSTotalComponentList = JSTotalComponentList & "$(document).ready(function() {" & vbCrLf
            ' The end-of-file scripts go inside the ready block ahead of the collected ready code,
            ' which assigns the handlers they call.
            If foundEOFHandler Then
                Dim unusedError As String = ""

                Dim eofscript As String = EmbeddedResource.GetFile("eof_handler_js.txt", unusedError)
                JSTotalComponentList = JSTotalComponentList & eofscript

            End If
            If foundExternalEOFHandler Then
                Dim unusedError As String = ""

                Dim eofscript As String = EmbeddedResource.GetFile("eof_handler_external_js.txt", unusedError)
                JSTotalComponentList = JSTotalComponentList & eofscript

            End If
            JSTotalComponentList = JSTotalComponentList & JSJQUERYEnd
            JSTotalComponentList = JSTotalComponentList & "});" & vbCrLf
            createInfo.jquery_required = True
        End If
        ' Dynamic data fragments from every zone are joined into one processDynamicData(data)
        ' function.
        If JSDynamicData.Length <> 0 Then
            JSTotalComponentList = JSTotalComponentList & "function processDynamicData(data) {" & vbCrLf
            JSTotalComponentList = JSTotalComponentList & JSDynamicData
            JSTotalComponentList = JSTotalComponentList & "}" & vbCrLf
        End If


        Return JSTotalComponentList
    End Function

    ''' <summary>
    ''' Splits the canvas into a background page and an overlay page. The overlay page is built
    ''' first and added to additionalFileList as an HTML file, then the background page is built and
    ''' returned. When no zone has VideoOverlay set, it builds one ordinary page.
    ''' </summary>
    Private Function GenerateWebPageWithSharedOverlay(ByVal LC As LayoutCanvas, ByVal wd As WebsiteDef, ByRef additionalFileList As List(Of WebFile)) As String
        Dim outputtext As String
        Dim foundOverlay As Boolean = False
        'verify that we actually do have a shared overlay
        For Each LZ In LC.LayoutZones
            If LZ.VideoOverlay Then
                foundOverlay = True
                Exit For
            End If
        Next
        If foundOverlay = False Then
            outputtext = GenerateWebPage(LC, wd, additionalFileList)
            Return outputtext
        End If

        ' make 2 layout canvas objects
        ' one for the background html page
        ' and one for the overlay
        Dim background_lc As New LayoutCanvas()
        ' The background canvas takes the visual settings, the portrait rotation and the dynamic
        ' data, but not the action lists or the inactivity timer, which go only to the overlay.
        background_lc.CanvasName = LC.CanvasName
        background_lc.CanvasWidth = LC.CanvasWidth
        background_lc.CanvasHeight = LC.CanvasHeight
        background_lc.BackgroundColor = LC.BackgroundColor
        background_lc.BackgroundImage = LC.BackgroundImage
        background_lc.BackgroundImagePadding = LC.BackgroundImagePadding
        background_lc.ValidOrientations = LC.ValidOrientations
        background_lc.ResizeBGImageToFit = LC.ResizeBGImageToFit
        background_lc.FontFaceDefs = LC.FontFaceDefs
        background_lc.PortraitMode = LC.PortraitMode
        background_lc.RotationClockwise = LC.RotationClockwise
        background_lc.BackgroundTileMode = LC.BackgroundTileMode
        background_lc.BackgroundTileScale = LC.BackgroundTileScale
        background_lc.BackgroundTileSize = LC.BackgroundTileSize
        background_lc.dynamicDataInterval = LC.dynamicDataInterval
        ' Dynamic data is enabled whenever an interval is set, rather than copying
        ' enableDynamicData.
        background_lc.enableDynamicData = If(LC.dynamicDataInterval <> 0, True, False)
        background_lc.dynamicData = LC.dynamicData


        ' layout canvas for the overlay image
        Dim overlay_lc As New LayoutCanvas()
        overlay_lc.CanvasName = LC.CanvasName
        overlay_lc.CanvasWidth = LC.CanvasWidth
        overlay_lc.CanvasHeight = LC.CanvasHeight
        ' The overlay has a transparent background and no background image, so the page underneath
        ' stays visible.
        overlay_lc.BackgroundColor = LayoutColor.TransparentColor
        overlay_lc.ValidOrientations = LC.ValidOrientations
        overlay_lc.ResizeBGImageToFit = LC.ResizeBGImageToFit
        overlay_lc.FontFaceDefs = LC.FontFaceDefs
        overlay_lc.PortraitMode = LC.PortraitMode
        overlay_lc.RotationClockwise = LC.RotationClockwise
        overlay_lc.dynamicDataInterval = LC.dynamicDataInterval
        overlay_lc.enableDynamicData = If(LC.dynamicDataInterval <> 0, True, False)
        overlay_lc.dynamicData = LC.dynamicData

        ' we need to place the buttons for continuing playback, video advance 
        ' into the overlay_lc object
        overlay_lc.ActionList = LC.ActionList
        overlay_lc.EOFActionList = LC.EOFActionList
        overlay_lc.enableInactivityTimer = LC.enableInactivityTimer
        overlay_lc.InactivityTimeoutActionList = LC.InactivityTimeoutActionList
        overlay_lc.inactivityTimerDuration = LC.inactivityTimerDuration
        overlay_lc.inactivityStartMode = LC.inactivityStartMode

        'create a sharedoverlay.html page from the shared overlay object
        Dim ourOverlayHTMLFileName As String = ""
        ' Follows the main page naming with "_sol" added, for example "kiosk_home_sol.html" or
        ' "home_sol.html"; GenerateWebSite writes it beside the main page.
        If wd.PageName.Length <> 0 Then
            If WebsiteUtil.IsAndroidOrMP700(wd.wsType) Then
                ourOverlayHTMLFileName = String.Format("{0}_{1}_sol.html", wd.baseName, wd.PageName)
            ElseIf wd.wsType = WebSiteTypes.WEBSITE_NORMAL Then
                ourOverlayHTMLFileName = String.Format("{0}_sol.html", wd.PageName)
            End If
        Else
            ourOverlayHTMLFileName = String.Format("{0}_sol.html", wd.baseName)
        End If


        Dim bgLZSO As New LZSharedOverlay
        ' In portrait mode the overlay zone takes the swapped canvas size, matching the rotated
        ' body.
        If LC.PortraitMode = True Then
            bgLZSO.Width = LC.CanvasHeight
            bgLZSO.Height = LC.CanvasWidth
        Else
            bgLZSO.Width = LC.CanvasWidth
            bgLZSO.Height = LC.CanvasHeight
        End If

        bgLZSO.OverlayFileName = ourOverlayHTMLFileName
        bgLZSO.Name = "Shared Overlay"


        'separate the layout canvas object into the zones that go onto the background
        'and the zones that go onto the overlay
        For Each LZ In LC.LayoutZones
            If LZ.VideoOverlay Then
                'go into the overlay
                overlay_lc.LayoutZones.Add(LZ)
            Else
                'go into the background
                background_lc.LayoutZones.Add(LZ)
            End If
        Next

        ' Only MP700 background pages get the zone that references the overlay file; other types
        ' still get the overlay file but no reference to it from this code.
        If wd.wsType = WebSiteTypes.WEBSITE_MP700 Then
            'add a sharedoverlay to the background_lc
            background_lc.LayoutZones.Add(bgLZSO)
        End If

        'now generate the overlay webpage
        Dim bgwebpage As String
        ' The copy changes only the title, so both pages share the naming, type and layout
        ' settings.
        Dim wd2 As WebsiteDef = wd.Copy()
        wd2.baseName = wd.baseName
        wd2.PageName = wd.PageName
        wd2.HtmlTitle = "Shared Overlay"
        bgwebpage = GenerateWebPage(overlay_lc, wd2, additionalFileList)

        'add it to the additional website list
        Dim sharedOverlayWF As WebFile = WebFile.CreateStringDataWebFile(ourOverlayHTMLFileName, bgwebpage)
        additionalFileList.Add(sharedOverlayWF)

        'generate the output webpage
        outputtext = GenerateWebPage(background_lc, wd, additionalFileList)


        Return outputtext

    End Function

    ''' <summary>
    ''' Matches exactly and case-sensitively against three family names; any other name returns
    ''' False.
    ''' </summary>
    Private Function IsMP7XXBuiltInFontFamily(ByVal fontFamilyName As String)
        Dim RetVal As Boolean = False

        Select Case fontFamilyName
            Case "DejaVu Sans"
                RetVal = True
            Case "DejaVu Serif"
                RetVal = True
            Case "DejaVu Sans Mono"
                RetVal = True
        End Select

        Return RetVal

    End Function
    ' clock wise  and counter clock wise must be exact opposites
    ' getting the two different answers will help sanity cehck the code
    Private Sub rotate90(ByVal clockwise As Boolean, ByRef x As Double, ByRef y As Double, ByVal xmid As Double, ByVal ymid As Double)
        Dim newx As Double = 0
        Dim newy As Double = 0
        If clockwise = True Then
            newx = y - ymid + xmid
            newy = -(x - xmid) + ymid
        Else
            newx = -(y - ymid) + xmid
            newy = x - xmid + ymid

        End If
        x = newx
        y = newy

    End Sub
End Class
