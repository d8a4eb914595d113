<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCVideoPanel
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UCVideoPanel))
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.btnAddFiles = New System.Windows.Forms.Button()
        Me.btnClearSelected = New System.Windows.Forms.Button()
        Me.btnClearAll = New System.Windows.Forms.Button()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowDrop = True
        Me.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(21, 52)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(662, 326)
        Me.DataGridView1.TabIndex = 0
        '
        'btnAddFiles
        '
        Me.btnAddFiles.AutoSize = True
        Me.btnAddFiles.Image = CType(resources.GetObject("btnAddFiles.Image"), System.Drawing.Image)
        Me.btnAddFiles.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAddFiles.Location = New System.Drawing.Point(21, 13)
        Me.btnAddFiles.Name = "btnAddFiles"
        Me.btnAddFiles.Size = New System.Drawing.Size(105, 33)
        Me.btnAddFiles.TabIndex = 13
        Me.btnAddFiles.Text = "Add Files"
        Me.btnAddFiles.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAddFiles.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAddFiles.UseVisualStyleBackColor = True
        '
        'btnClearSelected
        '
        Me.btnClearSelected.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClearSelected.AutoSize = True
        Me.btnClearSelected.Image = CType(resources.GetObject("btnClearSelected.Image"), System.Drawing.Image)
        Me.btnClearSelected.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClearSelected.Location = New System.Drawing.Point(530, 13)
        Me.btnClearSelected.Name = "btnClearSelected"
        Me.btnClearSelected.Size = New System.Drawing.Size(75, 33)
        Me.btnClearSelected.TabIndex = 14
        Me.btnClearSelected.Text = "Selected"
        Me.btnClearSelected.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClearSelected.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnClearSelected.UseVisualStyleBackColor = True
        '
        'btnClearAll
        '
        Me.btnClearAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClearAll.AutoSize = True
        Me.btnClearAll.Image = CType(resources.GetObject("btnClearAll.Image"), System.Drawing.Image)
        Me.btnClearAll.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClearAll.Location = New System.Drawing.Point(627, 13)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(56, 33)
        Me.btnClearAll.TabIndex = 15
        Me.btnClearAll.Text = "All"
        Me.btnClearAll.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClearAll.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnClearAll.UseVisualStyleBackColor = True
        '
        'UCVideoPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnClearAll)
        Me.Controls.Add(Me.btnClearSelected)
        Me.Controls.Add(Me.btnAddFiles)
        Me.Controls.Add(Me.DataGridView1)
        Me.Name = "UCVideoPanel"
        Me.Size = New System.Drawing.Size(707, 394)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents btnAddFiles As System.Windows.Forms.Button
    Friend WithEvents btnClearSelected As System.Windows.Forms.Button
    Friend WithEvents btnClearAll As System.Windows.Forms.Button

End Class
