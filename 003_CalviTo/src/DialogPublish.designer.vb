<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogPublish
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
        Me.components = New System.ComponentModel.Container()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.cboxTemplate = New System.Windows.Forms.ComboBox()
        Me.lblPlaylist = New System.Windows.Forms.Label()
        Me.cboxPlaylist = New System.Windows.Forms.ComboBox()
        Me.lblTemplate = New System.Windows.Forms.Label()
        Me.tbHelp = New System.Windows.Forms.TextBox()
        Me.btnCopyToFlashDrive = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnPickLayout = New System.Windows.Forms.Button()
        Me.btnPickPlaylist = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(416, 226)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 35)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Exit"
        '
        'cboxTemplate
        '
        Me.cboxTemplate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxTemplate.FormattingEnabled = True
        Me.cboxTemplate.Location = New System.Drawing.Point(15, 142)
        Me.cboxTemplate.Name = "cboxTemplate"
        Me.cboxTemplate.Size = New System.Drawing.Size(380, 21)
        Me.cboxTemplate.TabIndex = 31
        '
        'lblPlaylist
        '
        Me.lblPlaylist.AutoSize = True
        Me.lblPlaylist.Location = New System.Drawing.Point(15, 73)
        Me.lblPlaylist.Name = "lblPlaylist"
        Me.lblPlaylist.Size = New System.Drawing.Size(39, 13)
        Me.lblPlaylist.TabIndex = 30
        Me.lblPlaylist.Text = "Playlist"
        '
        'cboxPlaylist
        '
        Me.cboxPlaylist.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxPlaylist.FormattingEnabled = True
        Me.cboxPlaylist.Location = New System.Drawing.Point(15, 89)
        Me.cboxPlaylist.Name = "cboxPlaylist"
        Me.cboxPlaylist.Size = New System.Drawing.Size(380, 21)
        Me.cboxPlaylist.TabIndex = 29
        '
        'lblTemplate
        '
        Me.lblTemplate.AutoSize = True
        Me.lblTemplate.Location = New System.Drawing.Point(15, 123)
        Me.lblTemplate.Name = "lblTemplate"
        Me.lblTemplate.Size = New System.Drawing.Size(39, 13)
        Me.lblTemplate.TabIndex = 28
        Me.lblTemplate.Text = "Layout"
        '
        'tbHelp
        '
        Me.tbHelp.Location = New System.Drawing.Point(15, 13)
        Me.tbHelp.Multiline = True
        Me.tbHelp.Name = "tbHelp"
        Me.tbHelp.ReadOnly = True
        Me.tbHelp.Size = New System.Drawing.Size(453, 44)
        Me.tbHelp.TabIndex = 32
        Me.tbHelp.Text = "From this dialog, you can copy media files and layout files to an SD card that ca" & _
    "n be inserted in the media player. A network connection is not required."
        '
        'btnCopyToFlashDrive
        '
        Me.btnCopyToFlashDrive.Location = New System.Drawing.Point(333, 226)
        Me.btnCopyToFlashDrive.Name = "btnCopyToFlashDrive"
        Me.btnCopyToFlashDrive.Size = New System.Drawing.Size(77, 35)
        Me.btnCopyToFlashDrive.TabIndex = 33
        Me.btnCopyToFlashDrive.Text = "Publish"
        Me.btnCopyToFlashDrive.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(15, 205)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(466, 10)
        Me.ProgressBar1.TabIndex = 38
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 189)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 13)
        Me.Label1.TabIndex = 39
        Me.Label1.Text = "Copy Progress"
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(15, 226)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(75, 35)
        Me.btnHelp.TabIndex = 41
        Me.btnHelp.Text = "Help"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'btnPickLayout
        '
        Me.btnPickLayout.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPickLayout.Location = New System.Drawing.Point(408, 140)
        Me.btnPickLayout.Name = "btnPickLayout"
        Me.btnPickLayout.Size = New System.Drawing.Size(75, 23)
        Me.btnPickLayout.TabIndex = 42
        Me.btnPickLayout.Text = "Pick"
        Me.btnPickLayout.UseVisualStyleBackColor = True
        '
        'btnPickPlaylist
        '
        Me.btnPickPlaylist.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPickPlaylist.Location = New System.Drawing.Point(408, 89)
        Me.btnPickPlaylist.Name = "btnPickPlaylist"
        Me.btnPickPlaylist.Size = New System.Drawing.Size(75, 23)
        Me.btnPickPlaylist.TabIndex = 43
        Me.btnPickPlaylist.Text = "Pick"
        Me.btnPickPlaylist.UseVisualStyleBackColor = True
        '
        'DialogPublish
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(498, 281)
        Me.Controls.Add(Me.btnPickPlaylist)
        Me.Controls.Add(Me.btnPickLayout)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.btnCopyToFlashDrive)
        Me.Controls.Add(Me.tbHelp)
        Me.Controls.Add(Me.cboxTemplate)
        Me.Controls.Add(Me.lblPlaylist)
        Me.Controls.Add(Me.cboxPlaylist)
        Me.Controls.Add(Me.lblTemplate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogPublish"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Publish Playlist and Layout"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents cboxTemplate As System.Windows.Forms.ComboBox
    Friend WithEvents lblPlaylist As System.Windows.Forms.Label
    Friend WithEvents cboxPlaylist As System.Windows.Forms.ComboBox
    Friend WithEvents lblTemplate As System.Windows.Forms.Label
    Friend WithEvents tbHelp As System.Windows.Forms.TextBox
    Friend WithEvents btnCopyToFlashDrive As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnHelp As System.Windows.Forms.Button

    Friend WithEvents btnPickLayout As System.Windows.Forms.Button
    Friend WithEvents btnPickPlaylist As System.Windows.Forms.Button
End Class
