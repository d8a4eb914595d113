<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCKioskProjectControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UCKioskProjectControl))
        Me.btnLoadPlayKioskProject = New System.Windows.Forms.Button()
        Me.btnPublishKioskProject = New System.Windows.Forms.Button()
        Me.cbKioskProjects = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnPickProject = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnLoadPlayKioskProject
        '
        Me.btnLoadPlayKioskProject.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnLoadPlayKioskProject.AutoSize = True
        Me.btnLoadPlayKioskProject.Image = CType(resources.GetObject("btnLoadPlayKioskProject.Image"), System.Drawing.Image)
        Me.btnLoadPlayKioskProject.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnLoadPlayKioskProject.Location = New System.Drawing.Point(14, 266)
        Me.btnLoadPlayKioskProject.Name = "btnLoadPlayKioskProject"
        Me.btnLoadPlayKioskProject.Size = New System.Drawing.Size(123, 32)
        Me.btnLoadPlayKioskProject.TabIndex = 0
        Me.btnLoadPlayKioskProject.Text = "Load/Play Project"
        Me.btnLoadPlayKioskProject.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnLoadPlayKioskProject.UseVisualStyleBackColor = True
        '
        'btnPublishKioskProject
        '
        Me.btnPublishKioskProject.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPublishKioskProject.Location = New System.Drawing.Point(172, 266)
        Me.btnPublishKioskProject.Name = "btnPublishKioskProject"
        Me.btnPublishKioskProject.Size = New System.Drawing.Size(123, 32)
        Me.btnPublishKioskProject.TabIndex = 1
        Me.btnPublishKioskProject.Text = "Publish Project"
        Me.btnPublishKioskProject.UseVisualStyleBackColor = True
        '
        'cbKioskProjects
        '
        Me.cbKioskProjects.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbKioskProjects.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbKioskProjects.FormattingEnabled = True
        Me.cbKioskProjects.Location = New System.Drawing.Point(14, 80)
        Me.cbKioskProjects.Name = "cbKioskProjects"
        Me.cbKioskProjects.Size = New System.Drawing.Size(337, 21)
        Me.cbKioskProjects.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 64)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Kiosk Projects"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Snow
        Me.Label2.Location = New System.Drawing.Point(11, 13)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(155, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "NEW FEATURE - BETA ONLY"
        Me.Label2.Visible = False
        '
        'btnPickProject
        '
        Me.btnPickProject.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPickProject.Location = New System.Drawing.Point(357, 80)
        Me.btnPickProject.Name = "btnPickProject"
        Me.btnPickProject.Size = New System.Drawing.Size(75, 23)
        Me.btnPickProject.TabIndex = 28
        Me.btnPickProject.Text = "Pick"
        Me.btnPickProject.UseVisualStyleBackColor = True
        '
        'UCKioskProjectControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnPickProject)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cbKioskProjects)
        Me.Controls.Add(Me.btnPublishKioskProject)
        Me.Controls.Add(Me.btnLoadPlayKioskProject)
        Me.Name = "UCKioskProjectControl"
        Me.Size = New System.Drawing.Size(445, 320)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnLoadPlayKioskProject As System.Windows.Forms.Button
    Friend WithEvents btnPublishKioskProject As System.Windows.Forms.Button
    Friend WithEvents cbKioskProjects As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnPickProject As System.Windows.Forms.Button

End Class
