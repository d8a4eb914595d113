<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogAskOverwrite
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
        Me.btnYes = New System.Windows.Forms.Button
        Me.btnNo = New System.Windows.Forms.Button
        Me.btnYesToAll = New System.Windows.Forms.Button
        Me.btnNotoAll = New System.Windows.Forms.Button
        Me.tbMessage = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'btnYes
        '
        Me.btnYes.Location = New System.Drawing.Point(19, 99)
        Me.btnYes.Name = "btnYes"
        Me.btnYes.Size = New System.Drawing.Size(75, 23)
        Me.btnYes.TabIndex = 0
        Me.btnYes.Text = "Yes"
        Me.btnYes.UseVisualStyleBackColor = True
        '
        'btnNo
        '
        Me.btnNo.Location = New System.Drawing.Point(106, 99)
        Me.btnNo.Name = "btnNo"
        Me.btnNo.Size = New System.Drawing.Size(75, 23)
        Me.btnNo.TabIndex = 1
        Me.btnNo.Text = "No"
        Me.btnNo.UseVisualStyleBackColor = True
        '
        'btnYesToAll
        '
        Me.btnYesToAll.Location = New System.Drawing.Point(193, 99)
        Me.btnYesToAll.Name = "btnYesToAll"
        Me.btnYesToAll.Size = New System.Drawing.Size(75, 23)
        Me.btnYesToAll.TabIndex = 2
        Me.btnYesToAll.Text = "Yes to All"
        Me.btnYesToAll.UseVisualStyleBackColor = True
        '
        'btnNotoAll
        '
        Me.btnNotoAll.Location = New System.Drawing.Point(280, 99)
        Me.btnNotoAll.Name = "btnNotoAll"
        Me.btnNotoAll.Size = New System.Drawing.Size(75, 23)
        Me.btnNotoAll.TabIndex = 3
        Me.btnNotoAll.Text = "No to All"
        Me.btnNotoAll.UseVisualStyleBackColor = True
        '
        'tbMessage
        '
        Me.tbMessage.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tbMessage.Location = New System.Drawing.Point(19, 23)
        Me.tbMessage.Multiline = True
        Me.tbMessage.Name = "tbMessage"
        Me.tbMessage.ReadOnly = True
        Me.tbMessage.Size = New System.Drawing.Size(336, 55)
        Me.tbMessage.TabIndex = 4
        Me.tbMessage.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'DialogAskOverwrite
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(380, 134)
        Me.Controls.Add(Me.tbMessage)
        Me.Controls.Add(Me.btnNotoAll)
        Me.Controls.Add(Me.btnYesToAll)
        Me.Controls.Add(Me.btnNo)
        Me.Controls.Add(Me.btnYes)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogAskOverwrite"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Message"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnYes As System.Windows.Forms.Button
    Friend WithEvents btnNo As System.Windows.Forms.Button
    Friend WithEvents btnYesToAll As System.Windows.Forms.Button
    Friend WithEvents btnNotoAll As System.Windows.Forms.Button
    Friend WithEvents tbMessage As System.Windows.Forms.TextBox
End Class
