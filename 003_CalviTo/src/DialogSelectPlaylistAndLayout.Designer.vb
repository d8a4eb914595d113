<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogSelectPlaylistAndLayout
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
        Me.cboxPlaylist = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboxLayout = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.nudTimeout = New System.Windows.Forms.NumericUpDown()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Playlist"
        '
        'cboxPlaylist
        '
        Me.cboxPlaylist.Location = New System.Drawing.Point(110, 12)
        Me.cboxPlaylist.Name = "cboxPlaylist"
        Me.cboxPlaylist.Size = New System.Drawing.Size(198, 21)
        Me.cboxPlaylist.TabIndex = 1
        Me.cboxPlaylist.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxPlaylist.FormattingEnabled = True
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Layout"
        '
        'cboxLayout
        '
        Me.cboxLayout.Location = New System.Drawing.Point(110, 42)
        Me.cboxLayout.Name = "cboxLayout"
        Me.cboxLayout.Size = New System.Drawing.Size(198, 21)
        Me.cboxLayout.TabIndex = 3
        Me.cboxLayout.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxLayout.FormattingEnabled = True
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 75)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(95, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Timeout (s)"
        '
        'nudTimeout
        '
        Me.nudTimeout.Location = New System.Drawing.Point(110, 72)
        Me.nudTimeout.Name = "nudTimeout"
        Me.nudTimeout.Size = New System.Drawing.Size(80, 20)
        Me.nudTimeout.TabIndex = 5
        Me.nudTimeout.Maximum = New Decimal(New Integer() {86400, 0, 0, 0})
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(152, 135)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.TabIndex = 6
        Me.OK_Button.Text = "OK"
        Me.OK_Button.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Location = New System.Drawing.Point(233, 135)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.TabIndex = 7
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.UseVisualStyleBackColor = True
        '
        'DialogSelectPlaylistAndLayout
        '
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(320, 170)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cboxPlaylist)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cboxLayout)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.nudTimeout)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogSelectPlaylistAndLayout"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Playlist and Layout"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboxPlaylist As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboxLayout As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents nudTimeout As System.Windows.Forms.NumericUpDown
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
End Class
