Imports System.IO
Imports CCMServerLib
Imports LayoutLib

''' <summary>
''' Steps every publisher shares (Load/Play, Publish, Publish Project, Load Schedule, the script
''' tool and Button Setup): resolving the media a layout uses into files and writing its playlists.
''' </summary>
Public Class PublishUtil

    ''' <summary>
    ''' Resolves each item by name (column 0) against the media, image, music or playlist table. A
    ''' video, image or music item adds its file (column 1, or the name itself when that is a file
    ''' outside the tables) to its list; a playlist adds its name to playlists and the files of its
    ''' videos, images and music to theirs. Each list gets a file once. Every name not found is
    ''' added to errors, and then the result is False.
    ''' </summary>
    Public Shared Function ProcessMediaItemList(ByVal dm As DataManagerQS, ByVal mediaItems As List(Of LayoutDesigner.MediaItem),
                                                ByVal videos As List(Of String), ByVal images As List(Of String),
                                                ByVal music As List(Of String), ByVal playlists As List(Of String),
                                                ByVal errors As List(Of String)) As Boolean
        Dim errCount As Integer = errors.Count
        For Each mi As LayoutDesigner.MediaItem In mediaItems
            Select Case mi.Type
                Case "video"
                    AddMediaFile(dm.DataTableMedia, mi.Name, videos, errors)
                Case "image"
                    AddMediaFile(dm.DataTableImages, mi.Name, images, errors)
                Case "music"
                    AddMediaFile(dm.DataTableMusic, mi.Name, music, errors)
                Case "playlist"
                    Dim dr As DataRow = dm.DataTablePlaylistInfo.Table.Rows.Find(mi.Name)
                    If IsNothing(dr) Then
                        errors.Add("Playlist not found: " & mi.Name)
                        Continue For
                    End If
                    If Not playlists.Contains(mi.Name) Then playlists.Add(mi.Name)
                    Dim plxml As String = dm.DataTablePlaylistInfo.GetData(dr, 2, "")
                    If plxml.Length = 0 Then Continue For
                    For Each pli As PlaylistItem In PlayListObj.DeSerialize(plxml).PlayList
                        If pli.Type = PlaylistItem.PlaylistItemType.pliVideo Then
                            AddMediaFile(dm.DataTableMedia, pli.FileName, videos, errors)
                        ElseIf pli.Type = PlaylistItem.PlaylistItemType.pliImage Then
                            AddMediaFile(dm.DataTableImages, pli.FileName, images, errors)
                        ElseIf pli.Type = PlaylistItem.PlaylistItemType.pliMusic Then
                            AddMediaFile(dm.DataTableMusic, pli.FileName, music, errors)
                        End If
                    Next
                Case Else
                    errors.Add(String.Format("Unknown media type {0}: {1}", mi.Type, mi.Name))
            End Select
        Next
        Return errors.Count = errCount
    End Function

    Private Shared Sub AddMediaFile(ByVal dt As CCMDataTable, ByVal name As String, ByVal files As List(Of String), ByVal errors As List(Of String))
        Dim dr As DataRow = dt.Table.Rows.Find(name)
        Dim f As String = If(IsNothing(dr), name, dt.GetData(dr, 1, ""))
        If IsNothing(dr) AndAlso Not File.Exists(f) Then
            errors.Add("Media not found: " & name)
        ElseIf Not files.Contains(f) Then
            files.Add(f)
        End If
    End Sub

    ''' <summary>
    ''' Writes each named playlist as folder\WebSafeName(name).pl, the file name the player plays
    ''' it by. A playlist not found or a file not written is added to errors, and then the result is
    ''' False.
    ''' </summary>
    Public Shared Function CreateTNETPlaylistFiles(ByVal dm As DataManagerQS, ByVal playlists As List(Of String), ByVal folder As String, ByVal errors As List(Of String)) As Boolean
        Dim errCount As Integer = errors.Count
        For Each name As String In playlists
            Dim dr As DataRow = dm.DataTablePlaylistInfo.Table.Rows.Find(name)
            If IsNothing(dr) Then
                errors.Add("Playlist not found: " & name)
                Continue For
            End If
            Dim plxml As String = dm.DataTablePlaylistInfo.GetData(dr, 2, "")
            Dim plo As PlayListObj = If(plxml.Length, PlayListObj.DeSerialize(plxml), New PlayListObj)
            Dim plFile As String = String.Format("{0}.pl", WebsiteUtil.WebSafeName(name))
            Dim err As String = ""
            If Not FileUtils.StringToFile(TNETLoader.MakeTNETPlayList(plo, 0, 0, 100, 100, False, plFile), Path.Combine(folder, plFile), err) Then
                errors.Add(String.Format("Failed to write playlist {0}: {1}", name, err))
            End If
        Next
        Return errors.Count = errCount
    End Function

    ''' <summary>
    ''' Creates the folders the publishers fill under path. err names each folder that could not be
    ''' created and stays "" when all exist.
    ''' </summary>
    Public Shared Sub MakePublishFolders(ByVal path As String, ByRef err As String)
        For Each d As String In {"Video", "Image", "Music", "Playlist", "Html", "Config"}
            Try
                Directory.CreateDirectory(IO.Path.Combine(path, d))
            Catch ex As Exception
                err &= String.Format("{0}: {1} ", d, ex.Message)
            End Try
        Next
    End Sub

End Class
