<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogScriptTool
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogScriptTool))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.btnAddLayout = New System.Windows.Forms.Button()
        Me.btnAddVideos = New System.Windows.Forms.Button()
        Me.btnAddImages = New System.Windows.Forms.Button()
        Me.btnAddPlaylists = New System.Windows.Forms.Button()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnMusic = New System.Windows.Forms.Button()
        Me.tbFile = New System.Windows.Forms.TextBox()
        Me.btnPublish = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnOpenProject = New System.Windows.Forms.Button()
        Me.btnSaveScript = New System.Windows.Forms.Button()
        Me.cboxPlayer = New System.Windows.Forms.ComboBox()
        Me.FastColoredTextBox1 = New FastColoredTextBoxNS.FastColoredTextBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnLoadPlay = New System.Windows.Forms.Button()
        Me.btnDebugLoadPlay = New System.Windows.Forms.Button()
        Me.btnNewProject = New System.Windows.Forms.Button()
        Me.FlowLayoutPanel3 = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnClearDebugWindow = New System.Windows.Forms.Button()
        Me.btnHideDebugWindow = New System.Windows.Forms.Button()
        Me.btnShowDebugWindow = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnShowFolder = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnSaveScriptAs = New System.Windows.Forms.Button()
        Me.btnOpenScript = New System.Windows.Forms.Button()
        Me.tbStartScript = New System.Windows.Forms.TextBox()
        Me.btnSetStartScript = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblScriptName = New System.Windows.Forms.Label()
        Me.btnNewScript = New System.Windows.Forms.Button()
        Me.btnClearStartScript = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        CType(Me.FastColoredTextBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.FlowLayoutPanel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(914, 662)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Exit"
        '
        'btnAddLayout
        '
        Me.btnAddLayout.Location = New System.Drawing.Point(3, 32)
        Me.btnAddLayout.Name = "btnAddLayout"
        Me.btnAddLayout.Size = New System.Drawing.Size(101, 23)
        Me.btnAddLayout.TabIndex = 2
        Me.btnAddLayout.Text = "Add Layouts"
        Me.btnAddLayout.UseVisualStyleBackColor = True
        '
        'btnAddVideos
        '
        Me.btnAddVideos.Location = New System.Drawing.Point(3, 119)
        Me.btnAddVideos.Name = "btnAddVideos"
        Me.btnAddVideos.Size = New System.Drawing.Size(101, 23)
        Me.btnAddVideos.TabIndex = 3
        Me.btnAddVideos.Text = "Add Videos"
        Me.btnAddVideos.UseVisualStyleBackColor = True
        '
        'btnAddImages
        '
        Me.btnAddImages.Location = New System.Drawing.Point(3, 3)
        Me.btnAddImages.Name = "btnAddImages"
        Me.btnAddImages.Size = New System.Drawing.Size(101, 23)
        Me.btnAddImages.TabIndex = 4
        Me.btnAddImages.Text = "Add Images"
        Me.btnAddImages.UseVisualStyleBackColor = True
        '
        'btnAddPlaylists
        '
        Me.btnAddPlaylists.Location = New System.Drawing.Point(3, 90)
        Me.btnAddPlaylists.Name = "btnAddPlaylists"
        Me.btnAddPlaylists.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnAddPlaylists.Size = New System.Drawing.Size(101, 23)
        Me.btnAddPlaylists.TabIndex = 5
        Me.btnAddPlaylists.Text = "Add Playlists"
        Me.btnAddPlaylists.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnAddPlaylists.UseVisualStyleBackColor = True
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnAddImages)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnAddLayout)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnMusic)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnAddPlaylists)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnAddVideos)
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(12, 104)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(124, 204)
        Me.FlowLayoutPanel1.TabIndex = 6
        '
        'btnMusic
        '
        Me.btnMusic.Location = New System.Drawing.Point(3, 61)
        Me.btnMusic.Name = "btnMusic"
        Me.btnMusic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnMusic.Size = New System.Drawing.Size(101, 23)
        Me.btnMusic.TabIndex = 6
        Me.btnMusic.Text = "Add MP3"
        Me.btnMusic.UseVisualStyleBackColor = True
        '
        'tbFile
        '
        Me.tbFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbFile.Location = New System.Drawing.Point(303, 12)
        Me.tbFile.Name = "tbFile"
        Me.tbFile.ReadOnly = True
        Me.tbFile.Size = New System.Drawing.Size(641, 20)
        Me.tbFile.TabIndex = 8
        '
        'btnPublish
        '
        Me.btnPublish.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPublish.Location = New System.Drawing.Point(12, 665)
        Me.btnPublish.Name = "btnPublish"
        Me.btnPublish.Size = New System.Drawing.Size(75, 23)
        Me.btnPublish.TabIndex = 10
        Me.btnPublish.Text = "Publish"
        Me.btnPublish.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(373, 670)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 13)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "player:"
        '
        'btnOpenProject
        '
        Me.btnOpenProject.Location = New System.Drawing.Point(150, 10)
        Me.btnOpenProject.Name = "btnOpenProject"
        Me.btnOpenProject.Size = New System.Drawing.Size(131, 23)
        Me.btnOpenProject.TabIndex = 14
        Me.btnOpenProject.Text = "Open Project Folder"
        Me.btnOpenProject.UseVisualStyleBackColor = True
        '
        'btnSaveScript
        '
        Me.btnSaveScript.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveScript.Location = New System.Drawing.Point(901, 50)
        Me.btnSaveScript.Name = "btnSaveScript"
        Me.btnSaveScript.Size = New System.Drawing.Size(75, 23)
        Me.btnSaveScript.TabIndex = 16
        Me.btnSaveScript.Text = "Save"
        Me.btnSaveScript.UseVisualStyleBackColor = True
        '
        'cboxPlayer
        '
        Me.cboxPlayer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboxPlayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxPlayer.FormattingEnabled = True
        Me.cboxPlayer.Location = New System.Drawing.Point(421, 667)
        Me.cboxPlayer.Name = "cboxPlayer"
        Me.cboxPlayer.Size = New System.Drawing.Size(451, 21)
        Me.cboxPlayer.TabIndex = 60
        '
        'FastColoredTextBox1
        '
        Me.FastColoredTextBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FastColoredTextBox1.AutoCompleteBracketsList = New Char() {Global.Microsoft.VisualBasic.ChrW(40), Global.Microsoft.VisualBasic.ChrW(41), Global.Microsoft.VisualBasic.ChrW(123), Global.Microsoft.VisualBasic.ChrW(125), Global.Microsoft.VisualBasic.ChrW(91), Global.Microsoft.VisualBasic.ChrW(93), Global.Microsoft.VisualBasic.ChrW(34), Global.Microsoft.VisualBasic.ChrW(34), Global.Microsoft.VisualBasic.ChrW(39), Global.Microsoft.VisualBasic.ChrW(39)}
        Me.FastColoredTextBox1.AutoIndentCharsPatterns = "" & Global.Microsoft.VisualBasic.ChrW(10) & "^\s*[\w\.]+(\s\w+)?\s*(?<range>=)\s*(?<range>[^;]+);" & Global.Microsoft.VisualBasic.ChrW(10) & ""
        Me.FastColoredTextBox1.AutoScrollMinSize = New System.Drawing.Size(179, 17)
        Me.FastColoredTextBox1.BackBrush = Nothing
        Me.FastColoredTextBox1.BracketsHighlightStrategy = FastColoredTextBoxNS.BracketsHighlightStrategy.Strategy2
        Me.FastColoredTextBox1.CharHeight = 17
        Me.FastColoredTextBox1.CharWidth = 8
        Me.FastColoredTextBox1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.FastColoredTextBox1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FastColoredTextBox1.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.FastColoredTextBox1.Font = New System.Drawing.Font("Consolas", 11.25!)
        Me.FastColoredTextBox1.IsReplaceMode = False
        Me.FastColoredTextBox1.Language = FastColoredTextBoxNS.Language.JS
        Me.FastColoredTextBox1.LeftBracket = Global.Microsoft.VisualBasic.ChrW(40)
        Me.FastColoredTextBox1.LeftBracket2 = Global.Microsoft.VisualBasic.ChrW(123)
        Me.FastColoredTextBox1.Location = New System.Drawing.Point(182, 79)
        Me.FastColoredTextBox1.Name = "FastColoredTextBox1"
        Me.FastColoredTextBox1.Paddings = New System.Windows.Forms.Padding(0)
        Me.FastColoredTextBox1.RightBracket = Global.Microsoft.VisualBasic.ChrW(41)
        Me.FastColoredTextBox1.RightBracket2 = Global.Microsoft.VisualBasic.ChrW(125)
        Me.FastColoredTextBox1.SelectionColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.FastColoredTextBox1.ServiceColors = CType(resources.GetObject("FastColoredTextBox1.ServiceColors"), FastColoredTextBoxNS.ServiceColors)
        Me.FastColoredTextBox1.Size = New System.Drawing.Size(875, 527)
        Me.FastColoredTextBox1.TabIndex = 61
        Me.FastColoredTextBox1.Text = "FastColoredTextBox1"
        Me.FastColoredTextBox1.Zoom = 100
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CutToolStripMenuItem, Me.ToolStripCopy, Me.ToolStripPaste})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(103, 70)
        '
        'CutToolStripMenuItem
        '
        Me.CutToolStripMenuItem.Name = "CutToolStripMenuItem"
        Me.CutToolStripMenuItem.Size = New System.Drawing.Size(102, 22)
        Me.CutToolStripMenuItem.Text = "Cut"
        '
        'ToolStripCopy
        '
        Me.ToolStripCopy.Name = "ToolStripCopy"
        Me.ToolStripCopy.Size = New System.Drawing.Size(102, 22)
        Me.ToolStripCopy.Text = "Copy"
        '
        'ToolStripPaste
        '
        Me.ToolStripPaste.Name = "ToolStripPaste"
        Me.ToolStripPaste.Size = New System.Drawing.Size(102, 22)
        Me.ToolStripPaste.Text = "Paste"
        '
        'btnLoadPlay
        '
        Me.btnLoadPlay.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnLoadPlay.Location = New System.Drawing.Point(108, 665)
        Me.btnLoadPlay.Name = "btnLoadPlay"
        Me.btnLoadPlay.Size = New System.Drawing.Size(85, 23)
        Me.btnLoadPlay.TabIndex = 11
        Me.btnLoadPlay.Text = "Load/Play"
        Me.btnLoadPlay.UseVisualStyleBackColor = True
        '
        'btnDebugLoadPlay
        '
        Me.btnDebugLoadPlay.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDebugLoadPlay.Location = New System.Drawing.Point(214, 665)
        Me.btnDebugLoadPlay.Name = "btnDebugLoadPlay"
        Me.btnDebugLoadPlay.Size = New System.Drawing.Size(133, 23)
        Me.btnDebugLoadPlay.TabIndex = 63
        Me.btnDebugLoadPlay.Text = "Load/Play DEBUG"
        Me.btnDebugLoadPlay.UseVisualStyleBackColor = True
        '
        'btnNewProject
        '
        Me.btnNewProject.Location = New System.Drawing.Point(5, 10)
        Me.btnNewProject.Name = "btnNewProject"
        Me.btnNewProject.Size = New System.Drawing.Size(131, 23)
        Me.btnNewProject.TabIndex = 64
        Me.btnNewProject.Text = "New Project Folder"
        Me.btnNewProject.UseVisualStyleBackColor = True
        '
        'FlowLayoutPanel3
        '
        Me.FlowLayoutPanel3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FlowLayoutPanel3.Controls.Add(Me.btnClearDebugWindow)
        Me.FlowLayoutPanel3.Controls.Add(Me.btnHideDebugWindow)
        Me.FlowLayoutPanel3.Controls.Add(Me.btnShowDebugWindow)
        Me.FlowLayoutPanel3.Location = New System.Drawing.Point(12, 522)
        Me.FlowLayoutPanel3.Name = "FlowLayoutPanel3"
        Me.FlowLayoutPanel3.Size = New System.Drawing.Size(124, 121)
        Me.FlowLayoutPanel3.TabIndex = 65
        '
        'btnClearDebugWindow
        '
        Me.btnClearDebugWindow.Location = New System.Drawing.Point(3, 3)
        Me.btnClearDebugWindow.Name = "btnClearDebugWindow"
        Me.btnClearDebugWindow.Size = New System.Drawing.Size(84, 23)
        Me.btnClearDebugWindow.TabIndex = 64
        Me.btnClearDebugWindow.Text = "Clear"
        Me.btnClearDebugWindow.UseVisualStyleBackColor = True
        '
        'btnHideDebugWindow
        '
        Me.btnHideDebugWindow.Location = New System.Drawing.Point(3, 32)
        Me.btnHideDebugWindow.Name = "btnHideDebugWindow"
        Me.btnHideDebugWindow.Size = New System.Drawing.Size(84, 23)
        Me.btnHideDebugWindow.TabIndex = 65
        Me.btnHideDebugWindow.Text = "Hide"
        Me.btnHideDebugWindow.UseVisualStyleBackColor = True
        '
        'btnShowDebugWindow
        '
        Me.btnShowDebugWindow.Location = New System.Drawing.Point(3, 61)
        Me.btnShowDebugWindow.Name = "btnShowDebugWindow"
        Me.btnShowDebugWindow.Size = New System.Drawing.Size(84, 23)
        Me.btnShowDebugWindow.TabIndex = 66
        Me.btnShowDebugWindow.Text = "Show"
        Me.btnShowDebugWindow.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 506)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(136, 13)
        Me.Label4.TabIndex = 66
        Me.Label4.Text = "Debug Window (On Player)"
        '
        'btnShowFolder
        '
        Me.btnShowFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnShowFolder.Location = New System.Drawing.Point(972, 10)
        Me.btnShowFolder.Name = "btnShowFolder"
        Me.btnShowFolder.Size = New System.Drawing.Size(85, 23)
        Me.btnShowFolder.TabIndex = 67
        Me.btnShowFolder.Text = "Show Folder"
        Me.btnShowFolder.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 79)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(114, 13)
        Me.Label1.TabIndex = 68
        Me.Label1.Text = "Import From QuickSign"
        '
        'btnSaveScriptAs
        '
        Me.btnSaveScriptAs.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveScriptAs.Location = New System.Drawing.Point(982, 50)
        Me.btnSaveScriptAs.Name = "btnSaveScriptAs"
        Me.btnSaveScriptAs.Size = New System.Drawing.Size(75, 23)
        Me.btnSaveScriptAs.TabIndex = 17
        Me.btnSaveScriptAs.Text = "Save As"
        Me.btnSaveScriptAs.UseVisualStyleBackColor = True
        '
        'btnOpenScript
        '
        Me.btnOpenScript.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOpenScript.Location = New System.Drawing.Point(797, 50)
        Me.btnOpenScript.Name = "btnOpenScript"
        Me.btnOpenScript.Size = New System.Drawing.Size(98, 23)
        Me.btnOpenScript.TabIndex = 69
        Me.btnOpenScript.Text = "Open Script"
        Me.btnOpenScript.UseVisualStyleBackColor = True
        '
        'tbStartScript
        '
        Me.tbStartScript.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbStartScript.Location = New System.Drawing.Point(257, 622)
        Me.tbStartScript.Name = "tbStartScript"
        Me.tbStartScript.ReadOnly = True
        Me.tbStartScript.Size = New System.Drawing.Size(507, 20)
        Me.tbStartScript.TabIndex = 70
        '
        'btnSetStartScript
        '
        Me.btnSetStartScript.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSetStartScript.Location = New System.Drawing.Point(809, 620)
        Me.btnSetStartScript.Name = "btnSetStartScript"
        Me.btnSetStartScript.Size = New System.Drawing.Size(115, 23)
        Me.btnSetStartScript.TabIndex = 71
        Me.btnSetStartScript.Text = "Set Start Script"
        Me.btnSetStartScript.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(192, 625)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(59, 13)
        Me.Label3.TabIndex = 72
        Me.Label3.Text = "Start Script"
        '
        'lblScriptName
        '
        Me.lblScriptName.AutoSize = True
        Me.lblScriptName.Location = New System.Drawing.Point(179, 55)
        Me.lblScriptName.Name = "lblScriptName"
        Me.lblScriptName.Size = New System.Drawing.Size(53, 13)
        Me.lblScriptName.TabIndex = 73
        Me.lblScriptName.Text = "<untitled>"
        '
        'btnNewScript
        '
        Me.btnNewScript.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNewScript.Location = New System.Drawing.Point(709, 50)
        Me.btnNewScript.Name = "btnNewScript"
        Me.btnNewScript.Size = New System.Drawing.Size(82, 23)
        Me.btnNewScript.TabIndex = 74
        Me.btnNewScript.Text = "New Script"
        Me.btnNewScript.UseVisualStyleBackColor = True
        '
        'btnClearStartScript
        '
        Me.btnClearStartScript.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClearStartScript.Location = New System.Drawing.Point(945, 620)
        Me.btnClearStartScript.Name = "btnClearStartScript"
        Me.btnClearStartScript.Size = New System.Drawing.Size(115, 23)
        Me.btnClearStartScript.TabIndex = 75
        Me.btnClearStartScript.Text = "Clear Start Script"
        Me.btnClearStartScript.UseVisualStyleBackColor = True
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'DialogScriptTool
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(1072, 703)
        Me.Controls.Add(Me.btnClearStartScript)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnNewScript)
        Me.Controls.Add(Me.lblScriptName)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnSetStartScript)
        Me.Controls.Add(Me.tbStartScript)
        Me.Controls.Add(Me.btnOpenScript)
        Me.Controls.Add(Me.btnShowFolder)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnNewProject)
        Me.Controls.Add(Me.btnDebugLoadPlay)
        Me.Controls.Add(Me.btnLoadPlay)
        Me.Controls.Add(Me.btnPublish)
        Me.Controls.Add(Me.FastColoredTextBox1)
        Me.Controls.Add(Me.FlowLayoutPanel3)
        Me.Controls.Add(Me.cboxPlayer)
        Me.Controls.Add(Me.btnSaveScriptAs)
        Me.Controls.Add(Me.btnSaveScript)
        Me.Controls.Add(Me.btnOpenProject)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.tbFile)
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "DialogScriptTool"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Script Tool"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        CType(Me.FastColoredTextBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.FlowLayoutPanel3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
	Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents btnAddLayout As System.Windows.Forms.Button
    Friend WithEvents btnAddVideos As System.Windows.Forms.Button
    Friend WithEvents btnAddImages As System.Windows.Forms.Button
    Friend WithEvents btnAddPlaylists As System.Windows.Forms.Button
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btnMusic As System.Windows.Forms.Button
    Friend WithEvents tbFile As System.Windows.Forms.TextBox
    Friend WithEvents btnPublish As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnOpenProject As System.Windows.Forms.Button
    Friend WithEvents btnSaveScript As Button
	Friend WithEvents cboxPlayer As System.Windows.Forms.ComboBox
	Friend WithEvents FastColoredTextBox1 As FastColoredTextBoxNS.FastColoredTextBox
    Friend WithEvents btnLoadPlay As System.Windows.Forms.Button
    Friend WithEvents btnDebugLoadPlay As System.Windows.Forms.Button
    Friend WithEvents btnNewProject As Button
    Friend WithEvents FlowLayoutPanel3 As FlowLayoutPanel
    Friend WithEvents btnClearDebugWindow As Button
    Friend WithEvents btnHideDebugWindow As Button
    Friend WithEvents btnShowDebugWindow As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents btnShowFolder As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents btnSaveScriptAs As Button
    Friend WithEvents btnOpenScript As Button
    Friend WithEvents tbStartScript As TextBox
    Friend WithEvents btnSetStartScript As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents lblScriptName As Label
    Friend WithEvents btnNewScript As Button
    Friend WithEvents btnClearStartScript As Button
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents ToolStripCopy As ToolStripMenuItem
    Friend WithEvents ToolStripPaste As ToolStripMenuItem
    Friend WithEvents CutToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolTip1 As ToolTip
End Class
