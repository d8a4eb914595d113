<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogButtonTransition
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
        Me.cboxType = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.nudDuration = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboxInMotion = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cboxOutMotion = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.nudPause = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.tbImage = New System.Windows.Forms.TextBox()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(95, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Transition"
        '
        'cboxType
        '
        Me.cboxType.Location = New System.Drawing.Point(110, 12)
        Me.cboxType.Name = "cboxType"
        Me.cboxType.Size = New System.Drawing.Size(198, 21)
        Me.cboxType.TabIndex = 1
        Me.cboxType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxType.FormattingEnabled = True
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(95, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Duration (ms)"
        '
        'nudDuration
        '
        Me.nudDuration.Location = New System.Drawing.Point(110, 42)
        Me.nudDuration.Name = "nudDuration"
        Me.nudDuration.Size = New System.Drawing.Size(80, 20)
        Me.nudDuration.TabIndex = 3
        Me.nudDuration.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudDuration.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.nudDuration.Minimum = New Decimal(New Integer() {1500, 0, 0, 0})
        Me.nudDuration.Value = New Decimal(New Integer() {1500, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 75)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(95, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Entry motion"
        '
        'cboxInMotion
        '
        Me.cboxInMotion.Location = New System.Drawing.Point(110, 72)
        Me.cboxInMotion.Name = "cboxInMotion"
        Me.cboxInMotion.Size = New System.Drawing.Size(198, 21)
        Me.cboxInMotion.TabIndex = 5
        Me.cboxInMotion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxInMotion.FormattingEnabled = True
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 105)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(95, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Exit motion"
        '
        'cboxOutMotion
        '
        Me.cboxOutMotion.Location = New System.Drawing.Point(110, 102)
        Me.cboxOutMotion.Name = "cboxOutMotion"
        Me.cboxOutMotion.Size = New System.Drawing.Size(198, 21)
        Me.cboxOutMotion.TabIndex = 7
        Me.cboxOutMotion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxOutMotion.FormattingEnabled = True
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(12, 135)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(95, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Pause (ms)"
        '
        'nudPause
        '
        Me.nudPause.Location = New System.Drawing.Point(110, 132)
        Me.nudPause.Name = "nudPause"
        Me.nudPause.Size = New System.Drawing.Size(80, 20)
        Me.nudPause.TabIndex = 9
        Me.nudPause.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudPause.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.nudPause.Minimum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.nudPause.Value = New Decimal(New Integer() {500, 0, 0, 0})
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(12, 165)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(95, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Image"
        '
        'tbImage
        '
        Me.tbImage.Location = New System.Drawing.Point(110, 162)
        Me.tbImage.Name = "tbImage"
        Me.tbImage.Size = New System.Drawing.Size(198, 20)
        Me.tbImage.TabIndex = 11
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(152, 195)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.TabIndex = 12
        Me.OK_Button.Text = "OK"
        Me.OK_Button.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Location = New System.Drawing.Point(233, 195)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.TabIndex = 13
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.UseVisualStyleBackColor = True
        '
        'DialogButtonTransition
        '
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(320, 230)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cboxType)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.nudDuration)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cboxInMotion)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cboxOutMotion)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.nudPause)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.tbImage)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogButtonTransition"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Button Transition"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboxType As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents nudDuration As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboxInMotion As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cboxOutMotion As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents nudPause As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents tbImage As System.Windows.Forms.TextBox
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
End Class
