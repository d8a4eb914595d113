<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucMediaList
    Inherits System.Windows.Forms.UserControl

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.flp = New System.Windows.Forms.FlowLayoutPanel()
        Me.SuspendLayout()
        '
        'flp
        '
        Me.flp.AllowDrop = True
        Me.flp.AutoScroll = True
        Me.flp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.flp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flp.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.flp.Name = "flp"
        Me.flp.WrapContents = False
        '
        'ucMediaList
        '
        Me.Controls.Add(Me.flp)
        Me.Name = "ucMediaList"
        Me.Size = New System.Drawing.Size(300, 400)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents flp As System.Windows.Forms.FlowLayoutPanel

End Class
