<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogPlayListEditor2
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
        Me.tbName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbDescription = New System.Windows.Forms.TextBox()
        Me.cbSource = New System.Windows.Forms.ComboBox()
        Me.mlSource = New CalviTo.ucMediaList()
        Me.mlPlaylist = New CalviTo.ucMediaList()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.nudDuration = New System.Windows.Forms.NumericUpDown()
        Me.btnSetDuration = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        CType(Me.nudDuration, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'Label1
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Text = "Playlist Name"
        'tbName
        Me.tbName.Location = New System.Drawing.Point(100, 12)
        Me.tbName.Size = New System.Drawing.Size(250, 20)
        Me.tbName.TabIndex = 0
        'Label2
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 41)
        Me.Label2.Text = "Description"
        'tbDescription
        Me.tbDescription.Location = New System.Drawing.Point(100, 38)
        Me.tbDescription.Size = New System.Drawing.Size(560, 20)
        Me.tbDescription.TabIndex = 1
        'cbSource
        Me.cbSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSource.Items.AddRange(New Object() {"Videos", "Images", "Music", "Streams", "Websites"})
        Me.cbSource.Location = New System.Drawing.Point(12, 70)
        Me.cbSource.Size = New System.Drawing.Size(300, 21)
        Me.cbSource.TabIndex = 2
        'mlSource
        Me.mlSource.CopyOnly = True
        Me.mlSource.Location = New System.Drawing.Point(12, 97)
        Me.mlSource.Size = New System.Drawing.Size(300, 400)
        Me.mlSource.TabIndex = 3
        'btnAdd
        Me.btnAdd.Location = New System.Drawing.Point(318, 220)
        Me.btnAdd.Size = New System.Drawing.Size(54, 23)
        Me.btnAdd.TabIndex = 4
        Me.btnAdd.Text = ">>"
        'btnRemove
        Me.btnRemove.Location = New System.Drawing.Point(318, 250)
        Me.btnRemove.Size = New System.Drawing.Size(54, 23)
        Me.btnRemove.TabIndex = 5
        Me.btnRemove.Text = "<<"
        'mlPlaylist
        Me.mlPlaylist.Location = New System.Drawing.Point(378, 97)
        Me.mlPlaylist.Size = New System.Drawing.Size(300, 400)
        Me.mlPlaylist.TabIndex = 6
        'Label3
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(378, 73)
        Me.Label3.Text = "Duration (seconds)"
        'nudDuration
        Me.nudDuration.Location = New System.Drawing.Point(480, 70)
        Me.nudDuration.Maximum = New Decimal(New Integer() {86400, 0, 0, 0})
        Me.nudDuration.Size = New System.Drawing.Size(70, 20)
        Me.nudDuration.TabIndex = 7
        Me.nudDuration.Value = New Decimal(New Integer() {10, 0, 0, 0})
        'btnSetDuration
        Me.btnSetDuration.Location = New System.Drawing.Point(556, 68)
        Me.btnSetDuration.Size = New System.Drawing.Size(122, 23)
        Me.btnSetDuration.TabIndex = 8
        Me.btnSetDuration.Text = "Set Duration"
        'OK_Button
        Me.OK_Button.Location = New System.Drawing.Point(522, 506)
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.TabIndex = 9
        Me.OK_Button.Text = "OK"
        'Cancel_Button
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(603, 506)
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.TabIndex = 10
        Me.Cancel_Button.Text = "Cancel"
        'DialogPlayListEditor2
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(690, 541)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.tbName, Me.Label2, Me.tbDescription, Me.cbSource, Me.mlSource, Me.btnAdd, Me.btnRemove, Me.mlPlaylist, Me.Label3, Me.nudDuration, Me.btnSetDuration, Me.OK_Button, Me.Cancel_Button})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogPlayListEditor2"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Playlist Editor"
        CType(Me.nudDuration, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbDescription As System.Windows.Forms.TextBox
    Friend WithEvents cbSource As System.Windows.Forms.ComboBox
    Friend WithEvents mlSource As CalviTo.ucMediaList
    Friend WithEvents mlPlaylist As CalviTo.ucMediaList
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents nudDuration As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnSetDuration As System.Windows.Forms.Button
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button

End Class
