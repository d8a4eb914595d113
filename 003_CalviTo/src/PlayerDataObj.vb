' Keeps player records in a shared player-info table, keyed by MAC address, and turns them into
' PlayerObj, PlayListObj and ExistingListObj values. Every data method goes through dm, so SetData
' must be called on the single Instance before anything else. Each method finds a row with
' Rows.Find, changes it, and commits at once with ApplyChangesToDB. A failed commit calls
' RejectChanges, and some methods also show a dialog. Playlist, existing-list, sync, layout and
' secure-group values are stored per row, some as serialized strings and some as "Y"/"N" flags.
Option Explicit On
Option Strict On

Imports CodeProject.Dialog

Public Class PlayerDataObj

#Region "Singleton support"

    ''' <summary>
    ''' The single shared instance. It stays Nothing until Instance is first called.
    ''' </summary>
    Private Shared m_instance As PlayerDataObj

    ''' <summary>
    ''' Creates the object on the first call, and every later call returns the same object.
    ''' </summary>
    Public Shared Function Instance() As PlayerDataObj
        If (m_instance Is Nothing) Then m_instance = New PlayerDataObj()
        Return m_instance
    End Function


    '   Protected constructor to prevent instances.
    Protected Sub New()

    End Sub


#End Region

    ''' <summary>
    ''' The table wrapper every method reads and writes. It is Nothing until SetData runs, so any
    ''' lookup made before that fails with a null reference.
    ''' </summary>
    Private dm As DataManagerQS

    Public Enum AddPlayerOpt
        OVERWRITE_IF_EXISTING
        PROMPT_IF_EXISTING
        SKIP_IF_EXISTING
    End Enum

    ''' <summary>
    ''' Only stores the reference to the caller's DataManagerQS. Later changes made through either
    ''' reference affect the same object.
    ''' </summary>
    Public Sub SetData(ByRef dm As DataManagerQS)
        Me.dm = dm
    End Sub


    Public Sub Restore()

    End Sub

    Public Sub Save()


    End Sub

    ''' <summary>
    ''' Never returns Nothing. An unknown MAC gives a blank PlayerObj with empty name and IP and
    ''' empty lists, so callers cannot tell "not found" from a blank record.
    ''' </summary>
    Public Function GetPlayerObj(ByVal macAddr As String) As PlayerObj

        ' Rows.Find searches by the table's primary key, so the MAC must be that key.
        Dim dRow As DataRow = dm.DataTablePlayerInfo.Table.Rows.Find(macAddr)
        If Not IsNothing(dRow) Then
            Return New PlayerObj(dRow)
        Else
            Return New PlayerObj
        End If

    End Function

    ''' <summary>
    ''' Reads the serialized playlist that SetPlayList stores at index 11. A missing row or a null
    ''' cell gives an empty PlayListObj.
    ''' </summary>
    Public Function GetPlayListObj(ByVal macAddr As String) As PlayListObj

        Dim dRow As DataRow = dm.DataTablePlayerInfo.Table.Rows.Find(macAddr)
        If Not IsNothing(dRow) Then
            If IsDBNull(dRow(11)) = False Then
                Return PlayListObj.DeSerialize(CStr(dRow(11)))
            End If
        End If
        Return New PlayListObj

    End Function

    ''' <summary>
    ''' Returns False when the MAC already exists and Opt is not OVERWRITE_IF_EXISTING, or when a
    ''' database commit fails.
    ''' PROMPT_IF_EXISTING and SKIP_IF_EXISTING both leave the existing row untouched.
    ''' </summary>
    Public Function AddPlayer(ByVal macAddr As String, ByVal ip As String, ByVal PlayerName As String, _
                              ByVal Opt As AddPlayerOpt, ByVal SecureGroup As String) As Boolean

        ' With OVERWRITE_IF_EXISTING the old row is deleted and committed first. If the delete did
        ' not take effect, Find still returns a row and the add is abandoned with False.
        Dim dRow As DataRow = dm.DataTablePlayerInfo.Table.Rows.Find(macAddr)
        If IsNothing(dRow) = False Then
            Select Case Opt
                Case AddPlayerOpt.OVERWRITE_IF_EXISTING
                    DeletePlayer(macAddr)
                    If IsNothing(dm.DataTablePlayerInfo.Table.Rows.Find(macAddr)) = False Then
                        Return False
                    End If
                Case Else
                    Return False
            End Select
        End If

        ' Only indexes 0, 1, 3, 5 and 9 are filled here, so every other column keeps its default
        ' until a later setter writes it.
        dRow = dm.DataTablePlayerInfo.Table.NewRow()
        dRow(0) = macAddr
        dRow(1) = ip
        dRow(3) = PlayerName
        ' The player type comes from the MAC prefix alone, for example "0016e8…" gives "MP500".
        dRow(9) = PlayerTypeFromMAC(macAddr)
        dRow(5) = SecureGroup

        dm.DataTablePlayerInfo.Table.Rows.Add(dRow)
        Dim sError As String = ""
        If dm.DataTablePlayerInfo.ApplyChangesToDB(sError) = False Then
            MsgBox.Show(Main, "database error!", "")
            ' RejectChanges undoes every pending change in the table, not only this row. After an
            ' overwrite, the old row was already committed as deleted, so a failure here leaves no
            ' row for this MAC.
            dm.DataTablePlayerInfo.Table.RejectChanges()
            Return False
        End If

        Return True
    End Function


    ''' <summary>
    ''' When bStripPaths is True, only the file name is kept for each item, for example a folder
    ''' path ending in "clip.mp4" is stored as "clip.mp4". The edits are made on the result of
    ''' plo.Copy, not on plo itself.
    ''' </summary>
    Public Sub SetPlayList(ByVal macAddr As String, ByVal plo As PlayListObj, ByVal bStripPaths As Boolean)

        Dim dRow As DataRow = dm.DataTablePlayerInfo.Table.Rows.Find(macAddr)
        Dim PlayList2 As PlayListObj = Nothing
        If Not IsNothing(dRow) Then

            If bStripPaths Then
                PlayList2 = plo.Copy

                For x As Integer = 0 To (PlayList2.PlayList.Count - 1)
                    Dim p As PlaylistItem = PlayList2.PlayList(x)
                    Dim name As String = System.IO.Path.GetFileName(p.FileName)
                    p.FileName = name
                    ' Writes p back at index x so the list holds the changed item.
                    PlayList2.PlayList(x) = p
                Next
            Else
                PlayList2 = plo
            End If

            dRow(11) = (PlayList2.Serialize)
            ' Storing a playlist also sets PlayListModified to "N". GetPLandLayoutChangeStatus
            ' then reports no pending playlist change for this player.
            dm.DataTablePlayerInfo.SetData(dRow, DTPlayerInfo.eColumns.PlayListModified, CChar("N"))
            Dim sError As String = ""
            If dm.DataTablePlayerInfo.ApplyChangesToDB(sError) = False Then
                MsgBox.Show(Main, "database error!", "")
                dm.DataTablePlayerInfo.Table.RejectChanges()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Commits even when the MAC is not found. A failed commit rolls back the mark so the row is
    ''' still there, which is how AddPlayer detects a failed overwrite.
    ''' </summary>
    Public Sub DeletePlayer(ByVal macAddr As String)
        Dim dRow As DataRow = dm.DataTablePlayerInfo.Table.Rows.Find(macAddr)
        If IsNothing(dRow) = False Then
            dRow.Delete()
        End If
        Dim sError As String = ""
        If dm.DataTablePlayerInfo.ApplyChangesToDB(sError) = False Then
            MsgBox.Show(Main, "database error!", "")
            dm.DataTablePlayerInfo.Table.RejectChanges()
        End If
    End Sub

    ''' <summary>
    ''' The three fields are set through SetData on the table wrapper. An unknown MAC changes
    ''' nothing, but a commit is still attempted.
    ''' </summary>
    Public Sub UpdatePlayer(ByVal macAddr As String, ByVal PlayerName As String, ByVal IP As String, ByVal Description As String)
        Dim dRow As DataRow = dm.DataTablePlayerInfo.Table.Rows.Find(macAddr)
        If IsNothing(dRow) = False Then
            dm.DataTablePlayerInfo.SetData(dRow, DTPlayerInfo.eColumns.Name, PlayerName)
            dm.DataTablePlayerInfo.SetData(dRow, DTPlayerInfo.eColumns.IPAddress, IP)
            dm.DataTablePlayerInfo.SetData(dRow, DTPlayerInfo.eColumns.Description, Description)
        End If
        Dim sError As String = ""
        If dm.DataTablePlayerInfo.ApplyChangesToDB(sError) = False Then
            MsgBox.Show(Main, "database error!", "")
            dm.DataTablePlayerInfo.Table.RejectChanges()
        End If

    End Sub

    ''' <summary>
    ''' Builds one PlayerObj for each row currently in the table's Rows collection, in table order.
    ''' </summary>
    Public Function GetPlayerObjList() As List(Of PlayerObj)
        Dim tPL As PlayerObj
        Dim retlist As List(Of PlayerObj) = New List(Of PlayerObj)
        With (dm.DataTablePlayerInfo)
            For Each row As DataRow In .Table.Rows
                tPL = New PlayerObj(row)
                retlist.Add(tPL)
            Next
        End With
        Return retlist
    End Function

    Public Function GetPlayerCount() As Integer

        Return dm.DataTablePlayerInfo.Table.Rows.Count

    End Function

    ''' <summary>
    ''' Delete marks every row, and one commit afterwards writes all the deletions together. If it
    ''' fails, RejectChanges brings the whole table back.
    ''' </summary>
    Public Sub DeleteAllPlayers()
        For Each dr As DataRow In dm.DataTablePlayerInfo.Table.Rows
            dr.Delete()
        Next
        Dim sError As String = ""
        If dm.DataTablePlayerInfo.ApplyChangesToDB(sError) = False Then
            MsgBox.Show(Main, "database error!", "")
            dm.DataTablePlayerInfo.Table.RejectChanges()
        End If
    End Sub

    ''' <summary>
    ''' Writes the serialized list straight into index 10 and sets no sync flag. A failed commit is
    ''' rolled back without any message.
    ''' </summary>
    Public Sub SetExistingList(ByVal macAddr As String, ByVal elo As ExistingListObj)
        Dim dRow As DataRow = dm.DataTablePlayerInfo.Table.Rows.Find(macAddr)
        If IsNothing(dRow) = False Then
            Dim s As String = elo.Serialize
            dRow(10) = s
            Dim sError As String = ""
            If dm.DataTablePlayerInfo.ApplyChangesToDB(sError) = False Then
                dm.DataTablePlayerInfo.Table.RejectChanges()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Stores the existing list and sets InSync to "Y" in one commit. The error dialog here also
    ''' shows the text returned in sError.
    ''' </summary>
    Public Sub SetExistingListSync(ByVal macAddr As String, ByVal elo As ExistingListObj)
        Dim dRow As DataRow = dm.DataTablePlayerInfo.Table.Rows.Find(macAddr)
        If IsNothing(dRow) = False Then
            Dim s As String = elo.Serialize
            dm.DataTablePlayerInfo.SetData(dRow, DTPlayerInfo.eColumns.Existing, s)
            dm.DataTablePlayerInfo.SetData(dRow, DTPlayerInfo.eColumns.InSync, CChar("Y"))
            Dim sError As String = ""
            If dm.DataTablePlayerInfo.ApplyChangesToDB(sError) = False Then
                MsgBox.Show(Main, "database error!" & sError, "")
                dm.DataTablePlayerInfo.Table.RejectChanges()
            End If
        End If

    End Sub

    ''' <summary>
    ''' A missing row or a null value at index 10 gives an empty ExistingListObj, never Nothing.
    ''' </summary>
    Public Function GetExistingListObj(ByVal macaddr As String) As ExistingListObj
        Dim dRow As DataRow = dm.DataTablePlayerInfo.Table.Rows.Find(macaddr)
        If IsNothing(dRow) = False Then
            If (IsDBNull(dRow(10)) = False) Then
                Return ExistingListObj.DeSerialize(CStr(dRow(10)))
            End If
        End If
        Return New ExistingListObj

    End Function

    ''' <summary>
    ''' Removes, then re-adds, so a name and type already listed are replaced rather than listed
    ''' twice. For example, re-adding a file with a new size leaves one entry with that size.
    ''' Nothing is recorded while index 10 is still null.
    ''' </summary>
    Public Sub AddFileToExistingList(ByVal macaddr As String, ByVal FileName As String, ByVal size As Long, ByVal type As ExistingListObj.MP500FileTypes)
        Dim dRow As DataRow = dm.DataTablePlayerInfo.Table.Rows.Find(macaddr)
        If IsNothing(dRow) = False Then
            If (IsDBNull(dRow(10)) = False) Then
                Dim el As ExistingListObj = ExistingListObj.DeSerialize(CStr(dRow(10)))
                el.RemoveFile(FileName, type)
                el.AddFile(FileName, size, type)
                dm.DataTablePlayerInfo.SetData(dRow, DTPlayerInfo.eColumns.Existing, el.Serialize())
                Dim sError As String = ""
                If dm.DataTablePlayerInfo.ApplyChangesToDB(sError) = False Then
                    dm.DataTablePlayerInfo.Table.RejectChanges()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when index 14 is not null and the InSync value read through GetData is
    ''' "Y". Any other value, a missing row or a null cell gives False.
    ''' </summary>
    Public Function IsSync(ByVal macaddr As String) As Boolean
        Dim dRow As DataRow = dm.DataTablePlayerInfo.Table.Rows.Find(macaddr)
        If IsNothing(dRow) = False Then
            If IsDBNull(dRow(14)) = False Then
                If CChar(dm.DataTablePlayerInfo.GetData(dRow, DTPlayerInfo.eColumns.InSync, CChar("N"))) = "Y"c Then
                    Return True
                End If
            End If
        End If

        Return False

    End Function

    ''' <summary>
    ''' IIf chooses "Y" for True and "N" for False. A failed commit is rolled back without any
    ''' message.
    ''' </summary>
    Public Sub SetSync(ByVal macaddr As String, ByVal setval As Boolean)
        Dim dRow As DataRow = dm.DataTablePlayerInfo.Table.Rows.Find(macaddr)
        If IsNothing(dRow) = False Then
            dm.DataTablePlayerInfo.SetData(dRow, DTPlayerInfo.eColumns.InSync, IIf(setval = True, CChar("Y"), CChar("N")))
            Dim sError As String = ""
            If dm.DataTablePlayerInfo.ApplyChangesToDB(sError) = False Then
                dm.DataTablePlayerInfo.Table.RejectChanges()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Records the layout name and sets LayoutChanged to "N" in one commit. This clears the layout
    ''' flag that GetPLandLayoutChangeStatus reads.
    ''' </summary>
    Public Sub SetLoadedLayout(ByVal macAddr As String, ByVal layoutName As String)
        Dim dRow As DataRow = dm.DataTablePlayerInfo.Table.Rows.Find(macAddr)
        If IsNothing(dRow) = False Then
            dm.DataTablePlayerInfo.SetData(dRow, DTPlayerInfo.eColumns.LayoutName, layoutName)
            dm.DataTablePlayerInfo.SetData(dRow, DTPlayerInfo.eColumns.LayoutChanged, CChar("N"))
            Dim sError As String = ""
            If dm.DataTablePlayerInfo.ApplyChangesToDB(sError) = False Then
                MsgBox.Show(Main, "database error!", "")
                dm.DataTablePlayerInfo.Table.RejectChanges()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns an empty string both for an unknown MAC and for a row with no layout name.
    ''' </summary>
    Public Function GetLoadedLayout(ByVal macaddr As String) As String
        Dim dRow As DataRow = dm.DataTablePlayerInfo.Table.Rows.Find(macaddr)
        If IsNothing(dRow) = False Then
            Return CStr(dm.DataTablePlayerInfo.GetData(dRow, DTPlayerInfo.eColumns.LayoutName, ""))
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Matches the MAC by prefix, case-sensitively. "0016e8…" gives "MP500", "0050c2…" gives
    ''' "MP400A", and anything else, including the same prefixes in upper case, gives "?".
    ''' </summary>
    Public Shared Function PlayerTypeFromMAC(ByVal macaddr As String) As String
        Dim oldFormat As String = "0016e8"
        Dim newFormat As String = "0050c2"

        Dim type As String = "?"

        If macaddr.StartsWith(oldFormat) Then
            type = "MP500"
        ElseIf macaddr.StartsWith(newFormat) Then
            type = "MP400A"
        Else
            Return "?"
        End If

        Return type


    End Function

    ''' <summary>
    ''' Both ByRef flags are reset to False first, so an unknown MAC reports False/False. Each flag
    ''' becomes True only when its column holds "Y".
    ''' </summary>
    Public Sub GetPLandLayoutChangeStatus(ByVal macaddr As String, ByRef PLChanged As Boolean, ByRef LayoutChanged As Boolean)

        Dim dRow As DataRow = dm.DataTablePlayerInfo.Table.Rows.Find(macaddr)
        PLChanged = False
        LayoutChanged = False
        If IsNothing(dRow) = False Then
            If CChar(dm.DataTablePlayerInfo.GetData(dRow, DTPlayerInfo.eColumns.PlayListModified, CChar("N"))) = "Y"c Then
                PLChanged = True
            End If
            If CChar(dm.DataTablePlayerInfo.GetData(dRow, DTPlayerInfo.eColumns.LayoutChanged, CChar("N"))) = "Y"c Then
                LayoutChanged = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' Changes only the secure group. A failed commit is rolled back without any message.
    ''' </summary>
    Public Sub SetSecureGroup(ByVal macaddr As String, ByVal secureGroup As String)
        Dim dRow As DataRow = dm.DataTablePlayerInfo.Table.Rows.Find(macaddr)
        If IsNothing(dRow) = False Then
            dm.DataTablePlayerInfo.SetData(dRow, DTPlayerInfo.eColumns.SecureGroup, secureGroup)
            Dim sError As String = ""
            If dm.DataTablePlayerInfo.ApplyChangesToDB(sError) = False Then
                dm.DataTablePlayerInfo.Table.RejectChanges()
            End If
        End If
    End Sub

End Class
