<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCPlaylistPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.btnClearAll = New System.Windows.Forms.Button()
        Me.btnClearSelected = New System.Windows.Forms.Button()
        Me.btnNewPlaylist = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnClearAll
        '
        Me.btnClearAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClearAll.AutoSize = True
        Me.btnClearAll.Location = New System.Drawing.Point(627, 13)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(56, 33)
        Me.btnClearAll.TabIndex = 21
        Me.btnClearAll.Text = "All"
        Me.btnClearAll.UseVisualStyleBackColor = True
        '
        'btnClearSelected
        '
        Me.btnClearSelected.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClearSelected.AutoSize = True
        Me.btnClearSelected.Location = New System.Drawing.Point(530, 13)
        Me.btnClearSelected.Name = "btnClearSelected"
        Me.btnClearSelected.Size = New System.Drawing.Size(75, 33)
        Me.btnClearSelected.TabIndex = 20
        Me.btnClearSelected.Text = "Selected"
        Me.btnClearSelected.UseVisualStyleBackColor = True
        '
        'btnNewPlaylist
        '
        Me.btnNewPlaylist.AutoSize = True
        Me.btnNewPlaylist.Location = New System.Drawing.Point(21, 13)
        Me.btnNewPlaylist.Name = "btnNewPlaylist"
        Me.btnNewPlaylist.Size = New System.Drawing.Size(103, 33)
        Me.btnNewPlaylist.TabIndex = 19
        Me.btnNewPlaylist.Text = "New Playlist"
        Me.btnNewPlaylist.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(21, 52)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(662, 326)
        Me.DataGridView1.TabIndex = 18
        '
        'UCPlaylistPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnClearAll)
        Me.Controls.Add(Me.btnClearSelected)
        Me.Controls.Add(Me.btnNewPlaylist)
        Me.Controls.Add(Me.DataGridView1)
        Me.Name = "UCPlaylistPanel"
        Me.Size = New System.Drawing.Size(707, 394)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnClearAll As System.Windows.Forms.Button
    Friend WithEvents btnClearSelected As System.Windows.Forms.Button
    Friend WithEvents btnNewPlaylist As System.Windows.Forms.Button
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView

End Class
