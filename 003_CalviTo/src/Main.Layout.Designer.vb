Partial Class Main
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TESTServerTypeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewPlayerNameOnlyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PlayerMACOnlyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PlayerMACAndNameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewPlayerNameAndIPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewIPAddressOnlyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PlayersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditNameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteAllPlayersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadAllPlayersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InfoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.For1MinuteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.For10MinutesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HideOnscreenInfoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddPlayerByIPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateGroupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddPlayersToGroupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PlayerSearchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BasicControlsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ButtonSetupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FileUploaderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetPlayerTimeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetResolutionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WebLoaderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PlaybackSyncToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ScriptToolTESTONLYToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MaintenanceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IdentifyScreenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdatePlayerManagerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutCCMLiteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckForUpdatesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DefaultSetupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripBtnPlayers = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripBtnVideo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripBtnImages = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripBtnChannels = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripBtnWebsites = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripBtnPlaylists = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripBtnTemplates = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripBtnMusic = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripBtnSchedules2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripBtnKioskProjects = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparatorEnd = New System.Windows.Forms.ToolStripSeparator()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(137, 26)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(136, 22)
        Me.ToolStripMenuItem1.Text = "Add Players"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.SystemColors.ControlDark
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem3, Me.ViewToolStripMenuItem, Me.PlayersToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.MaintenanceToolStripMenuItem, Me.AboutToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(957, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem5, Me.ExitToolStripMenuItem, Me.TESTServerTypeToolStripMenuItem})
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(46, 20)
        Me.ToolStripMenuItem3.Text = "Main"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(171, 22)
        Me.ToolStripMenuItem5.Text = "Setup"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'TESTServerTypeToolStripMenuItem
        '
        Me.TESTServerTypeToolStripMenuItem.Name = "TESTServerTypeToolStripMenuItem"
        Me.TESTServerTypeToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.TESTServerTypeToolStripMenuItem.Text = "TEST - Server Type"
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ViewPlayerNameOnlyToolStripMenuItem, Me.PlayerMACOnlyToolStripMenuItem, Me.PlayerMACAndNameToolStripMenuItem, Me.ViewPlayerNameAndIPToolStripMenuItem, Me.ViewIPAddressOnlyToolStripMenuItem})
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        Me.ViewToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.ViewToolStripMenuItem.Text = "View"
        '
        'ViewPlayerNameOnlyToolStripMenuItem
        '
        Me.ViewPlayerNameOnlyToolStripMenuItem.Name = "ViewPlayerNameOnlyToolStripMenuItem"
        Me.ViewPlayerNameOnlyToolStripMenuItem.Size = New System.Drawing.Size(235, 22)
        Me.ViewPlayerNameOnlyToolStripMenuItem.Text = "Player Label Only"
        '
        'PlayerMACOnlyToolStripMenuItem
        '
        Me.PlayerMACOnlyToolStripMenuItem.Name = "PlayerMACOnlyToolStripMenuItem"
        Me.PlayerMACOnlyToolStripMenuItem.Size = New System.Drawing.Size(235, 22)
        Me.PlayerMACOnlyToolStripMenuItem.Text = "Player ID Only"
        '
        'PlayerMACAndNameToolStripMenuItem
        '
        Me.PlayerMACAndNameToolStripMenuItem.Name = "PlayerMACAndNameToolStripMenuItem"
        Me.PlayerMACAndNameToolStripMenuItem.Size = New System.Drawing.Size(235, 22)
        Me.PlayerMACAndNameToolStripMenuItem.Text = "Player Label and ID"
        '
        'ViewPlayerNameAndIPToolStripMenuItem
        '
        Me.ViewPlayerNameAndIPToolStripMenuItem.Name = "ViewPlayerNameAndIPToolStripMenuItem"
        Me.ViewPlayerNameAndIPToolStripMenuItem.Size = New System.Drawing.Size(235, 22)
        Me.ViewPlayerNameAndIPToolStripMenuItem.Text = "Player Label, ID and IP Address"
        '
        'ViewIPAddressOnlyToolStripMenuItem
        '
        Me.ViewIPAddressOnlyToolStripMenuItem.Name = "ViewIPAddressOnlyToolStripMenuItem"
        Me.ViewIPAddressOnlyToolStripMenuItem.Size = New System.Drawing.Size(235, 22)
        Me.ViewIPAddressOnlyToolStripMenuItem.Text = "Player IP Address Only"
        Me.ViewIPAddressOnlyToolStripMenuItem.Visible = False
        '
        'PlayersToolStripMenuItem
        '
        Me.PlayersToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditNameToolStripMenuItem, Me.DeleteToolStripMenuItem1, Me.DeleteAllPlayersToolStripMenuItem, Me.LoadAllPlayersToolStripMenuItem, Me.InfoToolStripMenuItem, Me.HideOnscreenInfoToolStripMenuItem, Me.AddPlayerByIPToolStripMenuItem, Me.CreateGroupToolStripMenuItem, Me.AddPlayersToGroupToolStripMenuItem})
        Me.PlayersToolStripMenuItem.Name = "PlayersToolStripMenuItem"
        Me.PlayersToolStripMenuItem.Size = New System.Drawing.Size(56, 20)
        Me.PlayersToolStripMenuItem.Text = "Players"
        '
        'EditNameToolStripMenuItem
        '
        Me.EditNameToolStripMenuItem.Name = "EditNameToolStripMenuItem"
        Me.EditNameToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.EditNameToolStripMenuItem.Text = "Edit Player"
        '
        'DeleteToolStripMenuItem1
        '
        Me.DeleteToolStripMenuItem1.Name = "DeleteToolStripMenuItem1"
        Me.DeleteToolStripMenuItem1.Size = New System.Drawing.Size(202, 22)
        Me.DeleteToolStripMenuItem1.Text = "Delete Selected Player(s)"
        '
        'DeleteAllPlayersToolStripMenuItem
        '
        Me.DeleteAllPlayersToolStripMenuItem.Name = "DeleteAllPlayersToolStripMenuItem"
        Me.DeleteAllPlayersToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.DeleteAllPlayersToolStripMenuItem.Text = "Delete All Players"
        '
        'LoadAllPlayersToolStripMenuItem
        '
        Me.LoadAllPlayersToolStripMenuItem.Name = "LoadAllPlayersToolStripMenuItem"
        Me.LoadAllPlayersToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.LoadAllPlayersToolStripMenuItem.Text = "Multi-Player"
        '
        'InfoToolStripMenuItem
        '
        Me.InfoToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.For1MinuteToolStripMenuItem, Me.For10MinutesToolStripMenuItem})
        Me.InfoToolStripMenuItem.Name = "InfoToolStripMenuItem"
        Me.InfoToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.InfoToolStripMenuItem.Text = "Show on-screen info"
        '
        'For1MinuteToolStripMenuItem
        '
        Me.For1MinuteToolStripMenuItem.Name = "For1MinuteToolStripMenuItem"
        Me.For1MinuteToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.For1MinuteToolStripMenuItem.Text = "For 1 minute"
        '
        'For10MinutesToolStripMenuItem
        '
        Me.For10MinutesToolStripMenuItem.Name = "For10MinutesToolStripMenuItem"
        Me.For10MinutesToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.For10MinutesToolStripMenuItem.Text = "For 10 minutes"
        '
        'HideOnscreenInfoToolStripMenuItem
        '
        Me.HideOnscreenInfoToolStripMenuItem.Name = "HideOnscreenInfoToolStripMenuItem"
        Me.HideOnscreenInfoToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.HideOnscreenInfoToolStripMenuItem.Text = "Hide on-screen info"
        '
        'AddPlayerByIPToolStripMenuItem
        '
        Me.AddPlayerByIPToolStripMenuItem.Name = "AddPlayerByIPToolStripMenuItem"
        Me.AddPlayerByIPToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.AddPlayerByIPToolStripMenuItem.Text = "Add Player by IP"
        '
        'CreateGroupToolStripMenuItem
        '
        Me.CreateGroupToolStripMenuItem.Name = "CreateGroupToolStripMenuItem"
        Me.CreateGroupToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.CreateGroupToolStripMenuItem.Text = "Create Group"
        '
        'AddPlayersToGroupToolStripMenuItem
        '
        Me.AddPlayersToGroupToolStripMenuItem.Name = "AddPlayersToGroupToolStripMenuItem"
        Me.AddPlayersToGroupToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.AddPlayersToGroupToolStripMenuItem.Text = "Add Player(s) to Group"
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PlayerSearchToolStripMenuItem, Me.BasicControlsToolStripMenuItem, Me.ButtonSetupToolStripMenuItem, Me.FileUploaderToolStripMenuItem, Me.SetPlayerTimeToolStripMenuItem, Me.SetResolutionToolStripMenuItem, Me.WebLoaderToolStripMenuItem, Me.PlaybackSyncToolStripMenuItem, Me.ScriptToolTESTONLYToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(47, 20)
        Me.ToolsToolStripMenuItem.Text = "Tools"
        '
        'PlayerSearchToolStripMenuItem
        '
        Me.PlayerSearchToolStripMenuItem.Name = "PlayerSearchToolStripMenuItem"
        Me.PlayerSearchToolStripMenuItem.Size = New System.Drawing.Size(200, 22)
        Me.PlayerSearchToolStripMenuItem.Text = "Player Search"
        '
        'BasicControlsToolStripMenuItem
        '
        Me.BasicControlsToolStripMenuItem.Enabled = False
        Me.BasicControlsToolStripMenuItem.Name = "BasicControlsToolStripMenuItem"
        Me.BasicControlsToolStripMenuItem.Size = New System.Drawing.Size(200, 22)
        Me.BasicControlsToolStripMenuItem.Text = "Basic Controls"
        Me.BasicControlsToolStripMenuItem.ToolTipText = "Not currently available for MP80"
        Me.BasicControlsToolStripMenuItem.Visible = False
        '
        'ButtonSetupToolStripMenuItem
        '
        Me.ButtonSetupToolStripMenuItem.Name = "ButtonSetupToolStripMenuItem"
        Me.ButtonSetupToolStripMenuItem.Size = New System.Drawing.Size(200, 22)
        Me.ButtonSetupToolStripMenuItem.Text = "Button Setup"
        '
        'FileUploaderToolStripMenuItem
        '
        Me.FileUploaderToolStripMenuItem.Name = "FileUploaderToolStripMenuItem"
        Me.FileUploaderToolStripMenuItem.Size = New System.Drawing.Size(200, 22)
        Me.FileUploaderToolStripMenuItem.Text = "File Uploader"
        '
        'SetPlayerTimeToolStripMenuItem
        '
        Me.SetPlayerTimeToolStripMenuItem.Name = "SetPlayerTimeToolStripMenuItem"
        Me.SetPlayerTimeToolStripMenuItem.Size = New System.Drawing.Size(200, 22)
        Me.SetPlayerTimeToolStripMenuItem.Text = "Set Player Time Zone"
        Me.SetPlayerTimeToolStripMenuItem.ToolTipText = "Set player timezone"
        '
        'SetResolutionToolStripMenuItem
        '
        Me.SetResolutionToolStripMenuItem.Enabled = False
        Me.SetResolutionToolStripMenuItem.Name = "SetResolutionToolStripMenuItem"
        Me.SetResolutionToolStripMenuItem.Size = New System.Drawing.Size(200, 22)
        Me.SetResolutionToolStripMenuItem.Text = "Set Video Output"
        Me.SetResolutionToolStripMenuItem.ToolTipText = "Not currently available for Android"
        Me.SetResolutionToolStripMenuItem.Visible = False
        '
        'WebLoaderToolStripMenuItem
        '
        Me.WebLoaderToolStripMenuItem.Enabled = False
        Me.WebLoaderToolStripMenuItem.Name = "WebLoaderToolStripMenuItem"
        Me.WebLoaderToolStripMenuItem.Size = New System.Drawing.Size(200, 22)
        Me.WebLoaderToolStripMenuItem.Text = "Web Loader"
        Me.WebLoaderToolStripMenuItem.ToolTipText = "Not currently available for Android"
        Me.WebLoaderToolStripMenuItem.Visible = False
        '
        'PlaybackSyncToolStripMenuItem
        '
        Me.PlaybackSyncToolStripMenuItem.Name = "PlaybackSyncToolStripMenuItem"
        Me.PlaybackSyncToolStripMenuItem.Size = New System.Drawing.Size(200, 22)
        Me.PlaybackSyncToolStripMenuItem.Text = "Playback Sync"
        '
        'ScriptToolTESTONLYToolStripMenuItem
        '
        Me.ScriptToolTESTONLYToolStripMenuItem.Name = "ScriptToolTESTONLYToolStripMenuItem"
        Me.ScriptToolTESTONLYToolStripMenuItem.Size = New System.Drawing.Size(200, 22)
        Me.ScriptToolTESTONLYToolStripMenuItem.Text = "Script Tool - TEST ONLY"
        Me.ScriptToolTESTONLYToolStripMenuItem.Visible = False
        '
        'MaintenanceToolStripMenuItem
        '
        Me.MaintenanceToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.IdentifyScreenToolStripMenuItem, Me.UpdatePlayerManagerToolStripMenuItem})
        Me.MaintenanceToolStripMenuItem.Name = "MaintenanceToolStripMenuItem"
        Me.MaintenanceToolStripMenuItem.Size = New System.Drawing.Size(88, 20)
        Me.MaintenanceToolStripMenuItem.Text = "Maintenance"
        '
        'IdentifyScreenToolStripMenuItem
        '
        Me.IdentifyScreenToolStripMenuItem.Enabled = False
        Me.IdentifyScreenToolStripMenuItem.Name = "IdentifyScreenToolStripMenuItem"
        Me.IdentifyScreenToolStripMenuItem.Size = New System.Drawing.Size(211, 22)
        Me.IdentifyScreenToolStripMenuItem.Text = "Identify Screen"
        '
        'UpdatePlayerManagerToolStripMenuItem
        '
        Me.UpdatePlayerManagerToolStripMenuItem.Name = "UpdatePlayerManagerToolStripMenuItem"
        Me.UpdatePlayerManagerToolStripMenuItem.Size = New System.Drawing.Size(211, 22)
        Me.UpdatePlayerManagerToolStripMenuItem.Text = "Update Player Application"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpToolStripMenuItem, Me.AboutCCMLiteToolStripMenuItem, Me.CheckForUpdatesToolStripMenuItem, Me.DefaultSetupToolStripMenuItem})
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.AboutToolStripMenuItem.Text = "Help"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'AboutCCMLiteToolStripMenuItem
        '
        Me.AboutCCMLiteToolStripMenuItem.Name = "AboutCCMLiteToolStripMenuItem"
        Me.AboutCCMLiteToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.AboutCCMLiteToolStripMenuItem.Text = "About QuickSign"
        '
        'CheckForUpdatesToolStripMenuItem
        '
        Me.CheckForUpdatesToolStripMenuItem.Name = "CheckForUpdatesToolStripMenuItem"
        Me.CheckForUpdatesToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.CheckForUpdatesToolStripMenuItem.Text = "Check For Updates"
        '
        'DefaultSetupToolStripMenuItem
        '
        Me.DefaultSetupToolStripMenuItem.Name = "DefaultSetupToolStripMenuItem"
        Me.DefaultSetupToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.DefaultSetupToolStripMenuItem.Text = "Register"
        '
        'MainPanel
        '
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainPanel.Location = New System.Drawing.Point(0, 49)
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Padding = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.MainPanel.Size = New System.Drawing.Size(957, 526)
        Me.MainPanel.TabIndex = 4
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator3, Me.ToolStripBtnPlayers, Me.ToolStripSeparator1, Me.ToolStripBtnVideo, Me.ToolStripSeparator2, Me.ToolStripBtnImages, Me.ToolStripSeparator6, Me.ToolStripBtnChannels, Me.ToolStripSeparator10, Me.ToolStripBtnWebsites, Me.ToolStripSeparator7, Me.ToolStripBtnPlaylists, Me.ToolStripSeparator4, Me.ToolStripBtnTemplates, Me.ToolStripSeparator9, Me.ToolStripBtnMusic, Me.ToolStripSeparator5, Me.ToolStripBtnSchedules2, Me.ToolStripSeparator11, Me.ToolStripBtnKioskProjects, Me.ToolStripSeparatorEnd})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip1.Size = New System.Drawing.Size(957, 25)
        Me.ToolStrip1.TabIndex = 5
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripBtnPlayers
        '
        Me.ToolStripBtnPlayers.Image = CType(resources.GetObject("ToolStripBtnPlayers.Image"), System.Drawing.Image)
        Me.ToolStripBtnPlayers.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnPlayers.Name = "ToolStripBtnPlayers"
        Me.ToolStripBtnPlayers.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.ToolStripBtnPlayers.Size = New System.Drawing.Size(74, 22)
        Me.ToolStripBtnPlayers.Text = "Players"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripBtnVideo
        '
        Me.ToolStripBtnVideo.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripBtnVideo.Image = CType(resources.GetObject("ToolStripBtnVideo.Image"), System.Drawing.Image)
        Me.ToolStripBtnVideo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnVideo.Name = "ToolStripBtnVideo"
        Me.ToolStripBtnVideo.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.ToolStripBtnVideo.Size = New System.Drawing.Size(72, 22)
        Me.ToolStripBtnVideo.Text = "Videos"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripBtnImages
        '
        Me.ToolStripBtnImages.Image = CType(resources.GetObject("ToolStripBtnImages.Image"), System.Drawing.Image)
        Me.ToolStripBtnImages.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnImages.Name = "ToolStripBtnImages"
        Me.ToolStripBtnImages.Size = New System.Drawing.Size(65, 22)
        Me.ToolStripBtnImages.Text = "Images"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripBtnChannels
        '
        Me.ToolStripBtnChannels.Image = CType(resources.GetObject("ToolStripBtnChannels.Image"), System.Drawing.Image)
        Me.ToolStripBtnChannels.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnChannels.Name = "ToolStripBtnChannels"
        Me.ToolStripBtnChannels.Size = New System.Drawing.Size(69, 22)
        Me.ToolStripBtnChannels.Text = "Streams"
        Me.ToolStripBtnChannels.ToolTipText = "Streams (HTTP or RTP)"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripBtnWebsites
        '
        Me.ToolStripBtnWebsites.Image = CType(resources.GetObject("ToolStripBtnWebsites.Image"), System.Drawing.Image)
        Me.ToolStripBtnWebsites.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnWebsites.Name = "ToolStripBtnWebsites"
        Me.ToolStripBtnWebsites.Size = New System.Drawing.Size(74, 22)
        Me.ToolStripBtnWebsites.Text = "Websites"
        Me.ToolStripBtnWebsites.ToolTipText = "Websites"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripBtnPlaylists
        '
        Me.ToolStripBtnPlaylists.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripBtnPlaylists.Image = CType(resources.GetObject("ToolStripBtnPlaylists.Image"), System.Drawing.Image)
        Me.ToolStripBtnPlaylists.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnPlaylists.Name = "ToolStripBtnPlaylists"
        Me.ToolStripBtnPlaylists.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.ToolStripBtnPlaylists.Size = New System.Drawing.Size(79, 22)
        Me.ToolStripBtnPlaylists.Text = "Playlists"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripBtnTemplates
        '
        Me.ToolStripBtnTemplates.Image = CType(resources.GetObject("ToolStripBtnTemplates.Image"), System.Drawing.Image)
        Me.ToolStripBtnTemplates.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnTemplates.Name = "ToolStripBtnTemplates"
        Me.ToolStripBtnTemplates.Size = New System.Drawing.Size(68, 22)
        Me.ToolStripBtnTemplates.Text = "Layouts"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripBtnMusic
        '
        Me.ToolStripBtnMusic.Image = CType(resources.GetObject("ToolStripBtnMusic.Image"), System.Drawing.Image)
        Me.ToolStripBtnMusic.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnMusic.Name = "ToolStripBtnMusic"
        Me.ToolStripBtnMusic.Size = New System.Drawing.Size(94, 22)
        Me.ToolStripBtnMusic.Text = "Music (mp3)"
        Me.ToolStripBtnMusic.ToolTipText = "Music (mp3)"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripBtnSchedules2
        '
        Me.ToolStripBtnSchedules2.Image = CType(resources.GetObject("ToolStripBtnSchedules2.Image"), System.Drawing.Image)
        Me.ToolStripBtnSchedules2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnSchedules2.Name = "ToolStripBtnSchedules2"
        Me.ToolStripBtnSchedules2.Size = New System.Drawing.Size(80, 22)
        Me.ToolStripBtnSchedules2.Text = "Schedules"
        Me.ToolStripBtnSchedules2.ToolTipText = "Schedules"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripBtnKioskProjects
        '
        Me.ToolStripBtnKioskProjects.Image = CType(resources.GetObject("ToolStripBtnKioskProjects.Image"), System.Drawing.Image)
        Me.ToolStripBtnKioskProjects.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnKioskProjects.Name = "ToolStripBtnKioskProjects"
        Me.ToolStripBtnKioskProjects.Size = New System.Drawing.Size(100, 22)
        Me.ToolStripBtnKioskProjects.Text = "Kiosk Projects"
        Me.ToolStripBtnKioskProjects.ToolTipText = "Schedules"
        Me.ToolStripBtnKioskProjects.Visible = False
        '
        'ToolStripSeparatorEnd
        '
        Me.ToolStripSeparatorEnd.Name = "ToolStripSeparatorEnd"
        Me.ToolStripSeparatorEnd.Size = New System.Drawing.Size(6, 25)
        Me.ToolStripSeparatorEnd.Visible = False
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(957, 575)
        Me.Controls.Add(Me.MainPanel)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Main"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
End Class
