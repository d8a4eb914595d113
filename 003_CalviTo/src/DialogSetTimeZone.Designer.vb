Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogSetTimeZone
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
        Me.btnSetTimeZone = New System.Windows.Forms.Button()
        Me.tbTimeZone = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbPlayer = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.tbMessages = New System.Windows.Forms.TextBox()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnGetTimeZone = New System.Windows.Forms.Button()
        Me.btnGetTime = New System.Windows.Forms.Button()
        Me.tbPlayerTime = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.rbUSCanada = New System.Windows.Forms.RadioButton()
        Me.rbAll = New System.Windows.Forms.RadioButton()
        Me.cboxTimeZones = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnSetTimeZone
        '
        Me.btnSetTimeZone.Location = New System.Drawing.Point(525, 281)
        Me.btnSetTimeZone.Name = "btnSetTimeZone"
        Me.btnSetTimeZone.Size = New System.Drawing.Size(131, 23)
        Me.btnSetTimeZone.TabIndex = 49
        Me.btnSetTimeZone.Text = "Set Time Zone"
        Me.btnSetTimeZone.UseVisualStyleBackColor = True
        '
        'tbTimeZone
        '
        Me.tbTimeZone.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbTimeZone.Location = New System.Drawing.Point(11, 220)
        Me.tbTimeZone.Name = "tbTimeZone"
        Me.tbTimeZone.ReadOnly = True
        Me.tbTimeZone.Size = New System.Drawing.Size(493, 21)
        Me.tbTimeZone.TabIndex = 48
        Me.tbTimeZone.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 84)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(62, 13)
        Me.Label2.TabIndex = 47
        Me.Label2.Text = "Player Time"
        '
        'cbPlayer
        '
        Me.cbPlayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPlayer.FormattingEnabled = True
        Me.cbPlayer.Location = New System.Drawing.Point(12, 35)
        Me.cbPlayer.Name = "cbPlayer"
        Me.cbPlayer.Size = New System.Drawing.Size(641, 21)
        Me.cbPlayer.TabIndex = 44
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(5, -13)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(39, 13)
        Me.Label7.TabIndex = 45
        Me.Label7.Text = "Player "
        '
        'tbMessages
        '
        Me.tbMessages.Location = New System.Drawing.Point(11, 334)
        Me.tbMessages.Multiline = True
        Me.tbMessages.Name = "tbMessages"
        Me.tbMessages.ReadOnly = True
        Me.tbMessages.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbMessages.Size = New System.Drawing.Size(645, 86)
        Me.tbMessages.TabIndex = 42
        Me.tbMessages.WordWrap = False
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(301, 440)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(75, 23)
        Me.btnExit.TabIndex = 43
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 50
        Me.Label1.Text = "Player "
        '
        'btnGetTimeZone
        '
        Me.btnGetTimeZone.Location = New System.Drawing.Point(525, 220)
        Me.btnGetTimeZone.Name = "btnGetTimeZone"
        Me.btnGetTimeZone.Size = New System.Drawing.Size(131, 23)
        Me.btnGetTimeZone.TabIndex = 55
        Me.btnGetTimeZone.Text = "Get Time Zone"
        Me.btnGetTimeZone.UseVisualStyleBackColor = True
        '
        'btnGetTime
        '
        Me.btnGetTime.Location = New System.Drawing.Point(525, 100)
        Me.btnGetTime.Name = "btnGetTime"
        Me.btnGetTime.Size = New System.Drawing.Size(131, 23)
        Me.btnGetTime.TabIndex = 57
        Me.btnGetTime.Text = "Get Time"
        Me.btnGetTime.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnGetTime.UseVisualStyleBackColor = True
        '
        'tbPlayerTime
        '
        Me.tbPlayerTime.Location = New System.Drawing.Point(11, 101)
        Me.tbPlayerTime.Name = "tbPlayerTime"
        Me.tbPlayerTime.ReadOnly = True
        Me.tbPlayerTime.Size = New System.Drawing.Size(493, 20)
        Me.tbPlayerTime.TabIndex = 58
        Me.tbPlayerTime.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 265)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(91, 13)
        Me.Label3.TabIndex = 63
        Me.Label3.Text = "Select Time Zone"
        '
        'rbUSCanada
        '
        Me.rbUSCanada.AutoSize = True
        Me.rbUSCanada.Checked = True
        Me.rbUSCanada.Location = New System.Drawing.Point(156, 258)
        Me.rbUSCanada.Name = "rbUSCanada"
        Me.rbUSCanada.Size = New System.Drawing.Size(82, 17)
        Me.rbUSCanada.TabIndex = 62
        Me.rbUSCanada.TabStop = True
        Me.rbUSCanada.Text = "US/Canada"
        Me.rbUSCanada.UseVisualStyleBackColor = True
        '
        'rbAll
        '
        Me.rbAll.AutoSize = True
        Me.rbAll.Location = New System.Drawing.Point(261, 258)
        Me.rbAll.Name = "rbAll"
        Me.rbAll.Size = New System.Drawing.Size(36, 17)
        Me.rbAll.TabIndex = 61
        Me.rbAll.Text = "All"
        Me.rbAll.UseVisualStyleBackColor = True
        '
        'cboxTimeZones
        '
        Me.cboxTimeZones.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxTimeZones.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboxTimeZones.FormattingEnabled = True
        Me.cboxTimeZones.Location = New System.Drawing.Point(11, 281)
        Me.cboxTimeZones.Name = "cboxTimeZones"
        Me.cboxTimeZones.Size = New System.Drawing.Size(492, 23)
        Me.cboxTimeZones.Sorted = True
        Me.cboxTimeZones.TabIndex = 60
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(9, 204)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(90, 13)
        Me.Label4.TabIndex = 64
        Me.Label4.Text = "Player Time Zone"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(9, 138)
        Me.Label5.MaximumSize = New System.Drawing.Size(600, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(592, 26)
        Me.Label5.TabIndex = 65
        Me.Label5.Text = "NOTE: Player time is usually set to automatic and cannot be changed here. You ca" & _
    "n, however, set the time zone below. For more options, refer to player manual."
        '
        'DialogSetTimeZone
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(677, 482)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnGetTimeZone)
        Me.Controls.Add(Me.tbTimeZone)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.rbUSCanada)
        Me.Controls.Add(Me.rbAll)
        Me.Controls.Add(Me.cboxTimeZones)
        Me.Controls.Add(Me.tbPlayerTime)
        Me.Controls.Add(Me.btnGetTime)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.cbPlayer)
        Me.Controls.Add(Me.tbMessages)
        Me.Controls.Add(Me.btnSetTimeZone)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogSetTimeZone"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Set Time Zone"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSetTimeZone As System.Windows.Forms.Button
    Friend WithEvents tbTimeZone As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbPlayer As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents tbMessages As System.Windows.Forms.TextBox
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnGetTimeZone As System.Windows.Forms.Button
    Friend WithEvents btnGetTime As System.Windows.Forms.Button
    Friend WithEvents tbPlayerTime As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents rbUSCanada As System.Windows.Forms.RadioButton
    Friend WithEvents rbAll As System.Windows.Forms.RadioButton
    Friend WithEvents cboxTimeZones As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label

End Class
