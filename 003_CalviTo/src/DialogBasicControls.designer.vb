<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogBasicControls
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
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cbPlayer = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnBasicControlHelp = New System.Windows.Forms.Button()
        Me.SuspendLayout
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(491, 499)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "Exit"
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = true
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Location = New System.Drawing.Point(8, 39)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(550, 454)
        Me.Panel1.TabIndex = 1
        '
        'cbPlayer
        '
        Me.cbPlayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPlayer.FormattingEnabled = true
        Me.cbPlayer.Location = New System.Drawing.Point(66, 12)
        Me.cbPlayer.Name = "cbPlayer"
        Me.cbPlayer.Size = New System.Drawing.Size(323, 21)
        Me.cbPlayer.TabIndex = 38
        '
        'Label7
        '
        Me.Label7.AutoSize = true
        Me.Label7.Location = New System.Drawing.Point(8, 15)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(39, 13)
        Me.Label7.TabIndex = 39
        Me.Label7.Text = "Player "
        '
        'btnBasicControlHelp
        '
        Me.btnBasicControlHelp.Location = New System.Drawing.Point(8, 499)
        Me.btnBasicControlHelp.Name = "btnBasicControlHelp"
        Me.btnBasicControlHelp.Size = New System.Drawing.Size(75, 23)
        Me.btnBasicControlHelp.TabIndex = 40
        Me.btnBasicControlHelp.Text = "Help"
        Me.btnBasicControlHelp.UseVisualStyleBackColor = true
        '
        'DialogBasicControls
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = true
        Me.ClientSize = New System.Drawing.Size(571, 534)
        Me.Controls.Add(Me.btnBasicControlHelp)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.cbPlayer)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "DialogBasicControls"
        Me.ShowInTaskbar = false
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Player Basic Controls"
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cbPlayer As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btnBasicControlHelp As System.Windows.Forms.Button

End Class
