<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogSchedulePublish
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblSchedule = New System.Windows.Forms.Label()
        Me.btnCopyToFlashDrive = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.tbMessages = New System.Windows.Forms.TextBox()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        'Label1
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Text = "Schedule:"
        'lblSchedule
        Me.lblSchedule.AutoSize = True
        Me.lblSchedule.Location = New System.Drawing.Point(80, 15)
        'btnCopyToFlashDrive
        Me.btnCopyToFlashDrive.Location = New System.Drawing.Point(12, 40)
        Me.btnCopyToFlashDrive.Size = New System.Drawing.Size(420, 23)
        Me.btnCopyToFlashDrive.TabIndex = 0
        Me.btnCopyToFlashDrive.Text = "Publish to Folder, SD Card or USB Flash Drive ..."
        'ProgressBar1
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 72)
        Me.ProgressBar1.Size = New System.Drawing.Size(420, 20)
        'tbMessages
        Me.tbMessages.Location = New System.Drawing.Point(12, 100)
        Me.tbMessages.Multiline = True
        Me.tbMessages.ReadOnly = True
        Me.tbMessages.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbMessages.Size = New System.Drawing.Size(420, 150)
        Me.tbMessages.TabStop = False
        'Cancel_Button
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(357, 258)
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Close"
        'DialogSchedulePublish
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(444, 291)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.lblSchedule, Me.btnCopyToFlashDrive, Me.ProgressBar1, Me.tbMessages, Me.Cancel_Button})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogSchedulePublish"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Publish Schedule"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblSchedule As System.Windows.Forms.Label
    Friend WithEvents btnCopyToFlashDrive As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents tbMessages As System.Windows.Forms.TextBox
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button

End Class
