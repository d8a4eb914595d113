<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogScheduleEditor2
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
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cbDefaultPL = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cbDefaultLayout = New System.Windows.Forms.ComboBox()
        Me.lbSchedules = New System.Windows.Forms.ListBox()
        Me.btnAddSchedule = New System.Windows.Forms.Button()
        Me.btnRemoveSchedule = New System.Windows.Forms.Button()
        Me.grpSchedule = New System.Windows.Forms.GroupBox()
        Me.UcScheduleDates1 = New CalviTo.UCScheduleDates()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cbPlaylist = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cbLayout = New System.Windows.Forms.ComboBox()
        Me.chkDaily = New System.Windows.Forms.CheckBox()
        Me.dgvDaily = New System.Windows.Forms.DataGridView()
        Me.colDay = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.colTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPlaylist = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.colLayout = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        CType(Me.dgvDaily, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpSchedule.SuspendLayout()
        Me.SuspendLayout()
        'Label1
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Text = "Schedule Name"
        'tbName
        Me.tbName.Location = New System.Drawing.Point(110, 12)
        Me.tbName.Size = New System.Drawing.Size(250, 20)
        Me.tbName.TabIndex = 0
        'Label2
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(380, 15)
        Me.Label2.Text = "Description"
        'tbDescription
        Me.tbDescription.Location = New System.Drawing.Point(460, 12)
        Me.tbDescription.Size = New System.Drawing.Size(580, 20)
        Me.tbDescription.TabIndex = 1
        'Label3
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 43)
        Me.Label3.Text = "Default Playlist"
        'cbDefaultPL
        Me.cbDefaultPL.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDefaultPL.Location = New System.Drawing.Point(110, 40)
        Me.cbDefaultPL.Size = New System.Drawing.Size(250, 21)
        Me.cbDefaultPL.TabIndex = 2
        'Label4
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(380, 43)
        Me.Label4.Text = "Default Layout"
        'cbDefaultLayout
        Me.cbDefaultLayout.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDefaultLayout.Location = New System.Drawing.Point(460, 40)
        Me.cbDefaultLayout.Size = New System.Drawing.Size(250, 21)
        Me.cbDefaultLayout.TabIndex = 3
        'lbSchedules
        Me.lbSchedules.Location = New System.Drawing.Point(12, 75)
        Me.lbSchedules.Size = New System.Drawing.Size(150, 394)
        Me.lbSchedules.TabIndex = 4
        'btnAddSchedule
        Me.btnAddSchedule.Location = New System.Drawing.Point(12, 480)
        Me.btnAddSchedule.Size = New System.Drawing.Size(70, 23)
        Me.btnAddSchedule.TabIndex = 5
        Me.btnAddSchedule.Text = "Add"
        'btnRemoveSchedule
        Me.btnRemoveSchedule.Location = New System.Drawing.Point(92, 480)
        Me.btnRemoveSchedule.Size = New System.Drawing.Size(70, 23)
        Me.btnRemoveSchedule.TabIndex = 6
        Me.btnRemoveSchedule.Text = "Remove"
        'grpSchedule
        Me.grpSchedule.Controls.AddRange(New System.Windows.Forms.Control() {Me.UcScheduleDates1, Me.Label5, Me.cbPlaylist, Me.Label6, Me.cbLayout, Me.chkDaily, Me.dgvDaily})
        Me.grpSchedule.Enabled = False
        Me.grpSchedule.Location = New System.Drawing.Point(170, 70)
        Me.grpSchedule.Size = New System.Drawing.Size(870, 435)
        Me.grpSchedule.TabIndex = 7
        Me.grpSchedule.Text = "Schedule"
        'UcScheduleDates1
        Me.UcScheduleDates1.Location = New System.Drawing.Point(6, 16)
        Me.UcScheduleDates1.TabIndex = 0
        'Label5
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 98)
        Me.Label5.Text = "Playlist"
        'cbPlaylist
        Me.cbPlaylist.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPlaylist.Location = New System.Drawing.Point(80, 95)
        Me.cbPlaylist.Size = New System.Drawing.Size(250, 21)
        Me.cbPlaylist.TabIndex = 1
        'Label6
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(350, 98)
        Me.Label6.Text = "Layout"
        'cbLayout
        Me.cbLayout.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbLayout.Location = New System.Drawing.Point(410, 95)
        Me.cbLayout.Size = New System.Drawing.Size(250, 21)
        Me.cbLayout.TabIndex = 2
        'chkDaily
        Me.chkDaily.AutoSize = True
        Me.chkDaily.Location = New System.Drawing.Point(12, 125)
        Me.chkDaily.TabIndex = 3
        Me.chkDaily.Text = "Daily items instead (each plays from its time of day on the day given)"
        'colDay
        Me.colDay.HeaderText = "Day"
        Me.colDay.Name = "colDay"
        Me.colDay.Width = 120
        'colTime
        Me.colTime.HeaderText = "Time (hh:mm)"
        Me.colTime.Name = "colTime"
        'colPlaylist
        Me.colPlaylist.HeaderText = "Playlist"
        Me.colPlaylist.Name = "colPlaylist"
        Me.colPlaylist.Width = 280
        'colLayout
        Me.colLayout.HeaderText = "Layout"
        Me.colLayout.Name = "colLayout"
        Me.colLayout.Width = 280
        'dgvDaily
        Me.dgvDaily.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colDay, Me.colTime, Me.colPlaylist, Me.colLayout})
        Me.dgvDaily.Location = New System.Drawing.Point(12, 150)
        Me.dgvDaily.RowHeadersWidth = 30
        Me.dgvDaily.Size = New System.Drawing.Size(850, 275)
        Me.dgvDaily.TabIndex = 4
        'OK_Button
        Me.OK_Button.Location = New System.Drawing.Point(884, 515)
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.TabIndex = 8
        Me.OK_Button.Text = "OK"
        'Cancel_Button
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(965, 515)
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.TabIndex = 9
        Me.Cancel_Button.Text = "Cancel"
        'DialogScheduleEditor2
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(1052, 550)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.tbName, Me.Label2, Me.tbDescription, Me.Label3, Me.cbDefaultPL, Me.Label4, Me.cbDefaultLayout, Me.lbSchedules, Me.btnAddSchedule, Me.btnRemoveSchedule, Me.grpSchedule, Me.OK_Button, Me.Cancel_Button})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogScheduleEditor2"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Schedule Editor"
        CType(Me.dgvDaily, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpSchedule.ResumeLayout(False)
        Me.grpSchedule.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbDefaultPL As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cbDefaultLayout As System.Windows.Forms.ComboBox
    Friend WithEvents lbSchedules As System.Windows.Forms.ListBox
    Friend WithEvents btnAddSchedule As System.Windows.Forms.Button
    Friend WithEvents btnRemoveSchedule As System.Windows.Forms.Button
    Friend WithEvents grpSchedule As System.Windows.Forms.GroupBox
    Friend WithEvents UcScheduleDates1 As CalviTo.UCScheduleDates
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cbPlaylist As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cbLayout As System.Windows.Forms.ComboBox
    Friend WithEvents chkDaily As System.Windows.Forms.CheckBox
    Friend WithEvents dgvDaily As System.Windows.Forms.DataGridView
    Friend WithEvents colDay As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents colTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPlaylist As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents colLayout As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button

End Class
