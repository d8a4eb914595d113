Partial Public Class ucMediaItem
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblSize As System.Windows.Forms.Label
    Friend WithEvents lblOptional As System.Windows.Forms.Label
    Friend WithEvents lblFileName As System.Windows.Forms.Label

    Private Sub InitializeComponent()
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblSize = New System.Windows.Forms.Label()
        Me.lblOptional = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'lblFileName
        Me.lblFileName.AutoSize = True
        Me.lblFileName.BackColor = System.Drawing.Color.Transparent
        Me.lblFileName.Location = New System.Drawing.Point(109, 8)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(36, 13)
        Me.lblFileName.TabIndex = 0
        Me.lblFileName.Text = "fname"
        'PictureBox1
        Me.PictureBox1.Location = New System.Drawing.Point(3, 8)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(100, 56)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        'lblSize
        Me.lblSize.AutoSize = True
        Me.lblSize.BackColor = System.Drawing.Color.Transparent
        Me.lblSize.Location = New System.Drawing.Point(109, 29)
        Me.lblSize.Name = "lblSize"
        Me.lblSize.Size = New System.Drawing.Size(25, 13)
        Me.lblSize.TabIndex = 2
        Me.lblSize.Text = "size"
        'lblOptional
        Me.lblOptional.AutoSize = True
        Me.lblOptional.Location = New System.Drawing.Point(109, 50)
        Me.lblOptional.Name = "lblOptional"
        Me.lblOptional.Size = New System.Drawing.Size(44, 13)
        Me.lblOptional.TabIndex = 3
        Me.lblOptional.Text = "optional"
        'ucMediaItem
        Me.AllowDrop = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Controls.Add(Me.lblOptional)
        Me.Controls.Add(Me.lblSize)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.lblFileName)
        Me.DoubleBuffered = True
        Me.Margin = New System.Windows.Forms.Padding(3, 3, 3, 5)
        Me.Name = "ucMediaItem"
        Me.Size = New System.Drawing.Size(276, 73)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
