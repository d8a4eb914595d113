<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogAddPlayer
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogAddPlayer))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.txtIPAddress = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.txtMessage = New System.Windows.Forms.TextBox()
        Me.tbPlayerID = New System.Windows.Forms.TextBox()
        Me.tbPlayerLabel = New System.Windows.Forms.TextBox()
        Me.btnGetInfo = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.chkUsePrivateGroup = New System.Windows.Forms.CheckBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(12, 346)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(95, 23)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "Cancel"
        '
        'txtIPAddress
        '
        Me.txtIPAddress.Location = New System.Drawing.Point(12, 99)
        Me.txtIPAddress.Name = "txtIPAddress"
        Me.txtIPAddress.Size = New System.Drawing.Size(407, 20)
        Me.txtIPAddress.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 83)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(90, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Player IP Address"
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(409, 346)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(95, 23)
        Me.btnAdd.TabIndex = 5
        Me.btnAdd.Text = "Add Player"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'txtMessage
        '
        Me.txtMessage.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtMessage.Location = New System.Drawing.Point(12, 237)
        Me.txtMessage.Name = "txtMessage"
        Me.txtMessage.ReadOnly = True
        Me.txtMessage.Size = New System.Drawing.Size(277, 13)
        Me.txtMessage.TabIndex = 7
        '
        'tbPlayerID
        '
        Me.tbPlayerID.Location = New System.Drawing.Point(12, 152)
        Me.tbPlayerID.Name = "tbPlayerID"
        Me.tbPlayerID.ReadOnly = True
        Me.tbPlayerID.Size = New System.Drawing.Size(407, 20)
        Me.tbPlayerID.TabIndex = 8
        '
        'tbPlayerLabel
        '
        Me.tbPlayerLabel.Location = New System.Drawing.Point(12, 195)
        Me.tbPlayerLabel.Name = "tbPlayerLabel"
        Me.tbPlayerLabel.ReadOnly = True
        Me.tbPlayerLabel.Size = New System.Drawing.Size(407, 20)
        Me.tbPlayerLabel.TabIndex = 9
        '
        'btnGetInfo
        '
        Me.btnGetInfo.Location = New System.Drawing.Point(194, 346)
        Me.btnGetInfo.Name = "btnGetInfo"
        Me.btnGetInfo.Size = New System.Drawing.Size(95, 23)
        Me.btnGetInfo.TabIndex = 10
        Me.btnGetInfo.Text = "Get Player Info"
        Me.btnGetInfo.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 136)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Player ID"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 179)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 13)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Player Label"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(12, 12)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(492, 68)
        Me.TextBox1.TabIndex = 13
        Me.TextBox1.Text = "Enter IP address, then get player info.  If you cannot get player info, then the " & _
    "player cannot be added." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Usually, Tools->Players" & _
    " Search should be used to find players." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'chkUsePrivateGroup
        '
        Me.chkUsePrivateGroup.AutoSize = True
        Me.chkUsePrivateGroup.Location = New System.Drawing.Point(12, 316)
        Me.chkUsePrivateGroup.Name = "chkUsePrivateGroup"
        Me.chkUsePrivateGroup.Size = New System.Drawing.Size(110, 17)
        Me.chkUsePrivateGroup.TabIndex = 14
        Me.chkUsePrivateGroup.Text = "Use private group"
        Me.chkUsePrivateGroup.UseVisualStyleBackColor = True
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(12, 234)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.Size = New System.Drawing.Size(492, 76)
        Me.TextBox2.TabIndex = 15
        Me.TextBox2.Text = resources.GetString("TextBox2.Text")
        '
        'DialogAddPlayer
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(534, 381)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.chkUsePrivateGroup)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnGetInfo)
        Me.Controls.Add(Me.tbPlayerLabel)
        Me.Controls.Add(Me.tbPlayerID)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.txtMessage)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtIPAddress)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogAddPlayer"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Add Player"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtIPAddress As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents txtMessage As System.Windows.Forms.TextBox
    Friend WithEvents tbPlayerID As System.Windows.Forms.TextBox
    Friend WithEvents tbPlayerLabel As System.Windows.Forms.TextBox
    Friend WithEvents btnGetInfo As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents chkUsePrivateGroup As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox


End Class
