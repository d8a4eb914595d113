' Holds one player's details in memory: name, IP, MAC, description, type, sync state, secure
' group, playlist and existing-file list. The DataRow constructor reads these from a player-info
' row through DTPlayerInfo.GetData with fallback defaults, and turns the stored strings back into
' list objects. Edits to the properties stay in this object and are not written back to the row.
' The two ToString methods build display text from the FORMAT_ codes at the end of the class.
Option Explicit On
Option Strict On

''' <summary>
''' This is real class for player object used by player list class
''' </summary>
''' <remarks></remarks>
Public Class PlayerObj

    ''' <summary>
    ''' A blank player with empty strings, empty lists and the default display format, not linked to
    ''' any row.
    ''' </summary>
    Public Sub New()
        m_PlayerName = ""
        m_IpAddress = ""
        ToStringFormat = FORMAT_DEFAULT
        m_PLObj = New PlayListObj()
        m_ExistingObj = New ExistingListObj()
        mRow = Nothing
    End Sub

    ''' <summary>
    ''' The row this object was built from, or Nothing when it was built without one.
    ''' </summary>
    Private mRow As DataRow = Nothing

    ''' <summary>
    ''' A new DTPlayerInfo is created only to use GetData with a default for each column.
    ''' </summary>
    Public Sub New(ByVal row As DataRow)
        Dim d As DTPlayerInfo = New DTPlayerInfo()
        m_PlayerName = CStr(d.GetData(row, DTPlayerInfo.eColumns.Name, ""))
        ' The IP is read straight from index 1 with no default, so CStr only succeeds when that
        ' value is not DBNull.
        m_IpAddress = CStr(row(1))

        Dim pl As String = CStr(d.GetData(row, DTPlayerInfo.eColumns.PlayList, ""))
        ' An empty playlist string gives a new PlayListObj, so an empty value is never passed to
        ' DeSerialize. The existing list below follows the same rule.
        If pl.Length = 0 Then
            m_PLObj = New PlayListObj()
        Else
            m_PLObj = PlayListObj.DeSerialize(pl)
        End If

        m_MACAddress = CStr(d.GetData(row, DTPlayerInfo.eColumns.MACAddress, ""))
        Dim el As String = CStr(d.GetData(row, DTPlayerInfo.eColumns.Existing, ""))
        If el.Length = 0 Then
            m_ExistingObj = New ExistingListObj()
        Else
            m_ExistingObj = ExistingListObj.DeSerialize(el)
        End If

        mRow = row
        m_Description = CStr(d.GetData(row, DTPlayerInfo.eColumns.Description, ""))
        m_PlayerType = CStr(d.GetData(row, DTPlayerInfo.eColumns.PlayerType, ""))
        ' Only "Y" gives True. Any other value, including the "N" default used for a missing
        ' value, gives False.
        If CChar(d.GetData(row, DTPlayerInfo.eColumns.InSync, CChar("N"))) = "Y"c Then
            m_InSync = True
        Else
            m_InSync = False
        End If
        SecureGroup = CStr(d.GetData(row, DTPlayerInfo.eColumns.SecureGroup, ""))
    End Sub

    ''' <summary>
    ''' Sets only name, MAC and description. PlayList and ExistingList stay Nothing and
    ''' ToStringFormat stays 0 with this constructor.
    ''' </summary>
    Public Sub New(ByVal Label As String, ByVal Id As String, _
                   ByVal isBlocked As Boolean, ByVal Description As String)

        m_PlayerName = Label
        m_MACAddress = Id
        m_Description = Description

    End Sub

    Private m_ToStringFormat As Integer

    Private m_IpAddress As String = ""
    Private m_PlayerName As String = ""
    Private m_Port As Integer
    Private m_PLObj As PlayListObj
    Private m_ExistingObj As ExistingListObj

    Private m_MACAddress As String = ""
    Private m_Tag As Object
    Private m_TemplateEnabled As Boolean = False
    Private m_LayoutName As String = ""

    Private m_InSync As Boolean = False
    Private m_Description As String = ""
    Private m_PlayerType As String = ""

    Private m_SecureGroup As String = ""


    Public Property IPAddress() As String
        Get
            Return m_IpAddress
        End Get
        Set(ByVal Value As String)
            m_IpAddress = Value
        End Set
    End Property

    Public Property PlayerName() As String
        Get
            Return m_PlayerName
        End Get
        Set(ByVal Value As String)
            m_PlayerName = Value
        End Set
    End Property

    Public Property PlayList() As PlayListObj
        Get
            Return m_PLObj
        End Get
        Set(ByVal Value As PlayListObj)
            m_PLObj = Value
        End Set
    End Property

    Public Property ExistingList() As ExistingListObj
        Get
            Return m_ExistingObj
        End Get
        Set(ByVal Value As ExistingListObj)
            m_ExistingObj = Value
        End Set
    End Property


    Public Property Tag() As Object
        Get
            Return m_Tag
        End Get
        Set(ByVal Value As Object)
            m_Tag = Value
        End Set
    End Property

    Public Property MACAddress() As String
        Get
            Return m_MACAddress
        End Get
        Set(ByVal Value As String)
            m_MACAddress = Value
        End Set
    End Property

    Public Property ToStringFormat() As Integer
        Get
            Return m_ToStringFormat
        End Get
        Set(ByVal Value As Integer)
            m_ToStringFormat = Value
        End Set
    End Property

    ''' <summary>
    ''' Format 6 is passed to the overload. Format 2, or an empty name, returns the IP alone. For
    ''' example, format 1 with no name returns the IP, not an empty string.
    ''' </summary>
    Public Overrides Function ToString() As String
        If ToStringFormat = FORMAT_NAME_MAC_IP Then
            Return Me.ToString(Me.ToStringFormat)
        End If

        If ToStringFormat = FORMAT_IP_ONLY Or (m_PlayerName.Length = 0) Then
            Return IPAddress
        End If

        ' Codes 0 and FORMAT_DEFAULT share the value 0, so both end in the name-and-IP case. An
        ' unknown code also gives "name, IP", for example "Lobby, " followed by the IP.
        Select Case Me.ToStringFormat
            Case FORMAT_NAME_AND_IP '= FORMAT_DEFAULT
                Return PlayerName & ", " & Me.IPAddress
            Case FORMAT_NAME_ONLY
                Return PlayerName
            Case FORMAT_MAC_ONLY
                Return MACAddress
            Case FORMAT_MAC_NAME_ONLY
                Return MACAddress & ", " & PlayerName
            Case FORMAT_IP_MAC_NAME
                Return Me.IPAddress & ", " & MACAddress & ", " & PlayerName
            Case Else
                Return PlayerName & ", " & Me.IPAddress
        End Select

    End Function

    ''' <summary>
    ''' Unlike the overridable ToString, an empty name shows as "&lt;unnamed&gt;" instead of falling
    ''' back to the IP. IP and MAC are left-aligned in columns 18 characters wide, so a 9-character
    ''' IP is followed by 9 spaces before the name.
    ''' </summary>
    Public Overloads Function ToString(ByVal formatCode As Integer) As String
        If formatCode = FORMAT_IP_ONLY Then
            Return Me.IPAddress
        End If
        Dim s As String = PlayerName
        If m_PlayerName.Length = 0 Then s = "<unnamed>"

        Select Case formatCode
            Case FORMAT_NAME_AND_IP '= FORMAT_DEFAULT
                Return String.Format("{0,-18}", Me.IPAddress) & s
            Case FORMAT_NAME_ONLY
                Return s
            Case FORMAT_MAC_ONLY
                Return MACAddress
            Case FORMAT_MAC_NAME_ONLY
                Return MACAddress & ", " & s
            Case FORMAT_IP_MAC_NAME
                Return String.Format("{0,-18}", Me.IPAddress) & String.Format("{0,-18}", MACAddress) & s
            Case FORMAT_NAME_MAC_IP
                Return String.Format("{0}, {1}, {2}", s, MACAddress, IPAddress)
            Case Else
                Return s & ", " & Me.IPAddress
        End Select
    End Function

    Public Property TemplateName() As String
        Get
            Return m_LayoutName
        End Get
        Set(ByVal Value As String)
            m_LayoutName = Value
        End Set
    End Property

    Public Property TemplateEnabled() As Boolean
        Get
            Return m_TemplateEnabled
        End Get
        Set(ByVal Value As Boolean)
            m_TemplateEnabled = Value
        End Set
    End Property

    Public Property InSync() As Boolean
        Get
            Return m_InSync
        End Get
        Set(ByVal Value As Boolean)
            m_InSync = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return m_Description
        End Get
        Set(ByVal Value As String)
            m_Description = Value
        End Set
    End Property

    Public Property PlayerType() As String
        Get
            Return m_PlayerType
        End Get
        Set(ByVal Value As String)
            m_PlayerType = Value
        End Set
    End Property

    ''' <summary>
    ''' Always True, whatever PlayerType holds.
    ''' </summary>
    Public ReadOnly Property IsAndroid() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Property SecureGroup() As String
        Get
            Return m_SecureGroup
        End Get
        Set(ByVal Value As String)
            m_SecureGroup = Value
        End Set
    End Property

    ''' <summary>
    ''' The display codes used by both ToString methods. FORMAT_DEFAULT is the same value as
    ''' FORMAT_NAME_AND_IP.
    ''' </summary>
    Public Const FORMAT_NAME_AND_IP As Integer = 0
    Public Const FORMAT_DEFAULT As Integer = 0
    Public Const FORMAT_NAME_ONLY As Integer = 1
    Public Const FORMAT_IP_ONLY As Integer = 2
    Public Const FORMAT_MAC_ONLY As Integer = 3
    Public Const FORMAT_MAC_NAME_ONLY As Integer = 4
    Public Const FORMAT_IP_MAC_NAME As Integer = 5
    ''' <summary>
    ''' Only the ToString(formatCode) overload formats this code itself. The overridable ToString
    ''' passes it on to that overload.
    ''' </summary>
    Public Const FORMAT_NAME_MAC_IP As Integer = 6
End Class
