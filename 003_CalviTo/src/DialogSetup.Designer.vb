<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogSetup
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbMPlayer = New System.Windows.Forms.TextBox()
        Me.btnMPlayer = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbFFmpeg = New System.Windows.Forms.TextBox()
        Me.btnFFmpeg = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(200, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "MPlayer program"
        '
        'tbMPlayer
        '
        Me.tbMPlayer.Location = New System.Drawing.Point(12, 28)
        Me.tbMPlayer.Name = "tbMPlayer"
        Me.tbMPlayer.Size = New System.Drawing.Size(375, 20)
        Me.tbMPlayer.TabIndex = 1
        '
        'btnMPlayer
        '
        Me.btnMPlayer.Location = New System.Drawing.Point(393, 26)
        Me.btnMPlayer.Name = "btnMPlayer"
        Me.btnMPlayer.Size = New System.Drawing.Size(75, 23)
        Me.btnMPlayer.TabIndex = 2
        Me.btnMPlayer.Text = "Browse..."
        Me.btnMPlayer.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(200, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "FFmpeg program"
        '
        'tbFFmpeg
        '
        Me.tbFFmpeg.Location = New System.Drawing.Point(12, 74)
        Me.tbFFmpeg.Name = "tbFFmpeg"
        Me.tbFFmpeg.Size = New System.Drawing.Size(375, 20)
        Me.tbFFmpeg.TabIndex = 4
        '
        'btnFFmpeg
        '
        Me.btnFFmpeg.Location = New System.Drawing.Point(393, 72)
        Me.btnFFmpeg.Name = "btnFFmpeg"
        Me.btnFFmpeg.Size = New System.Drawing.Size(75, 23)
        Me.btnFFmpeg.TabIndex = 5
        Me.btnFFmpeg.Text = "Browse..."
        Me.btnFFmpeg.UseVisualStyleBackColor = True
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(312, 115)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.TabIndex = 6
        Me.OK_Button.Text = "OK"
        Me.OK_Button.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Location = New System.Drawing.Point(393, 115)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.TabIndex = 7
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.UseVisualStyleBackColor = True
        '
        'DialogSetup
        '
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(480, 150)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tbMPlayer)
        Me.Controls.Add(Me.btnMPlayer)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.tbFFmpeg)
        Me.Controls.Add(Me.btnFFmpeg)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogSetup"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Setup"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbMPlayer As System.Windows.Forms.TextBox
    Friend WithEvents btnMPlayer As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbFFmpeg As System.Windows.Forms.TextBox
    Friend WithEvents btnFFmpeg As System.Windows.Forms.Button
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
End Class
