''' <summary>
''' Defines tbl_playlist_info with five string columns in cIndex order. playlist_name is the primary
''' key, so names are unique, and each row also carries its media playlist, its browser playlist and
''' a preview id.
''' </summary>
Public Class DTPlaylistInfo
    Inherits CCMServerLib.CCMDataTable
    Public Enum cIndex
        playlist_name
        description
        media_playlist
        browser_playlist
        preview_id
    End Enum
    Public Sub New(ByVal DBI As CCMServerLib.IDBI)
        MyBase.New(DBI)
        mDT.TableName = "tbl_playlist_info"
        mDT.Columns.Add(cIndex.playlist_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.description.ToString, GetType(String))
        mDT.Columns.Add(cIndex.media_playlist.ToString, GetType(String))
        mDT.Columns.Add(cIndex.browser_playlist.ToString, GetType(String))
        mDT.Columns.Add(cIndex.preview_id.ToString, GetType(String))
        Dim pk(0) As DataColumn
        pk(0) = mDT.Columns(0)
        mDT.PrimaryKey = pk
    End Sub
End Class
