' Edits a JavaScript file inside a project folder, records which script starts first in
' Config\startup.txt, and hands the folder to the shared TNETLoader to load onto a chosen player.
' The editor text is compared with myOpenedData.jsText to detect unsaved edits, and
' CheckSaveContinue guards every action that would discard them. Media and layouts picked through
' DialogMultiSelect are copied into the project's Image, Music, Video and Playlist folders by
' BackgroundWorker routines run from DialogScriptToolProgress. When those workers need the UI
' thread, for overwrite prompts or layout publishing, they marshal through Invoke, block on a
' ManualResetEvent and read the answer back from a form field.
Imports CelabsAPI
Imports CodeProject.Dialog
Imports System.IO
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Public Class DialogScriptTool


    ''' <summary>
    ''' Holds the text as last loaded or saved; isChanged compares the editor against jsText, so
    ''' every open, save and new-script path must update it.
    ''' </summary>
    Private Class OpenedData
        Public jsText As String = ""
    End Class

    ''' <summary>
    ''' Pairs a media type with a name, giving a display label through ToString and value equality
    ''' on both type and name.
    ''' </summary>
    Public Class ScriptMediaItem
        Public type As DialogMultiSelect.MediaType = DialogMultiSelect.MediaType.None
        Public name As String = ""

        Public Sub New(type As DialogMultiSelect.MediaType, name As String)
            Me.type = type
            Me.name = name
        End Sub

        Public Sub New(item As DialogMultiSelect.MediaItem)
            Me.type = item.type
            Me.name = item.name
        End Sub

        ''' <summary>
        ''' For example, type Images with name "logo" gives "IMAGE - logo"; a type not listed in the
        ''' Select leaves ret empty, so the result is an empty string.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim ret As String = ""

            Select Case Me.type
                Case DialogMultiSelect.MediaType.None
                    ret = String.Format("UNKNOWN - {0}", Me.name)
                Case DialogMultiSelect.MediaType.Layouts
                    ret = String.Format("LAYOUT - {0}", Me.name)
                Case DialogMultiSelect.MediaType.Playlists
                    ret = String.Format("PLAYLIST - {0}", Me.name)
                Case DialogMultiSelect.MediaType.Videos
                    ret = String.Format("VIDEO - {0}", Me.name)
                Case DialogMultiSelect.MediaType.Images
                    ret = String.Format("IMAGE - {0}", Me.name)
                Case DialogMultiSelect.MediaType.Websites
                    ret = String.Format("WEBSITE - {0}", Me.name)
                Case DialogMultiSelect.MediaType.Music
                    ret = String.Format("MUSIC - {0}", Me.name)
                Case DialogMultiSelect.MediaType.Streams
                    ret = String.Format("STREAM - {0}", Me.name)
                Case DialogMultiSelect.MediaType.HTML
                    ret = String.Format("HTML - {0}", Me.name)
            End Select

            Return (ret)
        End Function

        ''' <summary>
        ''' Returns False for Nothing or any other type; the name test uses String.Compare, which is
        ''' case-sensitive, so "Intro" and "intro" differ.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            If (TypeOf obj Is ScriptMediaItem) Then
                Dim nm As ScriptMediaItem = obj
                If nm.type = Me.type AndAlso String.Compare(nm.name, Me.name) = 0 Then
                    Return (True)
                End If
            End If

            Return (False)
        End Function

    End Class

    Public Class ScriptMediaItemComparer
        Implements IComparer(Of ScriptMediaItem)

        ''' <summary>
        ''' Orders by the ToString labels, so items group by type prefix first ("IMAGE - ..." sorts
        ''' before "VIDEO - ...") and then by name within a type.
        ''' </summary>
        Public Function Compare(li1 As ScriptMediaItem, li2 As ScriptMediaItem) As Integer Implements IComparer(Of ScriptMediaItem).Compare
            Return (String.Compare(li1.ToString(), li2.ToString()))
        End Function

    End Class

    ''' <summary>
    ''' Load disables the project and editing controls until a project exists; ProjectOpen enables
    ''' them.
    ''' </summary>
    Public Enum EnableState
        Load
        ProjectOpen
    End Enum

    ''' <summary>
    ''' Player targeted by load and debug commands; SetPlayer presets it, and the load and debug
    ''' handlers overwrite it with the current combo selection.
    ''' </summary>
    Private mPlayer As PlayerObj = Nothing

    ''' <summary>
    ''' Full path of the script being edited; empty means untitled, which routes every save through
    ''' SaveAs.
    ''' </summary>
    Private CurrentScriptFile As String = ""

    Private myOpenedData As New OpenedData

    ''' <summary>
    ''' Status dialog created for each load run; TLEventHandler and CancelRequested write into it,
    ''' so they depend on DoLoadplay having created one.
    ''' </summary>
    Private DStatus As DialogStatus = Nothing
    Private GreenStyle As FastColoredTextBoxNS.TextStyle = New FastColoredTextBoxNS.TextStyle(Brushes.Green, Nothing, FontStyle.Italic)

    ''' <summary>
    ''' Answer from the overwrite prompt, written on the UI thread by SuspendForQuery and read by
    ''' the copy worker after its wait event is set.
    ''' </summary>
    Private m_QueryResult As DialogResult = DialogResult.Cancel

    ''' <summary>
    ''' Must be called before the form loads for the player to be preselected, because
    ''' FillPlayerList runs in the Load handler.
    ''' </summary>
    Public Sub SetPlayer(player As PlayerObj)
        mPlayer = player
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

	''' <summary>
	''' Playlists and layouts go through PublishToProject, which also generates playlist files,
	''' while images, music and videos use the plain copy in SelectMediaAndCopy.
	''' </summary>
	Private Sub btnAddPlaylists_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddPlaylists.Click
        PublishToProject(DialogMultiSelect.MediaType.Playlists)
	End Sub

    Private Sub btnAddImages_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddImages.Click
        SelectMediaAndCopy(DialogMultiSelect.MediaType.Images)
    End Sub

    Private Sub btnAddLayout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddLayout.Click
        PublishToProject(DialogMultiSelect.MediaType.Layouts)
    End Sub

	Private Sub btnMusic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMusic.Click
        SelectMediaAndCopy(DialogMultiSelect.MediaType.Music)
	End Sub

    Private Sub btnAddVideos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddVideos.Click
        SelectMediaAndCopy(DialogMultiSelect.MediaType.Videos)
    End Sub

    ''' <summary>
    ''' Opens an existing project folder: reads Config\startup.txt to find the start script, enables
    ''' the controls, then loads that script into the editor or starts an untitled one.
    ''' </summary>
    Private Sub btnOpenProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenProject.Click
        If CheckSaveContinue() Then
            Dim fdlg As New FolderBrowserDialog()
            fdlg.ShowNewFolderButton = False
            fdlg.Description = "Select the project folder to open."
            Dim ret As DialogResult = fdlg.ShowDialog()
            If ret = DialogResult.OK Then
                Dim stFile As String = System.IO.Path.Combine(fdlg.SelectedPath, "Config", "startup.txt")

                If (New System.IO.FileInfo(stFile)).Exists Then
                    Dim em As String = ""
                    Dim ststream As String = LayoutLib.FileUtils.FileToString(stFile, em)
                    ' Failure of FileToString is judged here by a non-empty error string.
                    If (em.Length <> 0) Then
                        JWMsgBox.ShowMsgBox(Me, "Failed to read: " & stFile)
                        tbStartScript.Text = ""
                    Else
                        ' Splitting "StartupItem,Script,main.js" on commas gives three parts; only
                        ' when the second part is exactly "Script" is the third taken as the start
                        ' script name, otherwise the box keeps its previous text.
                        Dim stParts() As String = ststream.Split(","c)
                        If (stParts.Count >= 3) Then
                            If stParts(1) = "Script" Then
                                tbStartScript.Text = stParts(2)
                            End If
                        End If
                    End If
                Else
                    tbStartScript.Text = ""
                End If

                ' Controls are enabled whether or not a start script was found.
                EnableItems(EnableState.ProjectOpen)

                tbFile.Text = fdlg.SelectedPath
                If (tbStartScript.Text.Length > 0) Then
                    Dim stScript As String = System.IO.Path.Combine(fdlg.SelectedPath, "Config", tbStartScript.Text)
                    Dim emScript As String = ""
                    Dim sttext As String = LayoutLib.FileUtils.FileToString(stScript, emScript)
                    ' The editor text is set even when reading failed; setNewScript then clears
                    ' it. On success jsText receives the same text, so isChanged reports no edits.
                    FastColoredTextBox1.Text = sttext
                    If (emScript.Length <> 0) Then
                        JWMsgBox.ShowMsgBox(Me, "Failed to read script: " & stScript)
                        setNewScript()
                    Else
                        lblScriptName.Text = tbStartScript.Text
                        myOpenedData.jsText = sttext
                        CurrentScriptFile = stScript
                    End If
                Else
                    setNewScript()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lists every known player, sorted by its IP/MAC/name text, then selects the entry whose IP
    ''' matches mPlayer, or the first entry when no player was preset.
    ''' </summary>
    Private Sub FillPlayerList()
        cboxPlayer.Items.Clear()
        cboxPlayer.Sorted = True

        Dim plist As List(Of PlayerObj) = PlayerDataObj.Instance.GetPlayerObjList()
        Dim player As PlayerObj
        For Each player In plist
            player.ToStringFormat = PlayerObj.FORMAT_IP_MAC_NAME
            Dim index As Integer = cboxPlayer.Items.Add(player)
            cboxPlayer.Items(index).Tag = player
        Next

        If IsNothing(mPlayer) Then
            ' A nonzero count converts to True; with no players nothing is selected.
            If (plist.Count) Then
                cboxPlayer.SelectedIndex = 0
            End If

            Return
        End If

        ' An empty IP string has length zero and skips the match, leaving no selection.
        If (mPlayer.IPAddress.Length) Then
            Dim p As PlayerObj
            For Each p In cboxPlayer.Items
                ' Entries are matched by IP address rather than by object reference.
                If (p.IPAddress = mPlayer.IPAddress) Then
                    cboxPlayer.SelectedItem = p
                    Exit For
                End If
            Next
        End If
    End Sub

	''' <summary>
	''' Starts with an empty, disabled editor; nothing else is usable until a project is opened or
	''' created.
	''' </summary>
	Private Sub DialogScriptTool_Load(sender As Object, e As EventArgs) Handles Me.Load
        FastColoredTextBox1.Text = ""
        FillPlayerList()
        EnableItems(EnableState.Load)
    End Sub

    ''' <summary>
    ''' Called by the status dialog when the user cancels; the cancel is forwarded to the shared
    ''' loader only once a load dialog has been created.
    ''' </summary>
    Private Sub CancelRequested()
		If Not IsNothing(DStatus) Then
			DStatus.AddMessage("Canceling operation ...", False)
			Main.TNETLoader.Cancel()
		End If
	End Sub

    Private Sub btnPublish_Click(sender As System.Object, e As System.EventArgs) Handles btnPublish.Click
        JWMsgBox.ShowMsgBox(Me, " The project folder is the publish folder, copy it where you want")
    End Sub

    ''' <summary>
    ''' Errors and messages are appended to the status dialog as they arrive; completion adds a
    ''' blank line before its message and enables OK so the modal dialog can be closed.
    ''' </summary>
    Private Sub TLEventHandler(eo As TNETLoader.TLEventObj)
        Select Case (eo.EventType)
            Case TNETLoader.TLEventType.ETError
                DStatus.AddMessage(eo.Message, False)
            Case TNETLoader.TLEventType.ETMessage
                DStatus.AddMessage(eo.Message, False)
            Case TNETLoader.TLEventType.ETOperationComplete
                DStatus.AddMessage(vbNewLine & eo.Message, False)
                DStatus.EnableOKButton(True)
        End Select
    End Sub

    Private Sub FastColoredTextBox1_TextChanged(sender As Object, e As FastColoredTextBoxNS.TextChangedEventArgs) Handles FastColoredTextBox1.TextChanged
        CustomSyntaxHighlight(e)
    End Sub

    ''' <summary>
    ''' Only the changed range is restyled, so comment colouring is recomputed for the edited text
    ''' rather than the whole document.
    ''' </summary>
    Public Sub CustomSyntaxHighlight(e As FastColoredTextBoxNS.TextChangedEventArgs)
        'comment highlighting
        e.ChangedRange.SetStyle(GreenStyle, "//.*$", RegexOptions.Multiline)
        e.ChangedRange.SetStyle(GreenStyle, "(/\*.*?\*/)|(/\*.*)", RegexOptions.Singleline)
        e.ChangedRange.SetStyle(GreenStyle, "(/\*.*?\*/)|(.*\*/)", RegexOptions.Singleline Or RegexOptions.RightToLeft)
    End Sub

    Private Sub btnAddHtml_Click(sender As Object, e As EventArgs)
        Dim fdlg As New OpenFileDialog
        Dim fpaths As New List(Of String)

        fdlg.Filter = "HTML files |*.html;*.htm;*.css;*.js|All files|*.*"
        fdlg.Multiselect = True
        fdlg.RestoreDirectory = False
        fdlg.InitialDirectory = LastFolderSupport.GetLastFolder(My.Settings.LastFolder_Video)
        fdlg.CheckPathExists = False

        fdlg.ShowDialog()

    End Sub

    Private Sub btnDebugLoadPlay_Click(sender As Object, e As EventArgs) Handles btnDebugLoadPlay.Click
        DoLoadplay(True)
    End Sub

    Private Sub btnLoadPlay_Click(sender As Object, e As EventArgs) Handles btnLoadPlay.Click
        DoLoadplay(False)
    End Sub

	''' <summary>
	''' Requires saved or discarded edits, a start script and a selected player. Registers this
	''' form's handler on the shared loader, packs the project folder as the source with the startup
	''' and debug flags, and shows a modal DialogStatus for the dumb_load command.
	''' </summary>
	Private Sub DoLoadplay(debugWindow As Boolean)
		If CheckSaveContinue() Then
			If tbStartScript.Text.Length = 0 Then
				JWMsgBox.ShowMsgBox(Me, "Please set a start script.")
				Return
			End If

			Dim tnetLoad As TNETLoader = Main.TNETLoader
			' Registering on each run points the loader's events at this form before the command
			' is requested.
			tnetLoad.SetTLEventHandler(AddressOf TLEventHandler)

			Dim args As New TNETLoader.args_dumb_load
			Dim players As New List(Of PlayerObj)
			If IsNothing(cboxPlayer.SelectedItem) Then
				MsgBox.Show("No player available!")
				Return
			Else
				' The selected player becomes mPlayer, so the choice is kept for later commands.
				mPlayer = cboxPlayer.SelectedItem
			End If
			players.Add(mPlayer)
			args.players = players
			args.sourceDir = tbFile.Text
			args.tirggerStartup = True
            args.debugWindow = debugWindow
            ' A fresh status dialog each run; CancelRequested and TLEventHandler write into
            ' whichever one is current.
            DStatus = New DialogStatus
			DStatus.SetTitle("Load Script Files")
			DStatus.SetInitialMessage("")
			DStatus.SetCancelRequestHandler(AddressOf CancelRequested)
			' OK stays disabled until TLEventHandler receives ETOperationComplete.
			DStatus.EnableOKButton(False)
			DStatus.SetLoaderRequest(tnetLoad, TNETLoader.Commands.dumb_load, args)
			DStatus.ShowDialog()
		End If
	End Sub

    ''' <summary>
    ''' Loops the folder picker until an empty folder is chosen, then creates the project folder
    ''' layout with PublishUtil.MakePublishFolders and starts an untitled script with no start
    ''' script.
    ''' </summary>
    Private Sub btnNewProject_Click(sender As Object, e As EventArgs) Handles btnNewProject.Click
        If CheckSaveContinue() Then
            Dim fdlg As New FolderBrowserDialog()
            fdlg.ShowNewFolderButton = True
            fdlg.Description = "Select an empty folder or create a new one for this project."
            Dim finish As Boolean = False
            Do
                Dim ret As DialogResult = fdlg.ShowDialog()
                If ret = DialogResult.OK Then
                    Dim info As New DirectoryInfo(fdlg.SelectedPath)
                    ' AllDirectories counts files in every subfolder, so a folder holding only
                    ' empty subfolders still counts as empty.
                    Dim files() As FileInfo = info.GetFiles("*.*", SearchOption.AllDirectories)
                    If (files.Length <> 0) Then
                        ' OK reopens the picker; Cancel abandons the new project.
                        If (MsgBox.Show(Me, "Please select and empty folder or create a new one.", "", MessageBoxButtons.OKCancel) = DialogResult.Cancel) Then
                            Return
                        End If
                    Else
                        Dim em As String = ""
                        PublishUtil.MakePublishFolders(fdlg.SelectedPath, em)
                        If (em.Length <> 0) Then
                            ' A folder-creation error ends the operation whichever button the user
                            ' presses.
                            MsgBox.Show(Me, "Error creating project folders: " & em, "", MessageBoxButtons.OKCancel)
                            Return
                        End If
                        finish = True
                    End If
                Else
                    Return
                End If
            Loop Until finish = True

            EnableItems(EnableState.ProjectOpen)
            FastColoredTextBox1.Text = ""
            tbFile.Text = fdlg.SelectedPath
            tbStartScript.Text = ""
            setNewScript()
        End If
    End Sub

    ''' <summary>
    ''' Edits are detected purely by text comparison, so typing and then undoing back to the saved
    ''' text counts as unchanged.
    ''' </summary>
    Public Function isChanged() As Boolean
        If String.Compare(FastColoredTextBox1.Text, myOpenedData.jsText) <> 0 Then
            Return (True)
        End If

        Return (False)
    End Function

    ''' <summary>
    ''' Returns True when the caller may proceed: no edits, the user chose No and the edits are
    ''' dropped, or chose Yes and the save succeeded. Cancel, or a save that is cancelled or fails,
    ''' returns False and the caller must stop.
    ''' </summary>
    Private Function CheckSaveContinue() As Boolean
        Dim flag As Boolean = True

        If isChanged() Then
            Dim res As DialogResult = MsgBox.Show(Me, "Save Changes?", "", MessageBoxButtons.YesNoCancel)
            If (res = DialogResult.Yes) Then
                ' An untitled script has no path, so Yes goes through SaveAs and its file dialog.
                If (CurrentScriptFile = "") Then
                    flag = SaveAs()
                Else
                    flag = SaveScript(CurrentScriptFile)
                End If
            ElseIf res = DialogResult.Cancel Then
                flag = False
            End If
        End If

        Return (flag)
    End Function

    ''' <summary>
    ''' Each debug button sends one command string to the selected player through XAPPManagerComm on
    ''' MP700DEF.XMPORT; the reply and error text are discarded and only a generic message is shown
    ''' on failure.
    ''' </summary>
    Private Sub btnClearDebugWindow_Click(sender As Object, e As EventArgs) Handles btnClearDebugWindow.Click
        mPlayer = cboxPlayer.SelectedItem
        If IsNothing(mPlayer) Then
            MsgBox.Show("No player available!")
            Return
        End If
        Dim ret As String = ""
        Dim em As String = ""
        If Not XAPPManagerComm.SendCommand(mPlayer.IPAddress, MP80Command.Format(mPlayer, "CLEAR_DEBUG_WINDOW()"), ret, em, MP700DEF.XMPORT) Then
            JWMsgBox.ShowMsgBox(Me, "Error sending command!")
        End If
    End Sub

    ''' <summary>
    ''' The selection is read fresh each time, so these commands work without a prior load;
    ''' ENABLE_SCRIPT_DEBUG takes false here and true in the next handler.
    ''' </summary>
    Private Sub btnHideDebugWindow_Click(sender As Object, e As EventArgs) Handles btnHideDebugWindow.Click
        mPlayer = cboxPlayer.SelectedItem
        If IsNothing(mPlayer) Then
            MsgBox.Show("No player available!")
            Return
        End If
        Dim ret As String = ""
        Dim em As String = ""
        If Not XAPPManagerComm.SendCommand(mPlayer.IPAddress, MP80Command.Format(mPlayer, "ENABLE_SCRIPT_DEBUG(false)"), ret, em, MP700DEF.XMPORT) Then
            JWMsgBox.ShowMsgBox(Me, "Error sending command!")
        End If
    End Sub

    Private Sub btnShowDebugWindow_Click(sender As Object, e As EventArgs) Handles btnShowDebugWindow.Click
        mPlayer = cboxPlayer.SelectedItem
        If IsNothing(mPlayer) Then
            MsgBox.Show("No player available!")
            Return
        End If
        Dim ret As String = ""
        Dim em As String = ""
        If Not XAPPManagerComm.SendCommand(mPlayer.IPAddress, MP80Command.Format(mPlayer, "ENABLE_SCRIPT_DEBUG(true)"), ret, em, MP700DEF.XMPORT) Then
            JWMsgBox.ShowMsgBox(Me, "Error sending command!")
        End If
    End Sub

    ''' <summary>
    ''' Closing by any route, including Cancel_Button, is blocked when the user cancels the save
    ''' prompt or a save fails.
    ''' </summary>
    Private Sub DialogScriptTool_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If CheckSaveContinue() = False Then
            e.Cancel = True
        End If
    End Sub

    Private Sub btnShowFolder_Click(sender As Object, e As EventArgs) Handles btnShowFolder.Click
        Process.Start("explorer.exe", tbFile.Text)
    End Sub

    ''' <summary>
    ''' Only the dialog's starting folder is Config; a .js file from any folder can be opened and
    ''' becomes the current file, so later saves write back to it.
    ''' </summary>
    Private Sub btnOpenScript_Click(sender As Object, e As EventArgs) Handles btnOpenScript.Click
        If CheckSaveContinue() Then
            Dim fdlg As New OpenFileDialog
            fdlg.InitialDirectory = Path.Combine(tbFile.Text, "Config")
            fdlg.Filter = "JS Script | *.js"
            fdlg.Multiselect = False

            If fdlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim errMsg As String = ""
                Dim sttext As String = LayoutLib.FileUtils.FileToString(fdlg.FileName, errMsg)
                If errMsg.Length = 0 Then
                    FastColoredTextBox1.Text = sttext
                    myOpenedData.jsText = sttext
                    lblScriptName.Text = IO.Path.GetFileName(fdlg.FileName)
                    CurrentScriptFile = fdlg.FileName
                Else
                    JWMsgBox.ShowMsgBox(Me, "Error opening file!")
                End If
            End If
        End If

    End Sub

    Private Sub btnNewScript_Click(sender As Object, e As EventArgs) Handles btnNewScript.Click
        If CheckSaveContinue() Then
            setNewScript()
        End If
    End Sub

    ''' <summary>
    ''' Resets to an empty, untitled script; clearing jsText along with the editor keeps isChanged
    ''' False, and the empty CurrentScriptFile routes the next save to SaveAs.
    ''' </summary>
    Private Sub setNewScript()
        FastColoredTextBox1.Text = ""
        myOpenedData.jsText = ""
        lblScriptName.Text = "<untitled>"
        CurrentScriptFile = ""
    End Sub

    Private Sub btnSaveAs_Click(sender As Object, e As EventArgs) Handles btnSaveScriptAs.Click
        If CheckSaveContinue() Then
            SaveAs()
        End If
    End Sub

    ''' <summary>
    ''' Offers Config as the folder, writes the editor text to the chosen file, and only after a
    ''' successful write adopts the new path and label. Returns False on dialog cancel or write
    ''' failure, which CheckSaveContinue treats as stop.
    ''' </summary>
    Public Function SaveAs() As Boolean
        Dim fdlg As New SaveFileDialog
        fdlg.InitialDirectory = Path.Combine(tbFile.Text, "Config")
        ' GetFileName of an empty path is empty, so an untitled script offers no default name.
        fdlg.FileName = IO.Path.GetFileName(CurrentScriptFile)
        fdlg.Filter = "JS Script | *.js"

        If fdlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If SaveScript(fdlg.FileName) Then
                CurrentScriptFile = fdlg.FileName
                lblScriptName.Text = IO.Path.GetFileName(fdlg.FileName)
                Return (True)
            End If
        End If

        Return (False)
    End Function

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSaveScript.Click
        DoSave()
    End Sub

    ''' <summary>
    ''' Untitled scripts go through SaveAs; write failures are reported to the user inside
    ''' SaveScript.
    ''' </summary>
    Private Sub DoSave()
        If CurrentScriptFile.Length = 0 Then
            SaveAs()
            Return
        End If
        SaveScript(CurrentScriptFile)
    End Sub

    ''' <summary>
    ''' On success jsText takes the saved text, so isChanged turns False; on failure the error is
    ''' shown and the baseline is left alone, so the edits still count as unsaved.
    ''' </summary>
    Private Function SaveScript(filename As String) As Boolean
        Dim sttext As String = FastColoredTextBox1.Text
        Dim em As String = ""
        If Not LayoutLib.FileUtils.StringToFile(sttext, filename, em) Then
            MsgBox.Show(Me, "File write error: " & em, "", MessageBoxButtons.OK)
            Return False
        Else
            myOpenedData.jsText = sttext
            Return (True)
        End If
    End Function

    ''' <summary>
    ''' Load disables the listed buttons, both flow panels and the editor, and ProjectOpen enables
    ''' the same set; any other value only enables the folder button. Controls outside this set are
    ''' not touched.
    ''' </summary>
    Public Sub EnableItems(state As EnableState)
        Dim btnList() As Button = {btnShowFolder, btnOpenScript, btnSaveScript, btnSaveScriptAs, btnNewScript, btnSetStartScript, btnLoadPlay, btnDebugLoadPlay, btnPublish, btnClearStartScript}
        Select Case state
            Case EnableState.Load
                For Each btn As Button In btnList
                    btn.Enabled = False
                Next
                FlowLayoutPanel1.Enabled = False
                FlowLayoutPanel3.Enabled = False
                FastColoredTextBox1.Enabled = False
            Case EnableState.ProjectOpen
                For Each btn As Button In btnList
                    btn.Enabled = True
                Next
                FlowLayoutPanel1.Enabled = True
                FlowLayoutPanel3.Enabled = True
                FastColoredTextBox1.Enabled = True
            Case Else
                btnShowFolder.Enabled = True
        End Select
    End Sub

    Private Delegate Sub SuspendForQueryDelegate(mre As System.Threading.ManualResetEvent, message As String)
    ''' <summary>
    ''' Called from a worker thread: re-invokes itself on the UI thread, shows the overwrite dialog
    ''' modally, stores its Result in m_QueryResult and sets mre to release the worker. Invoke is
    ''' synchronous, so the result is already stored when the worker's WaitOne returns.
    ''' </summary>
    Public Sub SuspendForQuery(mre As System.Threading.ManualResetEvent, message As String)
        If Me.InvokeRequired Then
            Me.Invoke(New SuspendForQueryDelegate(AddressOf SuspendForQuery), mre, message)
            Return
        End If

        ' DialogAskOverwrite is used through its default form instance, so the same form is reused
        ' for every prompt.
        DialogAskOverwrite.tbMessage.Text = message
        DialogAskOverwrite.ShowDialog(Me)
        m_QueryResult = DialogAskOverwrite.Result
        mre.Set()
    End Sub

    ''' <summary>
    ''' Copies each source file into DestFolder under its own file name, reporting progress after
    ''' each copy and stopping at the next file boundary once cancelled. A missing source or a
    ''' failed copy throws and ends the whole run; files already copied stay in place.
    ''' </summary>
    Private Sub bw_DoWork1(sender As Object, e As DoWorkEventArgs)
        Dim worker As BackgroundWorker = DirectCast(sender, BackgroundWorker)
        Dim args As WorkerArgs = DirectCast(e.Argument, WorkerArgs)
        Dim mediaType As DialogMultiSelect.MediaType = args.mType
        Dim files As List(Of String) = args.FilesToCopy
        Dim destFolder As String = args.DestFolder
        ' askOverRide and overWriteBefore hold the user's blanket answers: once askOverRide is
        ' set, every later existing file is skipped; once overWriteBefore is False, existing files
        ' are overwritten without asking.
        Dim askOverRide As Boolean = False
        Dim overWriteBefore As Boolean = True
        Dim totalFiles As Integer = 0
        Dim percent As Integer = 0
        Dim count As Integer = files.Count

        For Each mi As String In files
            Dim fiSource As New FileInfo(mi)
            Dim fiDest As New FileInfo(Path.Combine(destFolder, Path.GetFileName(mi)))
            Dim doCopy As Boolean = True

            If (overWriteBefore = True AndAlso fiDest.Exists) Then
                If (askOverRide) Then
                    Continue For
                End If

                Dim msg As String = "File " & fiDest.FullName & " exists. Overwrite?"
                Dim mre As New System.Threading.ManualResetEvent(False)
                SuspendForQuery(mre, msg)
                mre.WaitOne()

                ' OK overwrites this file; Retry skips it and every later existing file; Abort
                ' overwrites it and all later ones without asking; any other result skips only
                ' this file.
                Select Case (m_QueryResult)
                    Case DialogResult.OK
                        'continue with overwrite
                    Case DialogResult.Retry
                        askOverRide = True
                        Continue For
                    Case DialogResult.Abort
                        overWriteBefore = False
                    Case Else
                        Continue For
                End Select
            End If

            If (fiSource.Exists()) Then
                Try
                    ' Overwrite is on at the copy itself, so the prompt above is the only guard;
                    ' any copy exception is replaced by a message naming the destination.
                    fiSource.CopyTo(fiDest.FullName, True)
                Catch
                    Throw New Exception("File copy error: " & fiDest.FullName)
                End Try
            Else
                Throw New Exception("File not found: " & fiSource.FullName)
            End If

            totalFiles += 1
            ' Percent counts only copied files against the full list, so with 4 files and one
            ' skipped the bar stops at 75; Convert.ToInt32 rounds the Double, so 2 * 100 / 3 =
            ' 66.67 reports 67.
            worker.ReportProgress(Convert.ToInt32((totalFiles * 100) / count))
            ' Cancellation is checked only after a successful copy; skipped files pass straight to
            ' the next item.
            If (worker.CancellationPending) Then
                e.Cancel = True
                Return
            End If

        Next

    End Sub

    ''' <summary>
    ''' Lets the user pick items of one type, resolves each name to a file path through the matching
    ''' DataManager table, and copies the files into the project's Image, Music or Video folder
    ''' under a progress dialog. Layouts and any other type return before anything is copied.
    ''' </summary>
    Private Sub SelectMediaAndCopy(mType As DialogMultiSelect.MediaType)
        Dim copyList As List(Of DialogMultiSelect.MediaItem) = New List(Of DialogMultiSelect.MediaItem)
        DialogMultiSelect.RunDialog(mType, copyList)

        ' An empty list after the picker means nothing was chosen, and nothing happens.
        If (copyList.Count = 0) Then
            Return
        End If

        Dim copyArgs As New WorkerArgs
        copyArgs.mType = mType


        Dim dt As DataTable = Nothing
        Dim Col As Integer = 0
        Select mType
            Case DialogMultiSelect.MediaType.Layouts
                Return 'NOT HERE

            Case DialogMultiSelect.MediaType.Images
                dt = Main.DataManager.DataTableImages.Table
                Col = 1
                copyArgs.DestFolder = Path.Combine(tbFile.Text, "Image")
            Case DialogMultiSelect.MediaType.Music
                dt = Main.DataManager.DataTableMusic.Table
                Col = 1
                copyArgs.DestFolder = Path.Combine(tbFile.Text, "Music")
            Case DialogMultiSelect.MediaType.Videos
                dt = Main.DataManager.DataTableMedia.Table
                Col = 1
                copyArgs.DestFolder = Path.Combine(tbFile.Text, "Video")
            Case Else
                Return
        End Select

        For Each md As DialogMultiSelect.MediaItem In copyList
            ' Rows.Find looks up by primary key, so the item name must be that table's key value;
            ' names without a row are reported and left out of the copy.
            Dim dr As DataRow = dt.Rows.Find(md.name)
            If Not IsNothing(dr) Then
                ' Column 1 of the row is used as the source file path that the worker copies.
                copyArgs.FilesToCopy.Add(dr(Col))
            Else
                JWMsgBox.ShowMsgBox(Me, "File not found: " & md.name)
            End If
        Next

        DialogScriptToolProgress.RunDialog("Copying media files ...", AddressOf bw_DoWork1, copyArgs)

    End Sub

    ''' <summary>
    ''' Packs the selection, project root and DataManager into PublishToProjectArgs and runs
    ''' bw_DoPublishToProject under the progress dialog; the worker acts on layouts, playlists,
    ''' videos, music and images in the list.
    ''' </summary>
    Private Sub PublishToProject(mType As DialogMultiSelect.MediaType)
        Dim copyList As List(Of DialogMultiSelect.MediaItem) = New List(Of DialogMultiSelect.MediaItem)
        DialogMultiSelect.RunDialog(mType, copyList)

        If (copyList.Count = 0) Then
            Return
        End If

        Dim args As New PublishToProjectArgs
        args.list = copyList
        args.DestFolder = tbFile.Text
        args.dm = Main.DataManager

        DialogScriptToolProgress.RunDialog("Creating playlists and copying needed files ...", AddressOf bw_DoPublishToProject, args)
    End Sub

    ''' <summary>
    ''' Outcome of the last PublishLayout call, written on the UI thread and read by the publish
    ''' worker after its wait event is set.
    ''' </summary>
    Private m_PublishLayoutError As Boolean = False
    Private m_PublishLayoutResults As LayoutDesigner.LayoutCanvasConversion.PublishResults = Nothing
    Private Delegate Sub PublishLayoutDelegate(mre As System.Threading.ManualResetEvent, ldfile As String, opts As LayoutDesigner.LayoutCanvasConversion.PublishOptionsLayout)
    ''' <summary>
    ''' Runs LayoutCanvasConversion.PublishLayout on the UI thread for a worker, records success and
    ''' results in the fields, then sets mre. The results object is stored even on failure, and
    ''' errorMsg is not passed on.
    ''' </summary>
    Public Sub PublishLayout(mre As System.Threading.ManualResetEvent, ldfile As String, opts As LayoutDesigner.LayoutCanvasConversion.PublishOptionsLayout)
        If Me.InvokeRequired Then
            Me.Invoke(New PublishLayoutDelegate(AddressOf PublishLayout), mre, ldfile, opts)
            Return
        End If

        Dim res As New LayoutDesigner.LayoutCanvasConversion.PublishResults
        Dim errorMsg As String = ""
        If Not LayoutDesigner.LayoutCanvasConversion.PublishLayout(ldfile, opts, res, errorMsg) Then
            m_PublishLayoutError = True
        Else
            m_PublishLayoutError = False
        End If

        m_PublishLayoutResults = res

        mre.Set()

    End Sub

    ''' <summary>
    ''' Works in phases: publish each selected layout and gather the media and playlists it refers
    ''' to; turn the directly selected playlists, music, videos and images into playlist files and
    ''' media lists; then copy the de-duplicated video, music and image files into their project
    ''' folders. Problems go into errorList instead of stopping the run, and any error makes the
    ''' worker throw at the end.
    ''' </summary>
    Private Sub bw_DoPublishToProject(sender As Object, e As DoWorkEventArgs)
        Dim worker As BackgroundWorker = DirectCast(sender, BackgroundWorker)
        Dim args As PublishToProjectArgs = DirectCast(e.Argument, PublishToProjectArgs)
        Dim destFolder As String = args.DestFolder
        Dim dm As DataManagerQS = args.dm
        Dim list As List(Of DialogMultiSelect.MediaItem) = args.list

        Dim plFolder As String = System.IO.Path.Combine(destFolder, "Playlist")
        Dim videoFolder As String = System.IO.Path.Combine(destFolder, "Video")
        Dim musicFolder As String = System.IO.Path.Combine(destFolder, "Music")
        Dim imageFolder As String = System.IO.Path.Combine(destFolder, "Image")

        'Get the entire media list and resolve it to media by type
        'Create the files and add them to the DB
        'Publish all the layouts at once
        '    refer the layouts to the playlists
        'Media create all at once - track the files that need copied
        'Copy all the files to their appropriate folders

        Dim plFilesCopy As New List(Of String)
        ' Accumulated source paths per folder; the Contains checks keep each path once, so media
        ' shared by two layouts is copied once.
        Dim videoFilesCopy As New List(Of String)
        Dim musicFilesCopy As New List(Of String)
        Dim imageFilesCopy As New List(Of String)
        Dim errorList As New List(Of String)

        'do all the layouts
        For Each item In list
            Dim layoutName As String = ""
            If item.type = DialogMultiSelect.MediaType.Layouts Then
                layoutName = item.name
                If layoutName.Length <> 0 Then
                    Dim dt As DTTemplateInfo = dm.DataTableTemplateInfo
                    ' The layout name is the template-info table's primary key; its template_base
                    ' column holds the layout file to publish, and an empty value is logged as
                    ' invalid.
                    Dim dr As DataRow = dt.Table.Rows.Find(layoutName)
                    If IsNothing(dr) Then
                        errorList.Add("Failed to read layout: " & layoutName)
                        Continue For
                    End If

                    Dim ldf As String = Convert.ToString(dt.GetData(dr, DTTemplateInfo.cIndex.template_base, ""))
                    If ldf = String.Empty Then
                        errorList.Add("Invalid layout: " & layoutName)
                        Continue For
                    End If

                    Dim opts As New LayoutDesigner.LayoutCanvasConversion.PublishOptionsLayout
                    opts.LayoutName = layoutName
                    opts.PlaylistName = ""
                    ' Layouts publish into the project root, and the returned results list the
                    ' media items each one needs.
                    opts.PublishFolder = destFolder
                    Dim mre As New System.Threading.ManualResetEvent(False)
                    ' Layout publishing runs on the UI thread through PublishLayout; the worker
                    ' blocks here until mre is set, then reads the result fields.
                    PublishLayout(mre, ldf, opts)
                    mre.WaitOne()

                    If m_PublishLayoutError Then
                        errorList.Add("Failed to create layout: " & layoutName)
                        Continue For
                    End If

                    Dim resList As LayoutDesigner.LayoutCanvasConversion.PublishResults = m_PublishLayoutResults
                    ' Per-layout lists mean a layout whose media or playlist step fails adds
                    ' nothing to the copy lists, while its errors remain in errorList.
                    Dim localplFilesCopy As New List(Of String)
                    Dim localVideoFilesCopy As New List(Of String)
                    Dim localMusicFilesCopy As New List(Of String)
                    Dim localImageFilesCopy As New List(Of String)
                    ' The lists are passed in the order video, image, music, playlist, which
                    ' differs from the order they are declared above.
                    If Not PublishUtil.ProcessMediaItemList(dm, resList.MediaItems, localVideoFilesCopy, localImageFilesCopy, localMusicFilesCopy, localplFilesCopy, errorList) Then
                        Continue For
                    End If

                    ' This layout's playlist files are written into the Playlist folder before its
                    ' media are merged into the shared lists.
                    If Not PublishUtil.CreateTNETPlaylistFiles(dm, localplFilesCopy, plFolder, errorList) Then
                        Continue For
                    End If

                    For Each f As String In localVideoFilesCopy
                        If Not videoFilesCopy.Contains(f) Then
                            videoFilesCopy.Add(f)
                        End If
                    Next

                    For Each f As String In localMusicFilesCopy
                        If Not musicFilesCopy.Contains(f) Then
                            musicFilesCopy.Add(f)
                        End If
                    Next

                    For Each f As String In localImageFilesCopy
                        If Not imageFilesCopy.Contains(f) Then
                            imageFilesCopy.Add(f)
                        End If
                    Next
                End If
            End If

            ' Cancellation is checked once per item, after any layout work for it.
            If worker.CancellationPending Then
                e.Cancel = True
                Return
            End If
        Next

        'Create the rest of the playlists
        Dim plList As New List(Of LayoutDesigner.MediaItem)
        ' Maps each directly selected item to a LayoutDesigner.MediaItem with a lowercase type
        ' word; layouts and other types are left out of this pass.
        For Each item In list
            If item.type = DialogMultiSelect.MediaType.Playlists Then
                Dim n As New LayoutDesigner.MediaItem("playlist", item.name)
                plList.Add(n)
            ElseIf item.type = DialogMultiSelect.MediaType.Music Then
                Dim n As New LayoutDesigner.MediaItem("music", item.name)
                plList.Add(n)
            ElseIf item.type = DialogMultiSelect.MediaType.Videos Then
                Dim n As New LayoutDesigner.MediaItem("video", item.name)
                plList.Add(n)
            ElseIf item.type = DialogMultiSelect.MediaType.Images Then
                Dim n As New LayoutDesigner.MediaItem("image", item.name)
                plList.Add(n)
            End If

            If worker.CancellationPending Then
                e.Cancel = True
                Return
            End If
        Next

        Dim vFiles As New List(Of String)
        Dim mFiles As New List(Of String)
        Dim iFiles As New List(Of String)
        Dim tnets As New List(Of String)
        ' The return values are ignored here, so whatever these calls collected still goes on to
        ' be copied, and their failures reach the user only through errorList.
        PublishUtil.ProcessMediaItemList(dm, plList, vFiles, iFiles, mFiles, tnets, errorList)
        PublishUtil.CreateTNETPlaylistFiles(dm, tnets, plFolder, errorList)

        For Each f As String In vFiles
            If Not videoFilesCopy.Contains(f) Then
                videoFilesCopy.Add(f)
            End If
        Next

        For Each f As String In mFiles
            If Not musicFilesCopy.Contains(f) Then
                musicFilesCopy.Add(f)
            End If
        Next

        For Each f As String In iFiles
            If Not imageFilesCopy.Contains(f) Then
                imageFilesCopy.Add(f)
            End If
        Next

        'Copy video
        For Each f As String In videoFilesCopy
            ' Each file lands in its folder under its own name with overwrite on, so two sources
            ' named clip.mp4 in different folders end as one destination file, the later copy
            ' winning.
            Dim fi As New FileInfo(f)
            If Not fi.Exists Then
                errorList.Add("File not found, " & f)
                Continue For
            End If

            Dim destFile As String = System.IO.Path.Combine(videoFolder, System.IO.Path.GetFileName(f))
            Try
                System.IO.File.Copy(f, destFile, True)
            Catch ex As Exception
                errorList.Add("Failed to copy, " & f & " to " & destFile)
                Continue For
            End Try

            ' A missing file or a failed copy skips this check through Continue For, so a cancel
            ' is noticed only after the next successful copy.
            If worker.CancellationPending Then
                e.Cancel = True
                Return
            End If
        Next

        'Copy music
        For Each f As String In musicFilesCopy
            ' Music follows the same missing-check, overwrite-copy and cancel-check steps as
            ' video, into the Music folder; images below do the same into the Image folder.
            Dim fi As New FileInfo(f)
            If Not fi.Exists Then
                errorList.Add("File not found, " & f)
                Continue For
            End If

            Dim destFile As String = System.IO.Path.Combine(musicFolder, System.IO.Path.GetFileName(f))
            Try
                System.IO.File.Copy(f, destFile, True)
            Catch ex As Exception
                errorList.Add("Failed to copy, " & f & " to " & destFile)
                Continue For
            End Try

            If worker.CancellationPending Then
                e.Cancel = True
                Return
            End If
        Next

        'Copy images
        For Each f As String In imageFilesCopy
            Dim fi As New FileInfo(f)
            If Not fi.Exists Then
                errorList.Add("File not found, " & f)
                Continue For
            End If

            Dim destFile As String = System.IO.Path.Combine(imageFolder, System.IO.Path.GetFileName(f))
            Try
                System.IO.File.Copy(f, destFile, True)
            Catch ex As Exception
                errorList.Add("Failed to copy, " & f & " to " & destFile)
                Continue For
            End Try

            If worker.CancellationPending Then
                e.Cancel = True
                Return
            End If
        Next

        ' Any logged error, even a single missing file, ends the run with an exception after all
        ' copies are done; just before that, e.Result is set to a header line followed by one line
        ' per error.
        If errorList.Count > 0 Then
            If errorList.Count Then
                Dim errmsg As String = "ERROR: Failed to publish script" & vbCrLf
                For Each s As String In errorList
                    errmsg = errmsg & s & vbCrLf
                Next

                e.Result = errmsg
            End If

            Throw New Exception("Errors occurred during publish")
        End If
    End Sub

    Private Sub btnSetStartScript_Click(sender As Object, e As EventArgs) Handles btnSetStartScript.Click
        Dim fdlg As New OpenFileDialog
        fdlg.InitialDirectory = Path.Combine(tbFile.Text, "Config")
        fdlg.Filter = "JS Script | *.js"
        fdlg.Multiselect = False
        fdlg.Title = "Select startup .js script"

        Dim finished As Boolean = False

        Do
            If fdlg.ShowDialog() = DialogResult.OK Then
                ' Folders are compared as plain strings, so the directory part of the chosen file
                ' must equal the combined project Config path exactly.
                If Not Path.GetDirectoryName(fdlg.FileName) = Path.Combine(tbFile.Text, "Config") Then
                    JWMsgBox.ShowMsgBox(Me, "Wrong folder", "Please select .js file which is in the project Config folder")
                    Continue Do
                End If

                Dim StartFileName As String = "startup.txt"
                Dim stTarget As String = "StartupItem,Script," & Path.GetFileName(fdlg.FileName)
                Dim stFile As String = Path.Combine(tbFile.Text, "Config", StartFileName)
                Dim em As String = ""

                ' startup.txt is replaced by this one line; on failure the start script box keeps
                ' its old value, but the loop still ends.
                If Not LayoutLib.FileUtils.StringToFile(stTarget, stFile, em) Then
					JWMsgBox.ShowMsgBox(Me, "Unable to copy script: " & stFile)
				Else
					tbStartScript.Text = Path.GetFileName(fdlg.FileName)
				End If

				finished = True
			Else
                finished = True
            End If
        Loop Until finished

    End Sub

    ''' <summary>
    ''' Removes startup.txt; the box is emptied when the file is deleted or was never there, and
    ''' kept when deletion throws.
    ''' </summary>
    Private Sub btnClearStartScript_Click(sender As Object, e As EventArgs) Handles btnClearStartScript.Click
        Dim info As New FileInfo(Path.Combine(tbFile.Text, "Config", "startup.txt"))

        If info.Exists Then
            Try
                info.Delete()
                tbStartScript.Text = ""
            Catch ex As Exception
                JWMsgBox.ShowMsgBox(Me, "Faield to delete: " & info.FullName)
            End Try
        Else
            tbStartScript.Text = ""
        End If

    End Sub


    'Context menu for copy paste
    Private Sub ToolStripCopy_Click(sender As Object, e As EventArgs) Handles ToolStripCopy.Click
		FastColoredTextBox1.Copy()
	End Sub

    Private Sub ToolStripPaste_Click(sender As Object, e As EventArgs) Handles ToolStripPaste.Click
		FastColoredTextBox1.Paste()
	End Sub

    Private Sub CutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CutToolStripMenuItem.Click
        FastColoredTextBox1.Cut()
    End Sub

    Private Sub FastColoredTextBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles FastColoredTextBox1.KeyDown

        ' Ctrl+S with Control as the only modifier saves and shows a two-second tooltip near the
        ' editor's top-right corner, whatever the save outcome.
        If (e.KeyCode = Keys.S AndAlso e.Modifiers = Keys.Control) Then
            DoSave()
            ToolTip1.Show("script saved", Me, FastColoredTextBox1.Location.X + FastColoredTextBox1.Width - 10, FastColoredTextBox1.Location.Y, 2000)
        Else
            Select Case e.KeyCode

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Input for bw_DoWork1: FilesToCopy holds full source paths, DestFolder the target folder, and
    ''' mType the media type they were picked as.
    ''' </summary>
    Public Class WorkerArgs
        Public mType As DialogMultiSelect.MediaType
        Public FilesToCopy As New List(Of String)
        Public DestFolder As String
    End Class

    ''' <summary>
    ''' Input for bw_DoPublishToProject; DestFolder is the project root, under which the worker
    ''' builds its Playlist, Video, Music and Image paths.
    ''' </summary>
    Public Class PublishToProjectArgs
        Public list As List(Of DialogMultiSelect.MediaItem)
        Public DestFolder As String
        Public dm As DataManagerQS
    End Class
End Class
