<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogPlaybackSync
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
        Me.DGVPlayers = New System.Windows.Forms.DataGridView()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnGetConfiguration = New System.Windows.Forms.Button()
        Me.btnSelectAll = New System.Windows.Forms.Button()
        Me.btnSelectNone = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.ColSelect = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ColPlayer = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColSyncSource = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ColSyncClient = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ColNoSync = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ColOffsetAdjust = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ColColorCode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.DGVPlayers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DGVPlayers
        '
        Me.DGVPlayers.AllowUserToAddRows = False
        Me.DGVPlayers.AllowUserToDeleteRows = False
        Me.DGVPlayers.AllowUserToResizeColumns = False
        Me.DGVPlayers.AllowUserToResizeRows = False
        Me.DGVPlayers.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DGVPlayers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DGVPlayers.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColSelect, Me.ColPlayer, Me.ColSyncSource, Me.ColSyncClient, Me.ColNoSync, Me.ColOffsetAdjust, Me.ColColorCode})
        Me.DGVPlayers.Location = New System.Drawing.Point(12, 35)
        Me.DGVPlayers.Name = "DGVPlayers"
        Me.DGVPlayers.RowHeadersVisible = False
        Me.DGVPlayers.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGVPlayers.Size = New System.Drawing.Size(710, 260)
        Me.DGVPlayers.TabIndex = 1
        '
        'btnApply
        '
        Me.btnApply.CausesValidation = False
        Me.btnApply.Location = New System.Drawing.Point(12, 310)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(141, 23)
        Me.btnApply.TabIndex = 2
        Me.btnApply.Text = "Apply Configuraton"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExit.Location = New System.Drawing.Point(647, 310)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(75, 23)
        Me.btnExit.TabIndex = 3
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnGetConfiguration
        '
        Me.btnGetConfiguration.Location = New System.Drawing.Point(171, 310)
        Me.btnGetConfiguration.Name = "btnGetConfiguration"
        Me.btnGetConfiguration.Size = New System.Drawing.Size(149, 23)
        Me.btnGetConfiguration.TabIndex = 4
        Me.btnGetConfiguration.Text = "Get Configuration"
        Me.btnGetConfiguration.UseVisualStyleBackColor = True
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Location = New System.Drawing.Point(12, 6)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(84, 23)
        Me.btnSelectAll.TabIndex = 5
        Me.btnSelectAll.Text = "Select All"
        Me.btnSelectAll.UseVisualStyleBackColor = True
        '
        'btnSelectNone
        '
        Me.btnSelectNone.Location = New System.Drawing.Point(111, 6)
        Me.btnSelectNone.Name = "btnSelectNone"
        Me.btnSelectNone.Size = New System.Drawing.Size(84, 23)
        Me.btnSelectNone.TabIndex = 6
        Me.btnSelectNone.Text = "Select None"
        Me.btnSelectNone.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(647, 6)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(75, 23)
        Me.btnHelp.TabIndex = 7
        Me.btnHelp.Text = "Help"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'ColSelect
        '
        Me.ColSelect.HeaderText = "Select"
        Me.ColSelect.Name = "ColSelect"
        '
        'ColPlayer
        '
        Me.ColPlayer.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ColPlayer.FillWeight = 79.18781!
        Me.ColPlayer.HeaderText = "Player"
        Me.ColPlayer.Name = "ColPlayer"
        Me.ColPlayer.Width = 280
        '
        'ColSyncSource
        '
        Me.ColSyncSource.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ColSyncSource.FillWeight = 162.4366!
        Me.ColSyncSource.HeaderText = "Sync Source"
        Me.ColSyncSource.Name = "ColSyncSource"
        Me.ColSyncSource.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColSyncSource.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ColSyncSource.Width = 80
        '
        'ColSyncClient
        '
        Me.ColSyncClient.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ColSyncClient.FillWeight = 79.18781!
        Me.ColSyncClient.HeaderText = "Sync Client"
        Me.ColSyncClient.Name = "ColSyncClient"
        Me.ColSyncClient.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColSyncClient.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ColSyncClient.Width = 80
        '
        'ColNoSync
        '
        Me.ColNoSync.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ColNoSync.FillWeight = 79.18781!
        Me.ColNoSync.HeaderText = "No Sync"
        Me.ColNoSync.Name = "ColNoSync"
        Me.ColNoSync.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColNoSync.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ColNoSync.Width = 80
        '
        'ColOffsetAdjust
        '
        Me.ColOffsetAdjust.FalseValue = ""
        Me.ColOffsetAdjust.HeaderText = "Offset Adjust"
        Me.ColOffsetAdjust.Name = "ColOffsetAdjust"
        Me.ColOffsetAdjust.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ColOffsetAdjust.TrueValue = ""
        '
        'ColColorCode
        '
        Me.ColColorCode.HeaderText = "Column1"
        Me.ColColorCode.Name = "ColColorCode"
        Me.ColColorCode.Visible = False
        '
        'DialogPlaybackSync
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnExit
        Me.ClientSize = New System.Drawing.Size(756, 345)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnSelectNone)
        Me.Controls.Add(Me.btnSelectAll)
        Me.Controls.Add(Me.btnGetConfiguration)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.DGVPlayers)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogPlaybackSync"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Playback Sync Configuration"
        CType(Me.DGVPlayers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DGVPlayers As System.Windows.Forms.DataGridView
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnGetConfiguration As System.Windows.Forms.Button
    Friend WithEvents btnSelectAll As System.Windows.Forms.Button
    Friend WithEvents btnSelectNone As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents ColSelect As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ColPlayer As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColSyncSource As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ColSyncClient As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ColNoSync As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ColOffsetAdjust As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ColColorCode As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
