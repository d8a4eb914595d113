''' <summary>
''' One row of the player table's group section: a group, or a player inside a group.
''' </summary>
Public Class PlayerDGVObj
    ''' <summary>
    ''' True only for rows built by CreateGroup; player rows keep the default False.
    ''' </summary>
    Public IsGroup As Boolean
    Public GroupName As String = ""
    Public Description As String = ""
    ''' <summary>
    ''' Stays -1 on group rows, because only CreateGroupedPlayer assigns an image index.
    ''' </summary>
    Public ImageIndex As Integer = -1
    Public PlayerName As String = ""
    Public MAC As String = ""
    Public IP As String = ""

    Public Shared Function CreateGroup(ByVal groupName As String, ByVal description As String) As PlayerDGVObj
        Dim o As New PlayerDGVObj
        o.IsGroup = True
        o.GroupName = groupName
        o.Description = description
        Return o
    End Function

    ''' <summary>
    ''' The player's row carries its group's name in GroupName, and Description stays empty.
    ''' </summary>
    Public Shared Function CreateGroupedPlayer(ByVal groupName As String, ByVal imageIndex As Integer, ByVal playerName As String, ByVal mac As String, ByVal ip As String) As PlayerDGVObj
        Dim o As New PlayerDGVObj
        o.GroupName = groupName
        o.ImageIndex = imageIndex
        o.PlayerName = playerName
        o.MAC = mac
        o.IP = ip
        Return o
    End Function
End Class
