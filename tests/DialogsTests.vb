Imports System.Reflection
Imports System.Windows.Forms
Imports CalviTo
Imports CCMServerLib
Imports StubPlayer

''' <summary>
''' The dialogs' jobs through the program's own code; those Main opens, through the running program
''' (collection "Program"). Modal dialogs are answered from the UI thread while they are shown.
''' </summary>
<Collection("Program")>
Public Class DialogsTests
    Implements IDisposable

    Private ReadOnly mDir As String = Path.Combine(Path.GetTempPath(), "dialogstests_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(mDir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(mDir, True)
    End Sub

    ''' <summary>
    ''' Shows a modal dialog through show and, every 50 ms on the UI thread, hands the open dialog
    ''' of type T to stepper with the current stage; stepper returns the next stage, and -1 closes
    ''' the dialog. After 20 s the dialog is closed whatever the stage.
    ''' </summary>
    Private Shared Sub DriveDialog(Of T As Form)(ByVal show As Action, ByVal stepper As Func(Of T, Integer, Integer))
        Dim stage As Integer = 0
        Dim started As DateTime = Now
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                Dim dlg As T = Application.OpenForms.OfType(Of T).FirstOrDefault()
                                If dlg Is Nothing Then Return
                                stage = stepper(dlg, stage)
                                If stage < 0 OrElse (Now - started).TotalSeconds > 20 Then
                                    tm.Stop()
                                    dlg.Close()
                                End If
                            End Sub
        tm.Start()
        show()
        tm.Stop()
    End Sub

    Private Function StartPlayer() As StandInPlayer
        ' Its own loopback address, so it does not meet the players of other test classes.
        Dim sp As New StandInPlayer("127.0.0.18", Path.Combine(mDir, "player"), "00A0B0C0D0E8", "Dialogs")
        sp.Start(False)
        Return sp
    End Function

    <Fact>
    Public Sub GPIOTransition_FadeComesBackAsFade()
        Dim tr As New GPIOTransition(GPIOTransition.TRANSITION_TYPE_FADE, 2500, System.Drawing.Color.Black.ToArgb, "bg.png", 0, 1, 500)
        Dim back As New GPIOTransition(tr.ToTransitionDefString)
        Assert.True(back.isValid())
        Assert.Equal(GPIOTransition.TRANSITION_TYPE_FADE, back.TransitionType)
        Assert.Equal(2500, back.Duration)
        Assert.Equal("bg.png", back.Image)
    End Sub

    <Fact>
    Public Sub DialogStatus_StartsItsRequestWhenShown_AndTakesTheLoaderEventsFromItsThread()
        Dim loader As New TNETLoader()
        Dim dlg As New DialogStatus
        loader.SetTLEventHandler(Sub(eo As TNETLoader.TLEventObj)
                                     dlg.AddMessage(eo.Message, False)
                                     If eo.EventType = TNETLoader.TLEventType.ETOperationComplete Then dlg.EnableOKButton(True)
                                 End Sub)
        dlg.SetTitle("Stop Player")
        dlg.SetInitialMessage("")
        dlg.EnableOKButton(False)
        dlg.SetLoaderRequest(loader, TNETLoader.Commands.stop_play, New TNETLoader.StatusData With {.players = New List(Of PlayerObj)})
        Try
            DriveDialog(Of DialogStatus)(Sub() dlg.ShowDialog(), Function(d, stage) If(d.OK_Button.Enabled, -1, 0))
        Finally
            loader.Close(Nothing)
        End Try
        Assert.True(dlg.OK_Button.Enabled)
        Assert.False(dlg.Cancel_Button.Enabled)
        Assert.Contains("Stop operation complete", dlg.tbMessages.Text)
    End Sub


    ''' <summary>
    ''' Adds the players to the program's store and list, as Add Player by IP does, and selects the
    ''' first.
    ''' </summary>
    Private Shared Sub AddPlayers(ByVal main As Main, ByVal ip As String, ByVal ParamArray macs As String())
        Program.Ui(Sub()
                       For Each mac As String In macs
                           PlayerDataObj.Instance().AddPlayer(mac, ip, "Dialogs " & mac, PlayerDataObj.AddPlayerOpt.SKIP_IF_EXISTING, "")
                       Next
                       main.PopulateTreeView()
                       main.SelectTreeNode(macs(0))
                   End Sub)
    End Sub

    Private Shared Sub RemovePlayers(ByVal main As Main, ByVal ParamArray macs As String())
        Program.Ui(Sub()
                       For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x IsNot main AndAlso x.Modal).ToList()
                           f.Close()
                       Next
                       For Each mac As String In macs
                           PlayerDataObj.Instance().DeletePlayer(mac)
                       Next
                       main.PopulateTreeView()
                   End Sub)
    End Sub

    Private Shared Function Control(Of T As Control)(ByVal main As Main, ByVal name As String) As T
        Return CType(Program.Ui(Function() main.Controls.Find(name, True)(0)), T)
    End Function

    ''' <summary>
    ''' Tools, Button Setup: the grid saved under a name through DialogSaveButtonConfig comes back
    ''' from DialogOpenButtonConfig unchanged after the grid was reset.
    ''' </summary>
    <Fact>
    Public Sub ButtonSetup_SavedConfigurationOpensUnchanged()
        Dim main As Main = Program.Start()
        Dim make As MethodInfo = GetType(Dialog6ButtonCfg2).GetMethod("MakeMP700Configuration", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim name As String = "dialogs " & Guid.NewGuid().ToString("N")
        Program.Post(Sub() main.ButtonSetupToolStripMenuItem.PerformClick())
        Dim setup As Dialog6ButtonCfg2 = Program.WaitFor(Of Dialog6ButtonCfg2)()
        Try
            Program.Ui(Sub()
                           Dim row As DataGridViewRow = setup.DataGridView1.Rows(2)
                           row.Cells(2).Value = "playlist"
                           row.Cells(3).Value = "pl1"
                           row.Cells(5).Value = "blink"
                           row.Cells(6).Tag = New GPIOTransition("fade,2000,0,bg.png")
                           setup.DataGridView1.Rows(8).Cells(3).Value = "loop.mp4"
                       End Sub)
            Program.Post(Sub() setup.btnSave.PerformClick())
            Dim saveDlg As DialogSaveButtonConfig = Program.WaitFor(Of DialogSaveButtonConfig)()
            Program.Ui(Sub()
                           saveDlg.tbName.Text = name
                           saveDlg.OK_Button.PerformClick()
                       End Sub)
            Assert.True(Program.WaitUntil(Function() main.DataManager.DataTableButtonConfig.Table.Rows.Find(name) IsNot Nothing))
            Dim saved As String = Program.Ui(Function() CType(make.Invoke(setup, Nothing), MP500ButtonConfiguration).Serialize)

            Program.Ui(Sub()
                           For Each row As DataGridViewRow In setup.DataGridView1.Rows
                               row.Cells(2).Value = "<not set>"
                               row.Cells(3).Value = "<not set>"
                               row.Cells(6).Tag = Nothing
                           Next
                       End Sub)
            Program.Post(Sub() setup.btnOpen.PerformClick())
            Dim openDlg As DialogOpenButtonConfig = Program.WaitFor(Of DialogOpenButtonConfig)()
            Program.Ui(Sub()
                           openDlg.lbConfigs.SelectedItem = name
                           openDlg.OK_Button.PerformClick()
                       End Sub)
            Assert.True(Program.WaitUntil(Function() Not openDlg.Visible))
            Dim opened As String = Program.Ui(Function() CType(make.Invoke(setup, Nothing), MP500ButtonConfiguration).Serialize)

            Assert.Equal(saved, opened)
            Assert.Contains("fade,2000", opened)
        Finally
            RemovePlayers(main)
        End Try
    End Sub

    ''' <summary>
    ''' The player screen's File Manager lists the stand-in player's files and deletes the checked
    ''' one.
    ''' </summary>
    <Fact>
    Public Sub FileManager_ListsThePlayersFiles_AndDeletesTheCheckedOnes()
        Dim main As Main = Program.Start()
        Dim sp As StandInPlayer = StartPlayer()
        Try
            File.WriteAllText(Path.Combine(sp.Folder, "video", "a.mp4"), "video")
            File.WriteAllText(Path.Combine(sp.Folder, "picture", "b.png"), "image")
            AddPlayers(main, sp.IP, sp.Serial)
            Dim btn As Button = Control(Of Button)(main, "btnPlayerStatus")
            ' The button is on the screen's second tab, which the user opens first.
            Program.Ui(Sub() CType(btn.Parent.Parent, TabControl).SelectedTab = CType(btn.Parent, TabPage))
            Program.Post(Sub() btn.PerformClick())
            Dim dlg As DialogFileManager = Program.WaitFor(Of DialogFileManager)()
            Assert.True(Program.WaitUntil(Function() dlg.btnDelete.Enabled AndAlso dlg.lvFiles.Items.Count > 0))
            Assert.Equal({"a.mp4", "b.png"}, Program.Ui(Function() dlg.lvFiles.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(x) x).ToArray()))
            Program.Ui(Sub()
                           For Each item As ListViewItem In dlg.lvFiles.Items
                               item.Checked = (item.Text = "a.mp4")
                           Next
                           dlg.btnDelete.PerformClick()
                       End Sub)
            Assert.True(Program.WaitUntil(Function() dlg.btnDelete.Enabled))
            Assert.False(File.Exists(Path.Combine(sp.Folder, "video", "a.mp4")))
            Assert.True(File.Exists(Path.Combine(sp.Folder, "picture", "b.png")))
            Assert.Equal(1, Program.Ui(Function() dlg.lvFiles.Items.Count))
        Finally
            RemovePlayers(main, sp.Serial)
            sp.Stop()
        End Try
    End Sub

    ''' <summary>
    ''' Tools, File Uploader opens on the active player's address and sends the chosen file there.
    ''' </summary>
    <Fact>
    Public Sub FileUploader_SendsTheChosenFilesToThePlayer()
        Dim main As Main = Program.Start()
        Dim sp As StandInPlayer = StartPlayer()
        Try
            Dim src As String = Path.Combine(mDir, "logo.png")
            File.WriteAllText(src, "not really an image")
            AddPlayers(main, sp.IP, sp.Serial)
            Program.Post(Sub() main.FileUploaderToolStripMenuItem.PerformClick())
            Dim dlg As DialogFileUploader = Program.WaitFor(Of DialogFileUploader)()
            Assert.Equal(sp.IP, Program.Ui(Function() dlg.tbIP.Text))
            Program.Ui(Sub()
                           dlg.lbFiles.Items.Add(src)
                           dlg.cboxType.SelectedItem = XmSendFile.SendFileTypes.picture
                           dlg.btnSend.PerformClick()
                       End Sub)
            Assert.True(Program.WaitUntil(Function() dlg.btnSend.Enabled), Program.Ui(Function() dlg.tbMessages.Text))
            Assert.Contains("Upload complete", Program.Ui(Function() dlg.tbMessages.Text))
            Assert.Equal("not really an image", File.ReadAllText(Path.Combine(sp.Folder, "picture", "logo.png")))
        Finally
            RemovePlayers(main, sp.Serial)
            sp.Stop()
        End Try
    End Sub

    ''' <summary>
    ''' Players, Multi-Player: the ticked players become the player table's selection, the one the
    ''' player screen loads to.
    ''' </summary>
    <Fact>
    Public Sub MultiPlayer_SelectsTheTickedPlayersInThePlayerTable()
        Dim main As Main = Program.Start()
        Dim macs As String() = {"00A0B0C0D0F1", "00A0B0C0D0F2", "00A0B0C0D0F3"}
        Try
            AddPlayers(main, "127.0.0.18", macs)
            Program.Post(Sub() main.LoadAllPlayersToolStripMenuItem.PerformClick())
            Dim dlg As DialogSelectPlayer = Program.WaitFor(Of DialogSelectPlayer)()
            Program.Ui(Sub()
                           For i As Integer = 0 To dlg.clbPlayers.Items.Count - 1
                               If CType(dlg.clbPlayers.Items(i), PlayerObj).MACAddress = macs(2) Then dlg.clbPlayers.SetItemChecked(i, True)
                           Next
                           dlg.OK_Button.PerformClick()
                       End Sub)
            Assert.True(Program.WaitUntil(Function() Not dlg.Visible))
            Dim table As UCPlayerTable = Control(Of UCPlayerTable)(main, "UcPlayerTable1")
            Assert.Equal({macs(0), macs(2)}, Program.Ui(Function() table.GetSelectedPlayers().Select(Function(p) p.MACAddress).OrderBy(Function(m) m).ToArray()))
        Finally
            RemovePlayers(main, macs)
        End Try
    End Sub

    ''' <summary>
    ''' File, Setup: the program paths are stored, and Main hands them to the preview maker on OK.
    ''' </summary>
    <Fact>
    Public Sub Setup_StoresTheProgramPaths_AndMainReadsThemOnOK()
        Dim main As Main = Program.Start()
        Dim s As CalviTo.My.MySettings = CalviTo.My.MySettings.Default
        Dim oldMPlayer As String = s.UserMPlayerPath
        Dim oldFFmpeg As String = s.UserFFmpegPath
        Try
            Program.Post(Sub() main.ToolStripMenuItem5.PerformClick())
            Dim dlg As DialogSetup = Program.WaitFor(Of DialogSetup)()
            Program.Ui(Sub()
                           dlg.tbMPlayer.Text = "/opt/mplayer/mplayer"
                           dlg.tbFFmpeg.Text = "/opt/ffmpeg/ffmpeg"
                           dlg.OK_Button.PerformClick()
                       End Sub)
            Assert.True(Program.WaitUntil(Function() Not dlg.Visible))
            Assert.Equal("/opt/mplayer/mplayer", Main.MPlayerPath())
            Assert.True(Program.WaitUntil(Function() PreviewManager.Instance.FFmpegPath = "/opt/ffmpeg/ffmpeg"))
        Finally
            Program.Ui(Sub()
                           s.UserMPlayerPath = oldMPlayer
                           s.UserFFmpegPath = oldFFmpeg
                           s.Save()
                       End Sub)
        End Try
    End Sub
End Class
