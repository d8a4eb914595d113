<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogScriptToolProgress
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
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.tbStatus = New System.Windows.Forms.TextBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.bw = New System.ComponentModel.BackgroundWorker()
        Me.SuspendLayout()
        'ProgressBar1
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 12)
        Me.ProgressBar1.Size = New System.Drawing.Size(420, 23)
        'tbStatus
        Me.tbStatus.Location = New System.Drawing.Point(12, 41)
        Me.tbStatus.Multiline = True
        Me.tbStatus.ReadOnly = True
        Me.tbStatus.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbStatus.Size = New System.Drawing.Size(420, 100)
        Me.tbStatus.TabStop = False
        'btnCancel
        Me.btnCancel.Location = New System.Drawing.Point(357, 147)
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "Cancel"
        'bw
        Me.bw.WorkerReportsProgress = True
        Me.bw.WorkerSupportsCancellation = True
        'DialogScriptToolProgress
        Me.ClientSize = New System.Drawing.Size(444, 182)
        Me.ControlBox = False
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ProgressBar1, Me.tbStatus, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "DialogScriptToolProgress"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents tbStatus As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents bw As System.ComponentModel.BackgroundWorker

End Class
