<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Dialog6ButtonCfg2
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Dialog6ButtonCfg2))
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.colEnable = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colItem = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSource = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPlayMode = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.colLedMode = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.colTransition = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colBtnVideo = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.colBtnPlaylist = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.colBtnPlaylistPlusLayout = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.colTransitionButton = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.colBtnClear = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnOpen = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.cboxPlayer = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.btnSetVideos = New System.Windows.Forms.Button()
        Me.btnUSBFlashDriveLoader = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OK_Button.Location = New System.Drawing.Point(1115, 412)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 28)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "Exit"
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeColumns = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colEnable, Me.colItem, Me.colType, Me.colSource, Me.colPlayMode, Me.colLedMode, Me.colTransition, Me.colBtnVideo, Me.colBtnPlaylist, Me.colBtnPlaylistPlusLayout, Me.colTransitionButton, Me.colBtnClear})
        Me.DataGridView1.Location = New System.Drawing.Point(12, 41)
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.RowTemplate.Height = 30
        Me.DataGridView1.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.DataGridView1.Size = New System.Drawing.Size(1169, 298)
        Me.DataGridView1.TabIndex = 18
        '
        'colEnable
        '
        Me.colEnable.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colEnable.HeaderText = "Enable"
        Me.colEnable.Name = "colEnable"
        Me.colEnable.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colEnable.Width = 46
        '
        'colItem
        '
        Me.colItem.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colItem.HeaderText = "Item"
        Me.colItem.Name = "colItem"
        Me.colItem.ReadOnly = True
        Me.colItem.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colItem.Width = 90
        '
        'colType
        '
        Me.colType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colType.HeaderText = "Type"
        Me.colType.Name = "colType"
        Me.colType.ReadOnly = True
        Me.colType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colType.Width = 80
        '
        'colSource
        '
        Me.colSource.HeaderText = "Source"
        Me.colSource.MinimumWidth = 150
        Me.colSource.Name = "colSource"
        Me.colSource.ReadOnly = True
        Me.colSource.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colPlayMode
        '
        Me.colPlayMode.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colPlayMode.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.colPlayMode.DropDownWidth = 120
        Me.colPlayMode.HeaderText = "Play Mode"
        Me.colPlayMode.Items.AddRange(New Object() {"play once", "play once with lockout", "loop"})
        Me.colPlayMode.Name = "colPlayMode"
        Me.colPlayMode.Width = 150
        '
        'colLedMode
        '
        Me.colLedMode.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colLedMode.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.colLedMode.HeaderText = "LED Mode"
        Me.colLedMode.Items.AddRange(New Object() {"none", "on, others off", "off, others off", "blink, others off", "on, others on", "off, others on", "blink, others on", "on, others blink", "off, others blink", "blink, others blink"})
        Me.colLedMode.Name = "colLedMode"
        Me.colLedMode.Width = 150
        '
        'colTransition
        '
        Me.colTransition.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colTransition.HeaderText = "Transition"
        Me.colTransition.MinimumWidth = 80
        Me.colTransition.Name = "colTransition"
        Me.colTransition.ReadOnly = True
        Me.colTransition.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colTransition.Width = 80
        '
        'colBtnVideo
        '
        Me.colBtnVideo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colBtnVideo.HeaderText = ""
        Me.colBtnVideo.Name = "colBtnVideo"
        Me.colBtnVideo.Text = "Video"
        Me.colBtnVideo.Width = 80
        '
        'colBtnPlaylist
        '
        Me.colBtnPlaylist.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colBtnPlaylist.HeaderText = ""
        Me.colBtnPlaylist.Name = "colBtnPlaylist"
        Me.colBtnPlaylist.Text = "Playlist"
        Me.colBtnPlaylist.Width = 80
        '
        'colBtnPlaylistPlusLayout
        '
        Me.colBtnPlaylistPlusLayout.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colBtnPlaylistPlusLayout.HeaderText = ""
        Me.colBtnPlaylistPlusLayout.Name = "colBtnPlaylistPlusLayout"
        Me.colBtnPlaylistPlusLayout.Text = "Playlist+Layout"
        '
        'colTransitionButton
        '
        Me.colTransitionButton.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colTransitionButton.HeaderText = ""
        Me.colTransitionButton.MinimumWidth = 80
        Me.colTransitionButton.Name = "colTransitionButton"
        Me.colTransitionButton.Width = 80
        '
        'colBtnClear
        '
        Me.colBtnClear.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colBtnClear.HeaderText = ""
        Me.colBtnClear.Name = "colBtnClear"
        Me.colBtnClear.Width = 80
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(106, 13)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "Button Configuration:"
        '
        'btnOpen
        '
        Me.btnOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOpen.Location = New System.Drawing.Point(1025, 12)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(75, 23)
        Me.btnOpen.TabIndex = 20
        Me.btnOpen.Text = "Open"
        Me.btnOpen.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(1106, 12)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 21
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'cboxPlayer
        '
        Me.cboxPlayer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboxPlayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxPlayer.FormattingEnabled = True
        Me.cboxPlayer.Location = New System.Drawing.Point(14, 369)
        Me.cboxPlayer.Name = "cboxPlayer"
        Me.cboxPlayer.Size = New System.Drawing.Size(451, 21)
        Me.cboxPlayer.TabIndex = 59
        '
        'Label10
        '
        Me.Label10.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(11, 352)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(70, 13)
        Me.Label10.TabIndex = 58
        Me.Label10.Text = "Player Name:"
        '
        'btnSetVideos
        '
        Me.btnSetVideos.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSetVideos.Location = New System.Drawing.Point(498, 364)
        Me.btnSetVideos.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSetVideos.Name = "btnSetVideos"
        Me.btnSetVideos.Size = New System.Drawing.Size(184, 28)
        Me.btnSetVideos.TabIndex = 60
        Me.btnSetVideos.Text = "Load Button Setup to Player"
        Me.btnSetVideos.UseVisualStyleBackColor = True
        '
        'btnUSBFlashDriveLoader
        '
        Me.btnUSBFlashDriveLoader.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUSBFlashDriveLoader.Location = New System.Drawing.Point(1034, 362)
        Me.btnUSBFlashDriveLoader.Margin = New System.Windows.Forms.Padding(4)
        Me.btnUSBFlashDriveLoader.Name = "btnUSBFlashDriveLoader"
        Me.btnUSBFlashDriveLoader.Size = New System.Drawing.Size(147, 28)
        Me.btnUSBFlashDriveLoader.TabIndex = 63
        Me.btnUSBFlashDriveLoader.Text = "Publish"
        Me.btnUSBFlashDriveLoader.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.Location = New System.Drawing.Point(12, 412)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(67, 28)
        Me.btnHelp.TabIndex = 64
        Me.btnHelp.Text = "Help"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'Dialog6ButtonCfg2
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(1194, 454)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnUSBFlashDriveLoader)
        Me.Controls.Add(Me.btnSetVideos)
        Me.Controls.Add(Me.cboxPlayer)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnOpen)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DataGridView1)
        Me.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Dialog6ButtonCfg2"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Button Setup"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnOpen As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents cboxPlayer As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents btnSetVideos As System.Windows.Forms.Button
    Friend WithEvents btnUSBFlashDriveLoader As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents colEnable As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colItem As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSource As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPlayMode As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents colLedMode As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents colTransition As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colBtnVideo As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents colBtnPlaylist As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents colBtnPlaylistPlusLayout As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents colTransitionButton As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents colBtnClear As System.Windows.Forms.DataGridViewButtonColumn

End Class
