Imports System.IO
Imports LayoutLib
Imports Newtonsoft.Json

''' <summary>
''' Publishes a Button Setup configuration for the player into a folder: Config\kioskcfg.json, the
''' kiosk configuration the loader starts with PLAY_QS_KIOSK; the playlist files in Playlist; the
''' page of each layout in Html. The video, image and music files the player needs are added to
''' the three lists.
''' </summary>
Public Class ButtonUtil

    ''' <summary>
    ''' Button i (0 to 7) becomes gpio i and the inactivity loop the attract action, each only when
    ''' enabled and set. Every failure is added to errors, and then the result is False.
    ''' </summary>
    Public Shared Function DoPublish(ByVal bc As MP500ButtonConfiguration, ByVal folder As String, ByVal videos As List(Of String),
                                     ByVal images As List(Of String), ByVal music As List(Of String), ByVal errors As List(Of String)) As Boolean
        Dim errCount As Integer = errors.Count
        Dim err As String = ""
        PublishUtil.MakePublishFolders(folder, err)
        If err.Length Then
            errors.Add("Failed to create folders: " & err)
            Return False
        End If

        Dim cfg As New KioskJSONConfig
        cfg.name = bc.Name
        Dim items As New List(Of LayoutDesigner.MediaItem)
        Dim param As String = ""
        Dim timeout As Integer = 0
        With cfg.gpio_config
            Dim gpios() As KioskGPIOAction = { .gpio0, .gpio1, .gpio2, .gpio3, .gpio4, .gpio5, .gpio6, .gpio7}
            For i As Integer = 0 To Math.Min(gpios.Length, bc.ButtonConfigurationList.Count) - 1
                Dim b As MP500SingleButtonConfig = bc.ButtonConfigurationList(i)
                If Not b.Enabled Then Continue For
                gpios(i).action = SourceAction(bc.ButtonSourceType(i), b.SourceValue, folder, items, param, timeout, errors)
                If gpios(i).action.Length = 0 Then Continue For
                gpios(i).parameters.Add(New KioskGPIOAction.Parameter("source", param))
                gpios(i).parameters.Add(New KioskGPIOAction.Parameter("play_mode", b.PlayMode))
                gpios(i).parameters.Add(New KioskGPIOAction.Parameter("led_mode", b.LedMode))
                gpios(i).parameters.Add(New KioskGPIOAction.Parameter("transition", b.TransitionDef))
                If timeout Then gpios(i).parameters.Add(New KioskGPIOAction.Parameter("timeout", timeout.ToString()))
            Next
        End With

        If bc.IdleLoopConfiguration.Enabled Then
            cfg.setAttractAction(SourceAction(bc.IdleLoopSourceType(), bc.IdleLoopConfiguration.SourceValue, folder, items, param, timeout, errors), param)
            cfg.attract_led_state = bc.IdleLoopConfiguration.LedMode
        End If

        Dim playlists As New List(Of String)
        If PublishUtil.ProcessMediaItemList(Main.DataManager, items, videos, images, music, playlists, errors) Then
            PublishUtil.CreateTNETPlaylistFiles(Main.DataManager, playlists, Path.Combine(folder, "Playlist"), errors)
        End If

        If Not FileUtils.StringToFile(JsonConvert.SerializeObject(cfg, Formatting.Indented), Path.Combine(folder, "Config", "kioskcfg.json"), err) Then
            errors.Add("Failed to write kioskcfg.json: " & err)
        End If
        Return errors.Count = errCount
    End Function

    ''' <summary>
    ''' The action that plays one button source, with param set to the file the player plays it by
    ''' and timeout to a layout's timeout in seconds (0 for none); "" for a source not set. A
    ''' playlist+layout source publishes the layout's page into folder.
    ''' </summary>
    Private Shared Function SourceAction(ByVal type As MP500ButtonConfiguration.MP500SourceTypes, ByVal value As String, ByVal folder As String,
                                         ByVal items As List(Of LayoutDesigner.MediaItem), ByRef param As String, ByRef timeout As Integer, ByVal errors As List(Of String)) As String
        timeout = 0
        Select Case type
            Case MP500ButtonConfiguration.MP500SourceTypes.video
                items.Add(New LayoutDesigner.MediaItem("video", value))
                param = value
                Return KioskGPIOAction.GPIO_PLAY_FILE
            Case MP500ButtonConfiguration.MP500SourceTypes.playlist
                items.Add(New LayoutDesigner.MediaItem("playlist", value))
                param = String.Format("{0}.pl", WebsiteUtil.WebSafeName(value))
                Return KioskGPIOAction.GPIO_PLAY_PLAYLIST
            Case MP500ButtonConfiguration.MP500SourceTypes.playlist_layout
                Dim plName As String = "", layoutName As String = ""
                MP500ButtonConfiguration.ParsePlaylistLayoutString(value, plName, layoutName, timeout)
                Dim dr As DataRow = Main.DataManager.DataTableTemplateInfo.Table.Rows.Find(layoutName)
                If IsNothing(dr) Then
                    errors.Add("Layout not found: " & layoutName)
                    Return ""
                End If
                Dim opts As New LayoutDesigner.LayoutCanvasConversion.PublishOptionsLayout
                opts.LayoutName = layoutName
                opts.PlaylistName = If(plName.Length, String.Format("{0}.pl", WebsiteUtil.WebSafeName(plName)), "")
                opts.PublishFolder = folder
                Dim res As New LayoutDesigner.LayoutCanvasConversion.PublishResults
                Dim err As String = ""
                If Not LayoutDesigner.LayoutCanvasConversion.PublishLayout(Main.DataManager.DataTableTemplateInfo.GetData(dr, 3, ""), opts, res, err) Then
                    errors.Add(String.Format("Failed to publish layout {0}: {1}", layoutName, err))
                    Return ""
                End If
                items.AddRange(res.MediaItems)
                If plName.Length Then items.Add(New LayoutDesigner.MediaItem("playlist", plName))
                param = String.Format("{0}_config.json", WebsiteUtil.WebSafeName(layoutName))
                Return KioskGPIOAction.GPIO_PLAY_QS_LAYOUT
        End Select
        Return ""
    End Function

End Class
