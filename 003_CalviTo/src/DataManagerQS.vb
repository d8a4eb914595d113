''' <summary>
''' Holds one table wrapper per site table, all built on the database interface given to the public
''' constructor and exposed read-only.
''' </summary>
Public Class DataManagerQS
    Private objLock As New Object

#Region "Data tables"
    Private m_DTPlayerInfo As DTPlayerInfo
    Private m_DTPlaylistInfo As DTPlaylistInfo
    Private m_DTLastUpdate As DTLastUpdate
    Private m_DTPlayerState As DTPlayerState
    Private m_DTMedia As DTMedia
    Private m_DTImages As DTImages
    Private m_DTControlLog As DTControlLog
    Private m_DTTemplateInfo As DTTemplateInfo
    Private m_DTChannelInfo As DTChannelInfo
    Private m_DTButtonConfig As DTButtonConfig
    Private m_DTScheduleInfo As DTScheduleInfo
    Private m_DTMusic As DTMusic
    Private m_DTWebsiteInfo As DTWebsiteInfo
    Private m_DTScheduleInfo2 As DTScheduleInfo2
    Private m_DTKioskProjectInfo As DTKioskProjectInfo
    Private m_DTGroupInfo As DTGroupInfo
    Private m_DTGroups As DTGroups

#End Region
    Private mSiteDBI As CCMServerLib.IDBI

    ''' <summary>
    ''' Leaves every table and the database interface as Nothing, so all accessors and DBI return
    ''' Nothing for an instance built this way.
    ''' </summary>
    Protected Sub New()
    End Sub

    ''' <summary>
    ''' Stores the interface before building the tables and does not check it for Nothing; whatever
    ''' is passed, Nothing included, goes unchanged to every wrapper that takes one and is later
    ''' returned by DBI.
    ''' </summary>
    Public Sub New(ByVal siteDBI As CCMServerLib.IDBI)
        mSiteDBI = siteDBI
        Initialize(siteDBI)
    End Sub

    ''' <summary>
    ''' Builds all seventeen wrappers in one pass. Sixteen of them share the one siteDBI reference.
    ''' The creation order differs from the field order and from the fill order in FillDataTables;
    ''' no wrapper is passed another, so reordering these lines only changes construction order.
    ''' </summary>
    Private Sub Initialize(ByVal siteDBI As CCMServerLib.IDBI)
        m_DTPlayerInfo = New DTPlayerInfo(siteDBI)
        m_DTPlaylistInfo = New DTPlaylistInfo(siteDBI)
        m_DTTemplateInfo = New DTTemplateInfo(siteDBI)
        m_DTLastUpdate = New DTLastUpdate(siteDBI)
        m_DTPlayerState = New DTPlayerState(siteDBI)
        m_DTMedia = New DTMedia(siteDBI)
        ' The control log table is the only one created without the database interface.
        m_DTControlLog = New DTControlLog()
        m_DTImages = New DTImages(siteDBI)
        m_DTChannelInfo = New DTChannelInfo(siteDBI)
        m_DTButtonConfig = New DTButtonConfig(siteDBI)
        m_DTScheduleInfo = New DTScheduleInfo(siteDBI)
        m_DTMusic = New DTMusic(siteDBI)
        m_DTWebsiteInfo = New DTWebsiteInfo(siteDBI)
        m_DTScheduleInfo2 = New DTScheduleInfo2(siteDBI)
        m_DTKioskProjectInfo = New DTKioskProjectInfo(siteDBI)
        m_DTGroupInfo = New DTGroupInfo(siteDBI)
        m_DTGroups = New DTGroups(siteDBI)
    End Sub

#Region "Table accessors"
    ''' <summary>
    ''' Each accessor returns the stored field itself, with no lazy creation, so every caller shares
    ''' the one wrapper built in Initialize.
    ''' </summary>
    Public ReadOnly Property DataTablePlayerInfo() As DTPlayerInfo
        Get
            Return m_DTPlayerInfo
        End Get
    End Property

    Public ReadOnly Property DataTablePlaylistInfo() As DTPlaylistInfo
        Get
            Return m_DTPlaylistInfo
        End Get
    End Property

    Public ReadOnly Property DataTableLastUpdate() As DTLastUpdate
        Get
            Return m_DTLastUpdate
        End Get
    End Property

    Public ReadOnly Property DataTablePlayerState() As DTPlayerState
        Get
            Return m_DTPlayerState
        End Get
    End Property

    ''' <summary>
    ''' FillDataTables never fills the control log, last update or player state tables, so any
    ''' loading of these three happens outside that method.
    ''' </summary>
    Public ReadOnly Property DataTableControlLog() As DTControlLog
        Get
            Return m_DTControlLog
        End Get
    End Property

    Public ReadOnly Property DataTableMedia() As DTMedia
        Get
            Return m_DTMedia
        End Get
    End Property

    Public ReadOnly Property DataTableTemplateInfo() As DTTemplateInfo
        Get
            Return m_DTTemplateInfo
        End Get
    End Property


    Public ReadOnly Property DataTableImages() As DTImages
        Get
            Return m_DTImages
        End Get
    End Property

    Public ReadOnly Property DataTableChannelInfo() As DTChannelInfo
        Get
            Return m_DTChannelInfo
        End Get
    End Property

    Public ReadOnly Property DataTableButtonConfig() As DTButtonConfig
        Get
            Return m_DTButtonConfig
        End Get
    End Property

    Public ReadOnly Property DataTableScheduleInfo() As DTScheduleInfo
        Get
            Return m_DTScheduleInfo
        End Get
    End Property

    Public ReadOnly Property DataTableMusic() As DTMusic
        Get
            Return m_DTMusic
        End Get
    End Property

    Public ReadOnly Property DataTableWebsiteInfo() As DTWebsiteInfo
        Get
            Return m_DTWebsiteInfo
        End Get
    End Property

    Public ReadOnly Property DataTableScheduleInfo2() As DTScheduleInfo2
        Get
            Return m_DTScheduleInfo2
        End Get
    End Property

    Public ReadOnly Property DataTableKioskProjectInfo() As DTKioskProjectInfo
        Get
            Return m_DTKioskProjectInfo
        End Get
    End Property


    Public ReadOnly Property DataTableGroups() As DTGroups
        Get
            Return m_DTGroups
        End Get
    End Property

    Public ReadOnly Property DataTableGroupInfo() As DTGroupInfo
        Get
            Return m_DTGroupInfo
        End Get
    End Property
#End Region

    ''' <summary>
    ''' A plain holder: the constructor copies its two arguments into public fields that callers can
    ''' still overwrite, and no member of DataManagerQS creates one.
    ''' </summary>
    Public Class DataManagerInitResult
        Public gotError As Boolean
        Public resultMessage As String
        Public Sub New(ByVal gotErr As Boolean, ByVal result As String)
            gotError = gotErr
            resultMessage = result
        End Sub
    End Class

    ''' <summary>
    ''' Fills each table in turn and keeps going after a failure, so one call reports every table
    ''' that failed, one "Database error:" line each, ended by CrLf.
    ''' </summary>
    Public Function FillDataTables(ByRef errMessage As String) As Boolean
        ' Starts as False; it is set on both branches below before being returned.
        Dim result As Boolean

        ' One dbResult variable is passed to every Fill, so each failure text is appended right
        ' after that Fill returns, before the next call can change it.
        Dim dbResult As String = ""
        Dim strResult As String = ""

        ' The tables are filled in this fixed order, and a False from one Fill does not stop the
        ' later ones. If an instance was made with the protected constructor, this first call is
        ' made on Nothing and throws a NullReferenceException before any table is filled.
        If DataTablePlayerInfo.Fill(dbResult) = False Then
            strResult += "Database error: " & dbResult & ControlChars.CrLf
        End If
        If DataTablePlaylistInfo.Fill(dbResult) = False Then
            strResult += "Database error: " & dbResult & ControlChars.CrLf
        End If
        ' Example: if only Media fails with text "A" and Music with "B", strResult ends as
        ' "Database error: A" CrLf "Database error: B" CrLf, in fill order.
        If DataTableMedia.Fill(dbResult) = False Then
            strResult += "Database error: " & dbResult & ControlChars.CrLf
        End If

        If DataTableTemplateInfo.Fill(dbResult) = False Then
            strResult += "Database error: " & dbResult & ControlChars.CrLf
        End If

        If DataTableImages.Fill(dbResult) = False Then
            strResult += "Database error: " & dbResult & ControlChars.CrLf
        End If

        If DataTableChannelInfo.Fill(dbResult) = False Then
            strResult += "Database error: " & dbResult & ControlChars.CrLf
        End If

        If DataTableButtonConfig.Fill(dbResult) = False Then
            strResult += "Database error: " & dbResult & ControlChars.CrLf
        End If

        If DataTableScheduleInfo.Fill(dbResult) = False Then
            strResult += "Database error: " & dbResult & ControlChars.CrLf
        End If

        If DataTableMusic.Fill(dbResult) = False Then
            strResult += "Database error: " & dbResult & ControlChars.CrLf
        End If

        If DataTableWebsiteInfo.Fill(dbResult) = False Then
            strResult += "Database error: " & dbResult & ControlChars.CrLf
        End If

        If DataTableScheduleInfo2.Fill(dbResult) = False Then
            strResult += "Database error: " & dbResult & ControlChars.CrLf
        End If

        If DataTableKioskProjectInfo.Fill(dbResult) = False Then
            strResult += "Database error: " & dbResult & ControlChars.CrLf
        End If

        If DataTableGroups.Fill(dbResult) = False Then
            strResult += "Database error: " & dbResult & ControlChars.CrLf
        End If

        If DataTableGroupInfo.Fill(dbResult) = False Then
            strResult += "Database error: " & dbResult & ControlChars.CrLf
        End If

        ' Each failed Fill adds a non-empty line, so an empty string means every table loaded.
        If strResult.Length <> 0 Then
            ' errMessage is written only on this branch; on success the ByRef argument keeps
            ' whatever value the caller passed in, so callers must test the returned Boolean
            ' rather than the message.
            errMessage = strResult
            result = False
        Else
            result = True
        End If
        ' True only if every one of the fourteen Fill calls returned True.
        Return result
    End Function

    ''' <summary>
    ''' Returns the same interface reference handed to the public constructor, the one shared by
    ''' every table wrapper except the control log; it is Nothing after the protected constructor.
    ''' </summary>
    Public ReadOnly Property DBI() As CCMServerLib.IDBI
        Get
            Return mSiteDBI
        End Get
    End Property

End Class
