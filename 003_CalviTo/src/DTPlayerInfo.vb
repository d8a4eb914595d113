''' <summary>
''' Table tbl_player_info, one row per player keyed by its MAC address. The members follow the
''' database's column order under their callers' names: SecureGroup is custom_field_1, Existing
''' existing_files, PlayList media_playlist, InSync sync, LayoutName loaded_layout, PlayListModified
''' pl_changed, LayoutChanged layout_changed.
''' </summary>
Public Class DTPlayerInfo
    Inherits CCMServerLib.CCMDataTable
    ''' <summary>
    ''' The columns are added in this enum order, so each value is its column ordinal; for example,
    ''' MACAddress is 0 and LayoutChanged is 17.
    ''' </summary>
    Public Enum eColumns
        MACAddress
        IPAddress
        player_port
        Name
        Description
        SecureGroup
        custom_field_2
        download_schedule
        content_name
        PlayerType
        Existing
        PlayList
        browser_playlist
        resolution
        InSync
        LayoutName
        PlayListModified
        LayoutChanged
    End Enum
    ''' <summary>
    ''' Both constructors pass to their own base constructor and then build the same columns in
    ''' _new, so the layout is identical with or without an IDBI.
    ''' </summary>
    Public Sub New(ByVal DBI As CCMServerLib.IDBI)
        MyBase.New(DBI)
        _new()
    End Sub
    Public Sub New()
        MyBase.New()
        _new()
    End Sub
    Private Sub _new()
        mDT.TableName = "tbl_player_info"
        mDT.Columns.Add(eColumns.MACAddress.ToString, GetType(String))
        mDT.Columns.Add(eColumns.IPAddress.ToString, GetType(String))
        ' player_port is the only column that is not a string; it is an Integer.
        mDT.Columns.Add(eColumns.player_port.ToString, GetType(Integer))
        mDT.Columns.Add(eColumns.Name.ToString, GetType(String))
        mDT.Columns.Add(eColumns.Description.ToString, GetType(String))
        mDT.Columns.Add(eColumns.SecureGroup.ToString, GetType(String))
        mDT.Columns.Add(eColumns.custom_field_2.ToString, GetType(String))
        mDT.Columns.Add(eColumns.download_schedule.ToString, GetType(String))
        mDT.Columns.Add(eColumns.content_name.ToString, GetType(String))
        mDT.Columns.Add(eColumns.PlayerType.ToString, GetType(String))
        mDT.Columns.Add(eColumns.Existing.ToString, GetType(String))
        mDT.Columns.Add(eColumns.PlayList.ToString, GetType(String))
        mDT.Columns.Add(eColumns.browser_playlist.ToString, GetType(String))
        mDT.Columns.Add(eColumns.resolution.ToString, GetType(String))
        mDT.Columns.Add(eColumns.InSync.ToString, GetType(String))
        mDT.Columns.Add(eColumns.LayoutName.ToString, GetType(String))
        mDT.Columns.Add(eColumns.PlayListModified.ToString, GetType(String))
        mDT.Columns.Add(eColumns.LayoutChanged.ToString, GetType(String))
        ' The MAC address is the primary key, so each player has at most one row.
        Dim pk(0) As DataColumn
        pk(0) = mDT.Columns(0)
        mDT.PrimaryKey = pk
    End Sub
End Class
