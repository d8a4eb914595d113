<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCPlayerTable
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
        Me.components = New System.ComponentModel.Container()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.colImage = New System.Windows.Forms.DataGridViewImageColumn()
        Me.colName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colIP = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMAC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.EditPlayerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeletePlayerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddToGroupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveFromGroupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditGroupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteGroupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.BackgroundColor = System.Drawing.SystemColors.Window
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colImage, Me.colName, Me.colIP, Me.colMAC})
        Me.DataGridView1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView1.Location = New System.Drawing.Point(0, 0)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.Size = New System.Drawing.Size(300, 400)
        Me.DataGridView1.TabIndex = 0
        '
        'colImage
        '
        Me.colImage.DefaultCellStyle.NullValue = Nothing
        Me.colImage.HeaderText = ""
        Me.colImage.Name = "colImage"
        Me.colImage.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colImage.Width = 24
        '
        'colName
        '
        Me.colName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colName.HeaderText = "Player"
        Me.colName.Name = "colName"
        Me.colName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colIP
        '
        Me.colIP.HeaderText = "IP Address"
        Me.colIP.Name = "colIP"
        Me.colIP.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colMAC
        '
        Me.colMAC.HeaderText = "MAC Address"
        Me.colMAC.Name = "colMAC"
        Me.colMAC.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colMAC.Visible = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditPlayerToolStripMenuItem, Me.DeletePlayerToolStripMenuItem, Me.AddToGroupToolStripMenuItem, Me.RemoveFromGroupToolStripMenuItem, Me.EditGroupToolStripMenuItem, Me.DeleteGroupToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        '
        'EditPlayerToolStripMenuItem
        '
        Me.EditPlayerToolStripMenuItem.Name = "EditPlayerToolStripMenuItem"
        Me.EditPlayerToolStripMenuItem.Text = "Edit Player"
        '
        'DeletePlayerToolStripMenuItem
        '
        Me.DeletePlayerToolStripMenuItem.Name = "DeletePlayerToolStripMenuItem"
        Me.DeletePlayerToolStripMenuItem.Text = "Delete Player(s)"
        '
        'AddToGroupToolStripMenuItem
        '
        Me.AddToGroupToolStripMenuItem.Name = "AddToGroupToolStripMenuItem"
        Me.AddToGroupToolStripMenuItem.Text = "Add to Group..."
        '
        'RemoveFromGroupToolStripMenuItem
        '
        Me.RemoveFromGroupToolStripMenuItem.Name = "RemoveFromGroupToolStripMenuItem"
        Me.RemoveFromGroupToolStripMenuItem.Text = "Remove from Group"
        '
        'EditGroupToolStripMenuItem
        '
        Me.EditGroupToolStripMenuItem.Name = "EditGroupToolStripMenuItem"
        Me.EditGroupToolStripMenuItem.Text = "Edit Group"
        '
        'DeleteGroupToolStripMenuItem
        '
        Me.DeleteGroupToolStripMenuItem.Name = "DeleteGroupToolStripMenuItem"
        Me.DeleteGroupToolStripMenuItem.Text = "Delete Group"
        '
        'UCPlayerTable
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.DataGridView1)
        Me.Name = "UCPlayerTable"
        Me.Size = New System.Drawing.Size(300, 400)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents colImage As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents colName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colIP As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMAC As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents EditPlayerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeletePlayerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddToGroupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveFromGroupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditGroupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteGroupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
