''' <summary>
''' Lets the user tick any number of layouts, playlists, videos, images, websites, music files or
''' streams by name.
''' </summary>
Public Class DialogMultiSelect

    Public Enum MediaType
        None
        Layouts
        Playlists
        Videos
        Images
        Websites
        Music
        Streams
        HTML
    End Enum

    Public Class MediaItem
        Public type As MediaType
        Public name As String
        Public Sub New(ByVal t As MediaType, ByVal n As String)
            type = t
            name = n
        End Sub
    End Class

    ''' <summary>
    ''' Lists the names of the given type and adds each one ticked to list when the user presses OK.
    ''' </summary>
    Public Shared Function RunDialog(ByVal type As MediaType, ByVal list As List(Of MediaItem)) As DialogResult
        Dim dm As DataManagerQS = Main.DataManager
        Dim dlg As New DialogMultiSelect
        dlg.Text = "Select " & type.ToString
        Dim dt As CCMServerLib.CCMDataTable = Nothing
        Select Case type
            Case MediaType.Layouts : dt = dm.DataTableTemplateInfo
            Case MediaType.Playlists : dt = dm.DataTablePlaylistInfo
            Case MediaType.Videos : dt = dm.DataTableMedia
            Case MediaType.Images : dt = dm.DataTableImages
            Case MediaType.Websites : dt = dm.DataTableWebsiteInfo
            Case MediaType.Music : dt = dm.DataTableMusic
            Case MediaType.Streams : dt = dm.DataTableChannelInfo
        End Select
        If dt IsNot Nothing Then
            For Each row As DataRow In dt.Table.Rows
                dlg.clbItems.Items.Add(dt.GetData(row, 0, ""))
            Next
        End If
        Dim res As DialogResult = dlg.ShowDialog()
        If res = DialogResult.OK Then
            For Each name As String In dlg.clbItems.CheckedItems
                list.Add(New MediaItem(type, name))
            Next
        End If
        Return res
    End Function

End Class
