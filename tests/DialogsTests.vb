Imports System.Reflection
Imports System.Windows.Forms
Imports CalviTo
Imports CCMServerLib
Imports StubPlayer

''' <summary>
''' The dialogs' jobs through the program's own code. Modal dialogs are answered from the UI
''' thread while they are shown.
''' </summary>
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
    ''' Runs onShown once, on the UI thread, the next time form (a reused default instance)
    ''' becomes visible.
    ''' </summary>
    Private Shared Sub WhenShown(ByVal form As Form, ByVal onShown As Action)
        Dim h As EventHandler = Nothing
        h = Sub(s, e)
                If Not form.Visible Then Return
                RemoveHandler form.VisibleChanged, h
                form.BeginInvoke(onShown)
            End Sub
        AddHandler form.VisibleChanged, h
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

    ''' <summary>
    ''' Gives Main's default instance a data manager and a loader, and PlayerDataObj its data
    ''' manager, where they have none yet (a running program keeps its own). The returned action
    ''' takes back only what was given.
    ''' </summary>
    Private Function WithProgram() As Action
        Dim db As String = Path.Combine(mDir, "qsMP80.vdb3")
        Assert.True(DatabaseManager.CreateQSDB(db).Success)
        Dim dm As New DataManagerQS(New DBILocal("Data Source=" & db))
        Dim err As String = ""
        Assert.True(dm.FillDataTables(err), err)
        Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim main As Main = CalviTo.My.MyProject.Forms.Main
        Dim given As New List(Of Tuple(Of FieldInfo, Object))
        For Each t As Tuple(Of Object, FieldInfo, Object) In {
                Tuple.Create(CObj(main), GetType(Main).GetField("mDataManager", flags), CObj(dm)),
                Tuple.Create(CObj(main), GetType(Main).GetField("mTnetLoader", flags), CObj(New TNETLoader())),
                Tuple.Create(CObj(PlayerDataObj.Instance()), GetType(PlayerDataObj).GetField("dm", flags), CObj(dm))}
            If t.Item2.GetValue(t.Item1) Is Nothing Then
                t.Item2.SetValue(t.Item1, t.Item3)
                given.Add(Tuple.Create(t.Item2, t.Item1))
            End If
        Next
        Return Sub()
                   For Each g As Tuple(Of FieldInfo, Object) In given
                       Dim loader As TNETLoader = TryCast(g.Item1.GetValue(g.Item2), TNETLoader)
                       If loader IsNot Nothing Then loader.Close(Nothing)
                       g.Item1.SetValue(g.Item2, Nothing)
                   Next
               End Sub
    End Function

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
    ''' Button Setup saves its grid under a name through DialogSaveButtonConfig and reads it back
    ''' through DialogOpenButtonConfig into a new window; both configurations serialize alike.
    ''' </summary>
    <Fact>
    Public Sub ButtonSetup_SavedConfigurationOpensUnchanged()
        Dim restore As Action = WithProgram()
        Try
            Dim make As MethodInfo = GetType(Dialog6ButtonCfg2).GetMethod("MakeMP700Configuration", BindingFlags.NonPublic Or BindingFlags.Instance)
            Dim first As New Dialog6ButtonCfg2
            first.Show()
            Dim row As DataGridViewRow = first.DataGridView1.Rows(2)
            row.Cells(2).Value = "playlist"
            row.Cells(3).Value = "pl1"
            row.Cells(5).Value = "blink"
            row.Cells(6).Tag = New GPIOTransition("fade,2000,0,bg.png")
            first.DataGridView1.Rows(8).Cells(3).Value = "loop.mp4"
            Dim saveDlg As DialogSaveButtonConfig = CalviTo.My.MyProject.Forms.DialogSaveButtonConfig
            WhenShown(saveDlg, Sub()
                                   saveDlg.tbName.Text = "lobby test"
                                   saveDlg.OK_Button.PerformClick()
                                   If saveDlg.Visible Then saveDlg.Close()
                               End Sub)
            first.btnSave.PerformClick()
            Dim saved As String = CType(make.Invoke(first, Nothing), MP500ButtonConfiguration).Serialize
            first.Close()

            Dim second As New Dialog6ButtonCfg2
            second.Show()
            Dim openDlg As DialogOpenButtonConfig = CalviTo.My.MyProject.Forms.DialogOpenButtonConfig
            WhenShown(openDlg, Sub()
                                   openDlg.lbConfigs.SelectedItem = "lobby test"
                                   openDlg.OK_Button.PerformClick()
                                   If openDlg.Visible Then openDlg.Close()
                               End Sub)
            second.btnOpen.PerformClick()
            Dim opened As String = CType(make.Invoke(second, Nothing), MP500ButtonConfiguration).Serialize
            second.Close()

            Assert.Equal(saved, opened)
            Assert.Contains("fade,2000", opened)
        Finally
            restore()
        End Try
    End Sub

    ''' <summary>
    ''' The players ticked in Multi-Player become the selection of the player table that the
    ''' player screen loads to. A table named as the screen's is put first in Main, where the
    ''' dialog looks for it.
    ''' </summary>
    <Fact>
    Public Sub MultiPlayer_SelectsTheTickedPlayersInThePlayerTable()
        Dim restore As Action = WithProgram()
        Dim table As New UCPlayerTable With {.Name = "UcPlayerTable1"}
        Dim main As Main = CalviTo.My.MyProject.Forms.Main
        Dim macs As String() = {"00A0B0C0D0F1", "00A0B0C0D0F2", "00A0B0C0D0F3"}
        Try
            main.Controls.Add(table)
            main.Controls.SetChildIndex(table, 0)
            For Each mac As String In macs
                PlayerDataObj.Instance().AddPlayer(mac, "127.0.0.18", mac, PlayerDataObj.AddPlayerOpt.SKIP_IF_EXISTING, "")
            Next
            table.Populate(PlayerDataObj.Instance().GetPlayerObjList(), New List(Of PlayerDGVObj))
            Dim dlg As DialogSelectPlayer = CalviTo.My.MyProject.Forms.DialogSelectPlayer
            dlg.PresetSelectedPlayer(macs(0))
            DriveDialog(Of DialogSelectPlayer)(Sub() dlg.ShowDialog(),
                                               Function(d, stage)
                                                   For i As Integer = 0 To d.clbPlayers.Items.Count - 1
                                                       If CType(d.clbPlayers.Items(i), PlayerObj).MACAddress = macs(2) Then d.clbPlayers.SetItemChecked(i, True)
                                                   Next
                                                   d.OK_Button.PerformClick()
                                                   Return 1
                                               End Function)
            Assert.Equal({macs(0), macs(2)}, table.GetSelectedPlayers().Select(Function(p) p.MACAddress).OrderBy(Function(m) m))
        Finally
            main.Controls.Remove(table)
            For Each mac As String In macs
                PlayerDataObj.Instance().DeletePlayer(mac)
            Next
            restore()
        End Try
    End Sub

    <Fact>
    Public Sub Setup_StoresTheProgramPathsMainReads()
        Dim s As CalviTo.My.MySettings = CalviTo.My.MySettings.Default
        Dim oldMPlayer As String = s.UserMPlayerPath
        Dim oldFFmpeg As String = s.UserFFmpegPath
        Try
            Dim dlg As DialogSetup = CalviTo.My.MyProject.Forms.DialogSetup
            DriveDialog(Of DialogSetup)(Sub() dlg.ShowDialog(),
                                        Function(d, stage)
                                            d.tbMPlayer.Text = "/opt/mplayer/mplayer"
                                            d.tbFFmpeg.Text = "/opt/ffmpeg/ffmpeg"
                                            d.OK_Button.PerformClick()
                                            Return 1
                                        End Function)
            Assert.Equal(DialogResult.OK, dlg.DialogResult)
            Assert.Equal("/opt/mplayer/mplayer", Main.MPlayerPath())
            Assert.Equal("/opt/ffmpeg/ffmpeg", Main.FFmpegPath())
        Finally
            s.UserMPlayerPath = oldMPlayer
            s.UserFFmpegPath = oldFFmpeg
            s.Save()
        End Try
    End Sub

    <Fact>
    Public Sub FileManager_ListsThePlayersFiles_AndDeletesTheCheckedOnes()
        Dim restore As Action = WithProgram()
        Dim sp As StandInPlayer = StartPlayer()
        Try
            File.WriteAllText(Path.Combine(sp.Folder, "video", "a.mp4"), "video")
            File.WriteAllText(Path.Combine(sp.Folder, "picture", "b.png"), "image")
            Dim listed As New List(Of String)
            DriveDialog(Of DialogFileManager)(
                Sub() DialogFileManager.ShowFileManager(New PlayerObj With {.IPAddress = sp.IP, .MACAddress = sp.Serial}, "Player File Manager", ""),
                Function(dlg, stage)
                    If Not dlg.btnDelete.Enabled Then Return stage
                    If stage = 1 Then Return -1
                    For Each item As ListViewItem In dlg.lvFiles.Items
                        listed.Add(item.Text)
                        item.Checked = (item.Text = "a.mp4")
                    Next
                    dlg.btnDelete.PerformClick()
                    Return 1
                End Function)
            Assert.Equal({"a.mp4", "b.png"}, listed.OrderBy(Function(x) x))
            Assert.False(File.Exists(Path.Combine(sp.Folder, "video", "a.mp4")))
            Assert.True(File.Exists(Path.Combine(sp.Folder, "picture", "b.png")))
        Finally
            sp.Stop()
            restore()
        End Try
    End Sub

    <Fact>
    Public Sub FileUploader_SendsTheChosenFilesToThePlayer()
        Dim restore As Action = WithProgram()
        Dim sp As StandInPlayer = StartPlayer()
        Try
            Dim src As String = Path.Combine(mDir, "logo.png")
            File.WriteAllText(src, "not really an image")
            Dim messages As String = ""
            DriveDialog(Of DialogFileUploader)(
                Sub() DialogFileUploader.RunDialog(Nothing, sp.IP),
                Function(dlg, stage)
                    If stage = 0 Then
                        dlg.lbFiles.Items.Add(src)
                        dlg.cboxType.SelectedItem = XmSendFile.SendFileTypes.picture
                        dlg.btnSend.PerformClick()
                        Return 1
                    End If
                    messages = dlg.tbMessages.Text
                    Return If(dlg.btnSend.Enabled, -1, 1)
                End Function)
            Assert.Contains("Upload complete", messages)
            Assert.Equal("not really an image", File.ReadAllText(Path.Combine(sp.Folder, "picture", "logo.png")))
        Finally
            sp.Stop()
            restore()
        End Try
    End Sub
End Class
