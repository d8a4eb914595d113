' Starts up the main window and ties the player list to the background player monitor. On load it
' prepares the local database file, registers previews for all stored content, builds one docked
' panel per content type inside MainPanel, and starts the TNETLoader idle loop that polls players.
' When the player selection changes, UpdateMainView raises SelectedPlayerChanged and tells the
' loader which player is hot. Idle-loop status comes back through IdleStatusUpdate, which turns
' each player's state into a tree icon. Closing takes two passes: the first attempt is cancelled,
' settings are saved and the loader is asked to shut down and call CloseMeForReal.
Imports System.Deployment.Application
Imports LayoutDesigner
Imports FastColoredTextBoxNS
Imports System.ComponentModel
Imports CCMServerLib
Imports DorsatiaAPI
Imports EncryptionClassLibrary
Imports System.Xml.Serialization
Imports System.IO

Imports ICSharpCode.SharpZipLib.Zip
Imports System.Security.Permissions


Partial Public Class Main
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' These grid wrappers are created in Form1_Load, so other code should read them only after the
    ''' form has loaded.
    ''' </summary>
    Public ReadOnly Property DGVPlaylists() As DGVPlaylists
        Get
            Return m_DGVPlaylists
        End Get
    End Property
    Public ReadOnly Property DGVVideos() As DGVVideos
        Get
            Return m_DGVVideos
        End Get
    End Property
    Public ReadOnly Property DGVTemplates() As DGVTemplates
        Get
            Return m_DGVTemplates
        End Get
    End Property
    Public ReadOnly Property DGVImages() As DGVImages
        Get
            Return m_DGVImages
        End Get
    End Property
    Public ReadOnly Property DGVChannels() As DGVChannels
        Get
            Return m_DGVChannel
        End Get
    End Property
    Public ReadOnly Property DGVSchedules2() As DGVSchedules2
        Get
            Return m_DGVSchedules2
        End Get
    End Property
    Public ReadOnly Property DGVMusic() As DGVMusic
        Get
            Return m_DGVMusic
        End Get
    End Property
    Public ReadOnly Property DGVWesbites() As DGVWebsites
        Get
            Return m_DGVWesbites
        End Get
    End Property
    Public ReadOnly Property DGVKioskProjects() As DGVKioskProjects
        Get
            Return m_DGVKioskProjects
        End Get
    End Property
    ''' <summary>
    ''' Passes through to the player main control, which Form1_Load creates, so the value reflects
    ''' whatever player that control currently treats as active.
    ''' </summary>
    Public ReadOnly Property ActiveMACAddress() As String
        Get
            Return m_UCPlayerMain.ActiveMACAddress
        End Get
    End Property
    Public ReadOnly Property ActiveIPAddress() As String
        Get
            Return m_UCPlayerMain.ActiveIPAddress
        End Get
    End Property
    ''' <summary>
    ''' Startup order matters: the database must be filled before previews, grids and player data
    ''' are built from it. The window is shown before the idle loop starts, and the player table
    ''' events are wired last.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TESTServerTypeToolStripMenuItem.Visible = False
        ButtonSetupToolStripMenuItem.Visible = False
        WebLoaderToolStripMenuItem.Visible = False
        MaintenanceToolStripMenuItem.Visible = True
        IdentifyScreenToolStripMenuItem.Visible = False
        ' UserAppDataPath ends in a per-version folder, so taking its parent keeps one database
        ' file across versions; UpgradeDB below migrates it when the version changes.
        mDBFullName = Path.GetDirectoryName(Application.UserAppDataPath) & "\qsMP80.vdb3"

        ' runmode is always False here, so the upgrade block runs only when ShouldUpgrade is set.
        Dim runmode As Boolean = False

        AppConfiguration.Initialize(mDBFullName)
        AppConfiguration.OIDPrefix = "enterprises.ce.tsiHD"

        ' Upgrade pulls settings forward from the previously installed version; clearing
        ' ShouldUpgrade and saving keeps this from running again on the next start.
        If My.Settings.ShouldUpgrade OrElse runmode Then
            My.Settings.Upgrade()
            My.Settings.UpdateID = "calviTo"
            My.Settings.ShouldUpgrade = False
            My.Settings.Save()
            DatabaseManager.UpgradeDB(mDBFullName, Application.ProductVersion)
        End If

        Me.Size = My.Settings.MySize
        Me.Location = My.Settings.MyLoc
        ' A window saved while minimized reopens as Normal, so the app never starts hidden in the
        ' taskbar.
        If My.Settings.MyState = FormWindowState.Minimized Then
            Me.WindowState = FormWindowState.Normal
        Else
            Me.WindowState = My.Settings.MyState
        End If


        ' Each pass either creates or compacts the file, then loads the tables. A load failure
        ' deletes the file so the next pass recreates it, for example: fill fails, file deleted,
        ' count 1; file recreated, fill succeeds, count 0, loop ends. A failed delete leaves the
        ' loop at once.
        Dim retryCount As Integer = 2 'can be adjusted
        ' The connection string points at the file path even though the file may not exist yet;
        ' the loop below creates it before any table is filled.
        Dim dBI As IDBI = New DBILocal("Data Source=" & mDBFullName)
        mDataManager = New DataManagerQS(dBI)

        'in this while loop, if the file doesn't exist then it is created. It it does exist it is then filled with data
        While retryCount <> 0
            If Not File.Exists(mDBFullName) Then


                Dim result As DatabaseManager.DBResult
                result = DatabaseManager.CreateQSDB(mDBFullName)
                If Not result.Success Then
                    CodeProject.Dialog.MsgBox.Show(Me, "Failed to create database " & mDBFullName & " : " & result.ErrorMsg, "")
                    retryCount -= 1
                End If
            Else
                'compress the database (cleans out any unused space)
                PackDatabase(mDBFullName, True)


            End If
            Dim errorStr As String = ""
            ' FillDataTables reports failure through its return value and fills errorStr with the
            ' reason shown to the user.
            If Not mDataManager.FillDataTables(errorStr) Then
                CodeProject.Dialog.MsgBox.Show(Me, "Database error: " & errorStr, "")

                Try
                    File.Delete(mDBFullName)
                Catch ex As Exception
                    CodeProject.Dialog.MsgBox.Show(Me, "Unable to delete database: " & mDBFullName & ", " & ex.Message, "")
                    Exit While

                End Try
                retryCount -= 1
            Else
                retryCount = 0

            End If
        End While

        ' The shared player data object gets the data manager only once the tables are loaded,
        ' since later player lists are read through it.
        PDataObj = PlayerDataObj.Instance
        PDataObj.SetData(mDataManager)

        Dim nopreview As String = Application.StartupPath & "\Img\nopreview.gif"
        Dim mplayerLocation As String = MPlayerPath()
        ' Previews are built with the mplayer tool and fall back to the nopreview image;
        ' FFmpegPath is set on the next lines and updated again when the setup dialog is
        ' confirmed.
        PreviewManager.Instance.Initialize(GetPreviewDir(), nopreview, mplayerLocation)

        Dim ffmpeg As String = FFmpegPath()
        PreviewManager.Instance.FFmpegPath = ffmpeg

        ' Registers the preview file every stored item refers to. The column holding it differs by
        ' table: 11 for media and images, 4 for templates and playlists, 3 for kiosk projects.
        Dim previewName As String = ""
        For Each DR As DataRow In mDataManager.DataTableMedia.Table.Rows
            previewName = mDataManager.DataTableMedia.GetData(DR, 11, "")
            PreviewManager.Instance.AddPreview(previewName)
        Next

        For Each DR As DataRow In mDataManager.DataTableImages.Table.Rows
            previewName = mDataManager.DataTableImages.GetData(DR, 11, "")
            PreviewManager.Instance.AddPreview(previewName)
        Next

        For Each DR As DataRow In mDataManager.DataTableTemplateInfo.Table.Rows
            previewName = mDataManager.DataTableTemplateInfo.GetData(DR, 4, "")
            PreviewManager.Instance.AddPreview(previewName)
        Next
        For Each DR As DataRow In mDataManager.DataTablePlaylistInfo.Table.Rows
            previewName = mDataManager.DataTablePlaylistInfo.GetData(DR, 4, "")

            ' A playlist with an empty preview column gets one generated, and the column is read
            ' again so the new name is registered.
            If previewName.Length = 0 Then
                Dim playlistName As String = mDataManager.DataTablePlaylistInfo.GetData(DR, 0, "")
                DialogPlayListEditor2.UpdatePlaylistPreview(mDataManager, playlistName)
                previewName = mDataManager.DataTablePlaylistInfo.GetData(DR, 4, "")
            End If
            PreviewManager.Instance.AddPreview(previewName)

        Next


        For Each DR As DataRow In mDataManager.DataTableKioskProjectInfo.Table.Rows
            previewName = mDataManager.DataTableKioskProjectInfo.GetData(DR, 3, "")
            PreviewManager.Instance.AddPreview(previewName)
        Next

        ' Cleanup runs only after every preview still referenced by the database has been added
        ' above.
        PreviewManager.Instance.Cleanup()

        Dim templateSettings As New LayoutDesignerSettings
        ' Layouts are kept in the same version-independent folder as the database.
        Dim layoutDir As String = Path.GetDirectoryName(Application.UserAppDataPath) & "\layouts"
        LayoutDesignerManager.Instance.Initialize(layoutDir, mDataManager, templateSettings)
        LayoutUtils.SetImagesPathsForLayoutSamples()

        ' MainPanel stays hidden while the panels are added and is shown again only after the idle
        ' loop and menu items are set up.
        Me.MainPanel.Hide()

        ' The players panel is the one panel left visible at start, and its toolbar button is
        ' highlighted to match. Each panel's Tag holds the toolbar button that belongs to it.
        m_UCPlayerMain = New UCPlayerMain()
        m_UCPlayerMain.Dock = DockStyle.Fill
        m_UCPlayerMain.Tag = New PanelTag(Me.ToolStripBtnPlayers)

        m_UCPlayerTable = m_UCPlayerMain.UcPlayerTable1

        Me.MainPanel.Controls.Add(m_UCPlayerMain)
        ToolStripBtnPlayers.BackColor = SystemColors.ControlLightLight
        m_UCPlayerMain.SplitContainer1.SplitterDistance = My.Settings.MySplitterDistance

        ' The same UCVideoPanel class serves videos, images and music; MediaType and the button
        ' caption are what set each copy apart.
        m_UCVideoPanel = New UCVideoPanel()
        m_UCVideoPanel.MediaType = UCVideoPanel.PanelMediaTypes.VideosOnly
        m_UCVideoPanel.Visible = False
        m_UCVideoPanel.btnAddFiles.Text = "Add Videos"
        m_DGVVideos = New DGVVideos(m_UCVideoPanel.DataGridView1, Me.mDataManager.DataTableMedia)
        ' The grid is undocked and anchored on all four sides, so it keeps its designed position
        ' but still stretches with the panel.
        m_UCVideoPanel.DataGridView1.Dock = DockStyle.None
        m_UCVideoPanel.DataGridView1.Anchor = CType(AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right, AnchorStyles)
        m_UCVideoPanel.Dock = DockStyle.Fill
        m_UCVideoPanel.Tag = New PanelTag(Me.ToolStripBtnVideo)
        Me.MainPanel.Controls.Add(m_UCVideoPanel)

        m_UCPlaylistPanel = New UCPlaylistPanel()
        m_UCPlaylistPanel.Visible = False
        m_DGVPlaylists = New DGVPlaylists(m_UCPlaylistPanel.DataGridView1, Me.mDataManager.DataTablePlaylistInfo)
        m_UCPlaylistPanel.DataGridView1.Dock = DockStyle.None
        m_UCPlaylistPanel.DataGridView1.Anchor = CType(AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right, AnchorStyles)
        m_UCPlaylistPanel.Dock = DockStyle.Fill
        m_UCPlaylistPanel.Tag = New PanelTag(Me.ToolStripBtnPlaylists)
        Me.MainPanel.Controls.Add(m_UCPlaylistPanel)

        m_UCTemplatePanel = New UCTemplatePanel()
        With m_UCTemplatePanel
            .Visible = False
            m_DGVTemplates = New DGVTemplates(.DataGridView1, Me.mDataManager.DataTableTemplateInfo)
            .DataGridView1.Dock = DockStyle.None
            .DataGridView1.Anchor = CType(AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right, AnchorStyles)
            .Dock = DockStyle.Fill
            .Tag = New PanelTag(Me.ToolStripBtnTemplates)
        End With
        Me.MainPanel.Controls.Add(m_UCTemplatePanel)

        m_UCImagePanel = New UCVideoPanel()
        m_UCImagePanel.MediaType = UCVideoPanel.PanelMediaTypes.ImagesOnly
        m_UCImagePanel.Visible = False
        m_UCImagePanel.btnAddFiles.Text = "Add Images"
        m_DGVImages = New DGVImages(m_UCImagePanel.DataGridView1, Me.mDataManager.DataTableImages)
        m_UCImagePanel.DataGridView1.Dock = DockStyle.None
        m_UCImagePanel.DataGridView1.Anchor = CType(AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right, AnchorStyles)
        m_UCImagePanel.Dock = DockStyle.Fill
        m_UCImagePanel.Tag = New PanelTag(Me.ToolStripBtnImages)
        Me.MainPanel.Controls.Add(m_UCImagePanel)

        m_UCChannelPanel = New UCChannel()
        With m_UCChannelPanel
            .Visible = False
            m_DGVChannel = New DGVChannels(.DataGridView1, Me.mDataManager.DataTableChannelInfo)
            .DataGridView1.Dock = DockStyle.None
            .DataGridView1.Anchor = CType(AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right, AnchorStyles)
            .Dock = DockStyle.Fill
            .Tag = New PanelTag(Me.ToolStripBtnChannels)
        End With
        Me.MainPanel.Controls.Add(m_UCChannelPanel)

        m_UCSchedulePanel2 = New UCSchedulePanel2()
        m_UCSchedulePanel2.Visible = False
        m_DGVSchedules2 = New DGVSchedules2(m_UCSchedulePanel2.DataGridView1, Me.mDataManager.DataTableScheduleInfo2)
        m_UCSchedulePanel2.DataGridView1.Dock = DockStyle.None
        m_UCSchedulePanel2.DataGridView1.Anchor = CType(AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right, AnchorStyles)
        m_UCSchedulePanel2.Dock = DockStyle.Fill
        m_UCSchedulePanel2.Tag = New PanelTag(Me.ToolStripBtnSchedules2)
        Me.MainPanel.Controls.Add(m_UCSchedulePanel2)

        m_UCMusicPanel = New UCVideoPanel()
        m_UCMusicPanel.MediaType = UCVideoPanel.PanelMediaTypes.MusicOnly
        m_UCMusicPanel.Visible = False
        m_UCMusicPanel.btnAddFiles.Text = "Add MP3/Music Files"
        m_DGVMusic = New DGVMusic(m_UCMusicPanel.DataGridView1, Me.mDataManager.DataTableMusic)
        m_UCMusicPanel.DataGridView1.Dock = DockStyle.None
        m_UCMusicPanel.DataGridView1.Anchor = CType(AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right, AnchorStyles)
        m_UCMusicPanel.Dock = DockStyle.Fill
        m_UCMusicPanel.Tag = New PanelTag(Me.ToolStripBtnMusic)
        Me.MainPanel.Controls.Add(m_UCMusicPanel)

        m_UCWebsitePanel = New UCWebsites()
        With m_UCWebsitePanel
            .Visible = False
            m_DGVWesbites = New DGVWebsites(.DataGridView1, Me.mDataManager.DataTableWebsiteInfo)
            .DataGridView1.Dock = DockStyle.None
            .DataGridView1.Anchor = CType(AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right, AnchorStyles)
            .Dock = DockStyle.Fill
            .Tag = New PanelTag(Me.ToolStripBtnWebsites)
        End With
        Me.MainPanel.Controls.Add(m_UCWebsitePanel)

        m_UCKioskProjects = New UCKioskProjects()
        With m_UCKioskProjects
            .Visible = False
            m_DGVKioskProjects = New DGVKioskProjects(.DataGridView1, Me.mDataManager.DataTableKioskProjectInfo)
            .DataGridView1.Dock = DockStyle.None
            .DataGridView1.Anchor = CType(AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right, AnchorStyles)
            .Dock = DockStyle.Fill
            .Tag = New PanelTag(Me.ToolStripBtnKioskProjects)
        End With
        Me.MainPanel.Controls.Add(m_UCKioskProjects)
        ' Raised only after every grid wrapper is bound, so listeners can rely on all of them
        ' existing.
        RaiseEvent DataInitialized(Me.mDataManager)
        mTnetLoader = New TNETLoader()

        'menu toggle: when checked and saved, the program uses the old server port numbers as default
        If My.Settings.UseOldServer Then
            mTnetLoader.g_altmode = True
        Else
            mTnetLoader.g_altmode = False
        End If

        ' The loader's send-file flag simply follows the saved setting on each start.
        If My.Settings.UseSendFile Then
            mTnetLoader.UseSendFile = True
        Else
            mTnetLoader.UseSendFile = False
        End If

        Me.Text = "QuickSign"

        ' Showing and refreshing here paints the window before the slower player status and
        ' idle-loop setup below.
        Me.Show()
        Me.Refresh()

        InitializePlayerStatus()

        ' Selects the first row before the tree mode is updated, so the view starts with a player
        ' chosen when one exists.
        m_UCPlayerTable.SelectItemByIndex(0)
        UpdateTreeViewMode()

        DefaultSetup()

        ' The status handler is set before START_IDLE_LOOP so the first status events already
        ' reach IdleStatusUpdate; the loop gets the current player list and the active player's IP
        ' as its hot player.
        mTnetLoader.SetIdleLoopStatusHandler(AddressOf IdleStatusUpdate)

        Dim playerObjList As List(Of PlayerObj) = PlayerDataObj.Instance.GetPlayerObjList
        mIdleLoopData.players = playerObjList
        mIdleLoopData.hotPlayerIP = m_UCPlayerMain.ActiveIPAddress

        mTnetLoader.PerformAction("START_IDLE_LOOP", mIdleLoopData)

        ' Passes one fixed code when MaintenanceMode is on and any other string otherwise;
        ' SetDorsaTiaOnlyItems decides which menu items that shows.
        If My.Settings.MaintenanceMode = True Then
            SetDorsaTiaOnlyItems("65CE1")
        Else
            SetDorsaTiaOnlyItems("anything")
        End If

        Me.MainPanel.Show()

        If My.Settings.ScanOnStartup = True Then
            RunPlayerSearch()
        End If

        'start the update checker
        If My.Settings.bCheckForUpdates Then
            ' The update check runs in the background and reports through CheckUpdateComplete; it
            ' starts only when the user has enabled update checks.
            mUC = New CLAppUpdate.UpdateChecker
            AddHandler mUC.UpdateCompleted, AddressOf CheckUpdateComplete
            mUC.StartCheckUpdate(UpdateCheckURL())
        End If

        ' Exceptions thrown before this point in startup do not reach this handler.
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf CurrentDomain_UnhandledException

        ConvertOldSchedulesToSchedules2()

        EnableInteractivityItems(My.Settings.enableInteractivity)

        ' The player table events are wired after this first populate, so the initial fill is not
        ' routed to these handlers.
        PopulateTreeView()

        AddHandler m_UCPlayerTable.SelectionChanged, AddressOf PlayerTable_SelectionChanged
        AddHandler m_UCPlayerTable.DeletePlayerRequested, AddressOf PlayerTable_DeletePlayerRequested
        AddHandler m_UCPlayerTable.EditPlayer, AddressOf PlayerTable_EditPlayer
        AddHandler m_UCPlayerTable.AddPlayerToGroupRequested, AddressOf PlayerTable_AddPlayerToGroupRequested
        AddHandler m_UCPlayerTable.RemovePlayerFromGroupRequest, AddressOf PlayerTable_RemovePlayerFromGroupRequest
        AddHandler m_UCPlayerTable.DeleteGroupRequest, AddressOf PlayerTable_DeleteGroupRequest
        AddHandler m_UCPlayerTable.EditGroupRequest, AddressOf PlayerTable_EditGroupRequest
    End Sub

    ''' <summary>
    ''' Shows the unhandled exception's message. Only if that dialog itself throws does it fall back
    ''' to a plain MessageBox and then exit the application.
    ''' </summary>
    Private Shared Sub CurrentDomain_UnhandledException(sender As Object, e As UnhandledExceptionEventArgs)
        Try
            CodeProject.Dialog.MsgBox.Show(DirectCast(e.ExceptionObject, Exception).Message)
        Catch exc As Exception

            Try
                MessageBox.Show("Fatal Non-UI Error. Could not write the error to the event log. Reason: " & exc.Message, "Fatal Non-UI Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Application.Exit()
            End Try
        End Try

    End Sub

    Private Sub AboutCCMLiteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutCCMLiteToolStripMenuItem.Click
        AboutBox1.ShowDialog()

    End Sub

    ''' <summary>
    ''' Refreshes one player's row, then recomputes the selection view, since the changed player may
    ''' be the selected one.
    ''' </summary>
    Public Sub UpdateTreeViewNode(ByVal p As PlayerObj)
        m_UCPlayerTable.UpdatePlayer(p)
        Me.UpdateMainView()

    End Sub


    ''' <summary>
    ''' Rebuilds the whole table from the stored players and groups, then resyncs the selection view
    ''' with the new rows.
    ''' </summary>
    Public Sub PopulateTreeView()
        Dim pList As List(Of PlayerObj) = PlayerDataObj.Instance.GetPlayerObjList()
        Dim gList As List(Of PlayerDGVObj) = Me.GetGroupList

        m_UCPlayerTable.Populate(pList, gList)
        UpdateMainView()
    End Sub


    ''' <summary>
    ''' Zero selected raises no-player with "..." placeholders; exactly one raises its details and
    ''' makes it the loader's hot player; several raise the multiselect flag and make the first
    ''' selected player hot.
    ''' </summary>
    Public Sub UpdateMainView()
        Dim pObjList As List(Of PlayerObj) = m_UCPlayerTable.GetSelectedPlayers()
        If pObjList.Count = 0 Then
            RaiseEvent SelectedPlayerChanged(False, "", "...", "...", False)
        ElseIf pObjList.Count = 1 Then
            Dim p As PlayerObj = pObjList(0)

            RaiseEvent SelectedPlayerChanged(True, p.MACAddress, p.IPAddress, p.PlayerName, False)
            Me.TNETLoader.SetIdleHotPlayer(p.IPAddress)
        Else 'multiselect
            Dim p As PlayerObj = pObjList(0)

            RaiseEvent SelectedPlayerChanged(False, "", "...", "...", True)
            Me.TNETLoader.SetIdleHotPlayer(p.IPAddress)
        End If
    End Sub

    Private Sub ToolStripMenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem5.Click
        'This is very important, I need to check for the settings here because the PreviewManager
        'needs the path in order to generate the previews
        DialogSetup.ShowDialog()

        If DialogSetup.DialogResult = Windows.Forms.DialogResult.OK Then
            PreviewManager.Instance.FFmpegPath = FFmpegPath()
            PreviewManager.Instance.MPlayerPath = MPlayerPath()
        End If

    End Sub

    ''' <summary>
    ''' Selection is by MAC address, the key the table and player data use for players.
    ''' </summary>
    Public Sub SelectTreeNode(ByVal MACAddress As String)
        m_UCPlayerTable.SelectItem(MACAddress)
    End Sub


    Private Sub HelpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpToolStripMenuItem.Click
        HelpManager.ShowHelp()
    End Sub


    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The first attempt is cancelled and the window hidden while the loader shuts down; the loader
    ''' then calls CloseMeForReal, and because firstCloseAttempt is now False that close is not
    ''' cancelled again.
    ''' </summary>
    Private Sub Main_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If firstCloseAttempt Then
            firstCloseAttempt = False
            e.Cancel = True

            Me.Hide()
            Me.TNETLoader.Close(AddressOf CloseMeForReal)

            My.Settings.MyState = Me.WindowState
            ' When the window is maximized or minimized, RestoreBounds gives its normal size and
            ' place, so that is what gets saved instead of the full-screen bounds.
            If Me.WindowState = FormWindowState.Normal Then
                My.Settings.MySize = Me.Size
                My.Settings.MyLoc = Me.Location
            Else
                My.Settings.MySize = Me.RestoreBounds.Size
                My.Settings.MyLoc = Me.RestoreBounds.Location
            End If

            My.Settings.MySplitterDistance = m_UCPlayerMain.SplitContainer1.SplitterDistance
            My.Settings.Save()
        End If
    End Sub
    ''' <summary>
    ''' The dialog opens with the active player already chosen, and the main view is refreshed
    ''' afterwards in case players changed.
    ''' </summary>
    Private Sub LoadAllPlayersToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LoadAllPlayersToolStripMenuItem.Click
        DialogSelectPlayer.PresetSelectedPlayer(ActiveMACAddress)
        DialogSelectPlayer.ShowDialog()
        Me.UpdateMainView()
    End Sub

    ''' <summary>
    ''' An empty list only shows a prompt. Otherwise, after confirmation, players leave the table
    ''' first, then the stored player data, then every group.
    ''' </summary>
    Private Sub DeletePlayer(ByVal pList As List(Of PlayerObj))
        If (pList.Count = 0) Then
            JWMsgBox.ShowMsgBox(Me, "Player Delete", "Please select a player")
            Return
        End If

        If JWMsgBox.ShowQuestionBox(Me, "Delete selected player(s)? These players will also be removed from groups.", "Yes", "No") = System.Windows.Forms.DialogResult.Yes Then
            m_UCPlayerTable.DeletePlayers(pList)

            For Each p As PlayerObj In pList
                PDataObj.DeletePlayer(p.MACAddress)
            Next

            ' Once the players are out of their groups too, the idle loop is restarted with the
            ' current player list, so it no longer asks the deleted players.
            If Me.DoRemovePlayerFromGroup(pList, "", True) Then
                ReloadIdleStatusMonitor()
            End If
        End If
    End Sub
    Private Sub EditNameToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditNameToolStripMenuItem.Click
        Me.EditPlayer()
    End Sub
    ''' <summary>
    ''' Editing needs exactly one selected player, and a player whose icon shows disconnected red is
    ''' refused, since the dialog has to talk to the player.
    ''' </summary>
    Private Sub EditPlayer()
        Dim pList As List(Of PlayerObj) = m_UCPlayerTable.GetSelectedPlayers()

        If pList.Count <> 1 Then
            JWMsgBox.ShowMsgBox(Me, "Edit Player", "Please select one player")
            Return
        End If
        Dim p As PlayerObj = pList(0)

        Dim pStatus As PlayerStatusObj.StatusItem = PlayerStatusObj.Instance.GetStatusItem(p.MACAddress)
        Dim imageIndex = m_UCPlayerTable.GetNodeImage(p.MACAddress)

        If imageIndex = PlayerTreeViewImageIndexes.DisconnectedRed Then
            JWMsgBox.ShowMsgBox(Me, "Edit Player", "Cannot communicate with player")
            Return
        End If

        DialogEditPlayer.EditPlayer(p)

    End Sub

    Private Sub SetNodeImage(ByVal macAddr As String, ByVal imgIndex As Integer)
        m_UCPlayerTable.SetNodeImage(macAddr, imgIndex)
    End Sub

    ''' <summary>
    ''' Repeats the startup idle-loop sequence with a fresh player list and the current active IP,
    ''' so the loop picks up added or removed players.
    ''' </summary>
    Public Sub ReloadIdleStatusMonitor()
        With mTnetLoader
            mTnetLoader.SetIdleLoopStatusHandler(AddressOf IdleStatusUpdate)

            Dim playerObjList As List(Of PlayerObj) = PlayerDataObj.Instance.GetPlayerObjList
            mIdleLoopData.players = playerObjList
            mIdleLoopData.hotPlayerIP = m_UCPlayerMain.ActiveIPAddress

            .PerformAction("START_IDLE_LOOP", mIdleLoopData)
        End With
    End Sub

    ''' <summary>
    ''' Sends the hot-player change as a loader action; UpdateMainView uses SetIdleHotPlayer
    ''' instead.
    ''' </summary>
    Public Sub SetHotPlayer(ByVal hotip As String)
        Me.TNETLoader.PerformAction("SET_HOT_PLAYER", hotip)
    End Sub

    ''' <summary>
    ''' Only idle-status events are handled; other event types are ignored. Video on maps to the
    ''' blue message icon, video off to the video-off icon, and any other state to disconnected red,
    ''' which EditPlayer then treats as unreachable.
    ''' </summary>
    Private Sub IdleStatusUpdate(ByVal eo As TNETLoader.TLEventObj)

        Select Case eo.EventType
            Case TNETLoader.TLEventType.ETIdleStatus

                Dim idleStatus As TNETLoader.IdleStatus = eo.EventTypeData
                If idleStatus.PlayerState = TNETLoader.TLPlayerState.PSVideoOn Then
                    SetPlayerState(eo.PlayerMACAddress, PlayerTreeViewImageIndexes.BlueMessageScreen, idleStatus)
                ElseIf idleStatus.PlayerState = TNETLoader.TLPlayerState.PSVideoOff Then
                    SetPlayerState(eo.PlayerMACAddress, PlayerTreeViewImageIndexes.VideoOff, idleStatus)
                Else
                    SetPlayerState(eo.PlayerMACAddress, PlayerTreeViewImageIndexes.DisconnectedRed, idleStatus)
                End If
        End Select
    End Sub

End Class
