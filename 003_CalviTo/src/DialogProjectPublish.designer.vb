<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogProjectPublish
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
        Me.btnPickLayout = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.btnPublish = New System.Windows.Forms.Button()
        Me.tbHelp = New System.Windows.Forms.TextBox()
        Me.cboxProjects = New System.Windows.Forms.ComboBox()
        Me.lblTemplate = New System.Windows.Forms.Label()
        Me.cboxTemplate = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'btnPickLayout
        '
        Me.btnPickLayout.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPickLayout.Location = New System.Drawing.Point(405, 139)
        Me.btnPickLayout.Name = "btnPickLayout"
        Me.btnPickLayout.Size = New System.Drawing.Size(75, 23)
        Me.btnPickLayout.TabIndex = 50
        Me.btnPickLayout.Text = "Pick"
        Me.btnPickLayout.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(12, 225)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(75, 35)
        Me.btnHelp.TabIndex = 49
        Me.btnHelp.Text = "Help"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 204)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(466, 10)
        Me.ProgressBar1.TabIndex = 48
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(413, 225)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 35)
        Me.Cancel_Button.TabIndex = 43
        Me.Cancel_Button.Text = "Exit"
        '
        'btnPublish
        '
        Me.btnPublish.Location = New System.Drawing.Point(330, 225)
        Me.btnPublish.Name = "btnPublish"
        Me.btnPublish.Size = New System.Drawing.Size(77, 35)
        Me.btnPublish.TabIndex = 47
        Me.btnPublish.Text = "Publish"
        Me.btnPublish.UseVisualStyleBackColor = True
        '
        'tbHelp
        '
        Me.tbHelp.Location = New System.Drawing.Point(12, 12)
        Me.tbHelp.Multiline = True
        Me.tbHelp.Name = "tbHelp"
        Me.tbHelp.ReadOnly = True
        Me.tbHelp.Size = New System.Drawing.Size(466, 44)
        Me.tbHelp.TabIndex = 46
        Me.tbHelp.Text = "From this dialog, you can publish all files needed for a kiosk project to an SD c" & _
    "ard that can be inserted in the media player. A network connection is not requir" & _
    "ed."
        '
        'cboxProjects
        '
        Me.cboxProjects.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxProjects.FormattingEnabled = True
        Me.cboxProjects.Location = New System.Drawing.Point(12, 141)
        Me.cboxProjects.Name = "cboxProjects"
        Me.cboxProjects.Size = New System.Drawing.Size(380, 21)
        Me.cboxProjects.TabIndex = 45
        '
        'lblTemplate
        '
        Me.lblTemplate.AutoSize = True
        Me.lblTemplate.Location = New System.Drawing.Point(12, 122)
        Me.lblTemplate.Name = "lblTemplate"
        Me.lblTemplate.Size = New System.Drawing.Size(69, 13)
        Me.lblTemplate.TabIndex = 44
        Me.lblTemplate.Text = "Kiosk Project"
        '
        'cboxTemplate
        '
        Me.cboxTemplate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxTemplate.FormattingEnabled = True
        Me.cboxTemplate.Location = New System.Drawing.Point(12, 141)
        Me.cboxTemplate.Name = "cboxTemplate"
        Me.cboxTemplate.Size = New System.Drawing.Size(380, 21)
        Me.cboxTemplate.TabIndex = 45
        '
        'DialogProjectPublish
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(504, 287)
        Me.Controls.Add(Me.btnPickLayout)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.btnPublish)
        Me.Controls.Add(Me.tbHelp)
        Me.Controls.Add(Me.cboxProjects)
        Me.Controls.Add(Me.lblTemplate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogProjectPublish"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Publish Kiosk Project"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnPickLayout As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents btnPublish As System.Windows.Forms.Button
    Friend WithEvents tbHelp As System.Windows.Forms.TextBox
    Friend WithEvents cboxProjects As System.Windows.Forms.ComboBox
    Friend WithEvents lblTemplate As System.Windows.Forms.Label
    Friend WithEvents cboxTemplate As System.Windows.Forms.ComboBox
    Private WithEvents Cancel_Button As System.Windows.Forms.Button
End Class
