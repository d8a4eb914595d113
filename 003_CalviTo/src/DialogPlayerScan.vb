' Modal dialog that scans the network for players and sorts the results against the stored player
' data. Loading the form queues run_scanner on the thread pool. The worker builds the new, found,
' not-found, IP-update and name-update lists, writes progress to the message box and finally calls
' ScanComplete. AddMessage and ScanComplete marshal themselves onto the UI thread through Invoke,
' so the worker can call them directly. Closing is refused until ScanComplete sets mAllowClose,
' and the caller reads the lists through the read-only properties once the dialog returns.
Imports System.Data.SqlClient
Imports System.IO.Path
Imports System.Net
Imports CalviTo.DTTemplateInfo
Imports CCMServerLib
Imports System.ComponentModel
Imports PopUpNotificationsLib
Imports LandaVan.QuickSign.ControlLib
Imports System.Data.SqlTypes
Imports System.Threading

Public Class DialogPlayerScan

    Public Class ScannedPlayer
        Public PlayerName As String = ""
        Public IPAddress As String = ""
        Public MACAddress As String = ""
        Public SecureGroup As String = ""
    End Class

    Public Class UpdatedPlayer
        Public PlayerName As String = ""
        Public newIPAddress As String = ""
        Public oldIPAddress As String = ""
        Public MACAddress As String = ""
        Public oldPlayerName As String = ""
    End Class

    ''' <summary>
    ''' Filled only by the worker thread and read by callers after the dialog closes; the properties
    ''' hand out these live lists rather than copies.
    ''' </summary>
    Private mNewPlayerList As New List(Of ScannedPlayer)
    Private mPlayerFoundList As New List(Of ScannedPlayer)
    Private mUpdateWarningList As New List(Of UpdatedPlayer)
    Private mPlayerNotFoundList As New List(Of ScannedPlayer)

    Private mAllowClose As Boolean = False

    Private mUpdateNameList As New List(Of UpdatedPlayer)

    ''' <summary>
    ''' Falls back to a fresh empty list only if the field is Nothing; the field is initialised at
    ''' declaration, so normally the stored list itself is returned.
    ''' </summary>
    Public ReadOnly Property NewPlayerList As List(Of ScannedPlayer)
        Get
            If IsNothing(mNewPlayerList) Then
                Return New List(Of ScannedPlayer)
            Else
                Return mNewPlayerList
            End If
        End Get
    End Property

    Public ReadOnly Property PlayerFoundList As List(Of ScannedPlayer)
        Get
            If IsNothing(mPlayerFoundList) Then
                Return New List(Of ScannedPlayer)
            Else
                Return mPlayerFoundList
            End If
        End Get
    End Property

    Public ReadOnly Property PlayerNotFoundList As List(Of ScannedPlayer)
        Get
            If IsNothing(mPlayerNotFoundList) Then
                Return New List(Of ScannedPlayer)
            Else
                Return mPlayerNotFoundList
            End If
        End Get
    End Property

    Public ReadOnly Property UpdateWarningList() As List(Of UpdatedPlayer)
        Get
            If IsNothing(mUpdateWarningList) Then
                Return New List(Of UpdatedPlayer)
            Else
                Return mUpdateWarningList
            End If
        End Get
    End Property

    Public ReadOnly Property UpdateNameList() As List(Of UpdatedPlayer)
        Get
            If IsNothing(mUpdateNameList) Then
                Return New List(Of UpdatedPlayer)
            Else
                Return mUpdateNameList
            End If
        End Get
    End Property

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' close the window with the cancel option

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        ' Before the scan finishes, FormClosing cancels this close, so the dialog stays open.
        Me.Close()

    End Sub

    ''' <summary>
    ''' Resets the UI and four of the lists, then starts the scan in the background so the form can
    ''' paint while the scan runs. Its settings are read here on the UI thread and passed in through
    ''' scanner_args.
    ''' </summary>
    Private Sub DialogPlayerScan_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        mNewPlayerList.Clear()
        mPlayerFoundList.Clear()
        mPlayerNotFoundList.Clear()
        mUpdateWarningList.Clear()
        tbMessages.Clear()
        chkbStartup.Enabled = False
        btnOK.Enabled = False
        mAllowClose = False
        chkbStartup.Checked = My.Settings.ScanOnStartup

        AddMessage("Searching for players, please wait ...")
        Dim loader = Main.TNETLoader
        Dim args As New scanner_args(loader, My.Settings.PlayerGroupEnable, My.Settings.PlayerGroup)
        ThreadPool.QueueUserWorkItem(AddressOf run_scanner, args)
    End Sub


    Private Delegate Sub AddMessageDelegate(ByVal msg As String)
    Public Sub AddMessage(ByVal msg As String)
        If InvokeRequired Then
            Invoke(New AddMessageDelegate(AddressOf AddMessage), msg)
            Exit Sub
        End If

        If tbMessages.Lines.Length > 1000 Then
            Dim list = New List(Of String)
            For i = 0 To tbMessages.Lines.Length - 1 - 10
                list.Add(tbMessages.Lines(i + 10))
            Next
            tbMessages.ResetText()
            tbMessages.Lines = list.ToArray
            tbMessages.AppendText(msg & vbNewLine)
        Else
            tbMessages.AppendText(msg & vbNewLine)
        End If
    End Sub

    Private Delegate Sub ScanCompleteDelegate(ByVal player_count As Integer)
    ''' <summary>
    ''' Marks the scan as finished. It enables OK and the startup checkbox and sets mAllowClose,
    ''' which is what lets FormClosing accept a close; it is called on both the success and failure
    ''' paths.
    ''' </summary>
    Public Sub ScanComplete(ByVal new_player_count As Integer)
        If InvokeRequired Then
            Invoke(New ScanCompleteDelegate(AddressOf ScanComplete), new_player_count)
            Exit Sub
        End If

        chkbStartup.Enabled = True
        btnOK.Enabled = True
        mAllowClose = True

        AddMessage("")
        AddMessage("Search Complete - Click OK to Continue.")
    End Sub

    ''' <summary>
    ''' Carries the loader and secure-group settings to the worker thread through the single Object
    ''' parameter of QueueUserWorkItem.
    ''' </summary>
    Private Class scanner_args
        Public loader As TNETLoader
        Public useSecureGroup As Boolean = False
        Public secureGroupCode As String = ""

        Public Sub New(ByVal loader As TNETLoader, ByVal enableGroup As Boolean, ByVal groupString As String)
            Me.loader = loader
            useSecureGroup = enableGroup
            secureGroupCode = groupString
        End Sub
    End Class


    ''' <summary>
    ''' Runs on a thread-pool thread. It scans while holding the loader's status-loop lock, so other
    ''' code locking the same object waits until PerformScan returns. It then classifies each result
    ''' by MAC against the stored players and prints the outcome.
    ''' </summary>
    Private Sub run_scanner(ByVal obj As Object)
        Dim scan_results() As Scanner.ScannedPlayer = Nothing
        Dim aborted As Boolean = False
        Dim args As scanner_args = DirectCast(obj, scanner_args)
        Dim loader As TNETLoader = args.loader
        Dim playerScanner As New Scanner()

        SyncLock loader.GetStatusLoopLock()
            Try

                ' The group code is passed only when grouping is enabled and SecureGroup.IsValid
                ' accepts it; otherwise an empty string is passed.
                If args.useSecureGroup AndAlso SecureGroup.IsValid(args.secureGroupCode) Then
                    scan_results = playerScanner.PerformScan(My.Settings.PlayerSearchTimeout, args.secureGroupCode)
                Else
                    scan_results = playerScanner.PerformScan(My.Settings.PlayerSearchTimeout, "")
                End If
            Catch ex As Exception
                AddMessage("ERROR: Scanner failed, " & ex.Message)
                ScanComplete(mNewPlayerList.Count)
                aborted = True
            End Try
        End SyncLock

        If Not aborted Then


            Dim playerData As PlayerDataObj = PlayerDataObj.Instance
            For Each scanned_player In scan_results
                Dim mac = scanned_player.MAC
                Dim pobj = PlayerDataObj.Instance.GetPlayerObj(mac)
                Dim pname As String = pobj.PlayerName

                ' An empty MACAddress on the returned player object is what marks an unknown MAC
                ' as a new player.
                If pobj.MACAddress = String.Empty Then
                    ' new player detected

                    ' add player to queue
                    Dim aPlayer As New ScannedPlayer
                    Dim pname2 As String = ""

                    If scanned_player.PlayerLabel = String.Empty Then
                        ' use the mac address to create the player name if the player doesnt have a label
                        pname2 = Main.MakePlayerNameFromMAC(mac)
                    Else
                        ' use the player's label
                        pname2 = (scanned_player.PlayerLabel)
                    End If

                    ' add player to new player list
                    aPlayer.IPAddress = scanned_player.Ip
                    aPlayer.PlayerName = pname2
                    aPlayer.MACAddress = mac
                    aPlayer.SecureGroup = scanned_player.secureGroupCode
                    mNewPlayerList.Add(aPlayer)
                Else

                    ' player exists, check for update
                    If scanned_player.Ip <> pobj.IPAddress Then
                        ' ip address changed, add to update list and update

                        Dim updated As New UpdatedPlayer
                        updated.newIPAddress = scanned_player.Ip
                        updated.MACAddress = mac
                        updated.oldIPAddress = pobj.IPAddress

                        If String.Compare(scanned_player.PlayerLabel, pobj.PlayerName) <> 0 Then
                            ' label change detected and update the player name
                            If scanned_player.PlayerLabel = String.Empty Then
                                ' scanned label is empty! DO NOT change the player name
                                updated.PlayerName = pobj.PlayerName
                            Else
                                ' player name changed in Celabs
                                updated.oldPlayerName = pobj.PlayerName
                                updated.PlayerName = scanned_player.PlayerLabel
                                ' pname carries the new name into the found-list entry built
                                ' below.
                                pname = updated.PlayerName
                                mUpdateNameList.Add(updated)
                            End If
                        Else
                            ' player name did not change
                            updated.PlayerName = pobj.PlayerName
                        End If

                        playerData.UpdatePlayer(mac, updated.PlayerName, scanned_player.Ip, pobj.Description)
                        playerData.SetSecureGroup(mac, scanned_player.secureGroupCode)
                        mUpdateWarningList.Add(updated)
                    Else
                        ' player name changed in Quicksign, dont make any changes here
                        Dim updated As New UpdatedPlayer()
                        updated.newIPAddress = scanned_player.Ip
                        updated.PlayerName = If(scanned_player.PlayerLabel = String.Empty, pobj.PlayerName, scanned_player.PlayerLabel)
                        updated.MACAddress = mac
                        updated.oldIPAddress = pobj.IPAddress
                        updated.oldPlayerName = pobj.PlayerName
                        pname = updated.PlayerName


                        playerData.UpdatePlayer(mac, updated.PlayerName, scanned_player.Ip, pobj.Description)
                        playerData.SetSecureGroup(mac, scanned_player.secureGroupCode)
                        ' player already exists, so add to update name 
                        mUpdateNameList.Add(updated)
                    End If

                    ' Each known player is added to the found list under its possibly renamed
                    ' name; new players appear only in mNewPlayerList.
                    Dim player As New ScannedPlayer
                    player.IPAddress = scanned_player.Ip
                    player.PlayerName = pname
                    player.MACAddress = mac

                    mPlayerFoundList.Add(player)

                End If
            Next

            ' check for missing players
            Dim players = playerData.GetPlayerObjList
            For Each player In players
                Dim pmac As String = player.MACAddress
                Dim found_it As Boolean = False

                For Each scanned_player In scan_results
                    ' This MAC match ignores case, and every stored player is checked against
                    ' every scan result.
                    If String.Compare(scanned_player.MAC, pmac, True) = 0 Then
                        found_it = True
                        Exit For
                    End If
                Next

                If Not found_it Then
                    ' player could not be found
                    Dim missing_player As New ScannedPlayer
                    missing_player.IPAddress = player.IPAddress
                    missing_player.PlayerName = player.PlayerName
                    missing_player.MACAddress = player.MACAddress
                    mPlayerNotFoundList.Add(missing_player)
                End If
            Next

            ' Each of the three reports prints its count, then one " name - MAC - IP" line per
            ' player.
            AddMessage(vbNewLine & "Found Players: " & mPlayerFoundList.Count)

            ' print existing
            Dim maxlen As Integer = 15
            If mPlayerFoundList.Count <> 0 Then
                For Each p In mPlayerFoundList
                    If p.PlayerName.Length > maxlen Then maxlen = p.PlayerName.Length
                Next
                For Each p In mPlayerFoundList
                    Dim msg As String = String.Format(" {0} - {1} - {2}", p.PlayerName, p.MACAddress, p.IPAddress)
                    AddMessage(msg)
                Next
            End If

            ' print missing player message
            AddMessage(vbNewLine & "Missing Players: " & mPlayerNotFoundList.Count)
            If mPlayerNotFoundList.Count <> 0 Then
                For Each p In mPlayerNotFoundList
                    Dim msg As String = String.Format(" {0} - {1} - {2}", p.PlayerName, p.MACAddress, p.IPAddress)
                    AddMessage(msg)
                Next
            End If

            ' print new player message
            AddMessage(vbNewLine & "New Players: " & mNewPlayerList.Count)
            If mNewPlayerList.Count <> 0 Then
                For Each p In mNewPlayerList
                    Dim msg As String = String.Format(" {0} - {1} - {2}", p.PlayerName, p.MACAddress, p.IPAddress)
                    AddMessage(msg)
                Next
            End If

            ' Reached only on the success path; the failure path made the same call inside the
            ' Catch.
            ScanComplete(mNewPlayerList.Count)
        End If


    End Sub


    Private Sub btnAddPlayers_Click(sender As Object, e As EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Blocks every close, including the window's close box and Close calls, until mAllowClose is
    ''' set by ScanComplete.
    ''' </summary>
    Private Sub DialogPlayerScan_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not mAllowClose Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' OK is enabled only after the scan finishes; it saves the startup-scan choice before closing
    ''' with OK.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        My.Settings.ScanOnStartup = chkbStartup.Checked
        My.Settings.Save()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Reads the ScanOnStartUp value through the settings object's string indexer, shows it in the
    ''' checkbox and saves it again.
    ''' </summary>
    Private Sub btnSetDefaults_Click(sender As Object, e As EventArgs)
        chkbStartup.Checked = CBool(My.MySettings.Default("ScanOnStartUp"))
        My.Settings.ScanOnStartup = chkbStartup.Checked
        My.Settings.Save()
    End Sub
End Class
