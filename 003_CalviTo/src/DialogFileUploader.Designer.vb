<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogFileUploader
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
        Me.tbIP = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboxType = New System.Windows.Forms.ComboBox()
        Me.lbFiles = New System.Windows.Forms.ListBox()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.tbMessages = New System.Windows.Forms.TextBox()
        Me.btnSend = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(90, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Player IP"
        '
        'tbIP
        '
        Me.tbIP.Location = New System.Drawing.Point(110, 12)
        Me.tbIP.Name = "tbIP"
        Me.tbIP.Size = New System.Drawing.Size(150, 20)
        Me.tbIP.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(270, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "File type"
        '
        'cboxType
        '
        Me.cboxType.Location = New System.Drawing.Point(335, 12)
        Me.cboxType.Name = "cboxType"
        Me.cboxType.Size = New System.Drawing.Size(133, 21)
        Me.cboxType.TabIndex = 3
        Me.cboxType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxType.FormattingEnabled = True
        '
        'lbFiles
        '
        Me.lbFiles.Location = New System.Drawing.Point(12, 42)
        Me.lbFiles.Name = "lbFiles"
        Me.lbFiles.Size = New System.Drawing.Size(375, 180)
        Me.lbFiles.TabIndex = 4
        Me.lbFiles.FormattingEnabled = True
        Me.lbFiles.IntegralHeight = False
        Me.lbFiles.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(393, 42)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(75, 23)
        Me.btnAdd.TabIndex = 5
        Me.btnAdd.Text = "Add..."
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 230)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(456, 18)
        Me.ProgressBar1.TabIndex = 7
        '
        'tbMessages
        '
        Me.tbMessages.Location = New System.Drawing.Point(12, 256)
        Me.tbMessages.Name = "tbMessages"
        Me.tbMessages.Size = New System.Drawing.Size(456, 100)
        Me.tbMessages.TabIndex = 8
        Me.tbMessages.Multiline = True
        Me.tbMessages.ReadOnly = True
        Me.tbMessages.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        '
        'btnSend
        '
        Me.btnSend.Location = New System.Drawing.Point(312, 365)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(75, 23)
        Me.btnSend.TabIndex = 9
        Me.btnSend.Text = "Send"
        Me.btnSend.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(393, 365)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 10
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'DialogFileUploader
        '
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(480, 400)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tbIP)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cboxType)
        Me.Controls.Add(Me.lbFiles)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.tbMessages)
        Me.Controls.Add(Me.btnSend)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogFileUploader"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "File Uploader"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbIP As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboxType As System.Windows.Forms.ComboBox
    Friend WithEvents lbFiles As System.Windows.Forms.ListBox
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents tbMessages As System.Windows.Forms.TextBox
    Friend WithEvents btnSend As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
