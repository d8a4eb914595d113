Imports System.Threading
Imports System.Windows.Forms

' One test at a time: the program's forms share default instances and settings, and Mono's GDI+ text
' drawing is not safe on several threads at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program as My.Application does: Main, the default instance, is the main form of a message
''' loop on a UI thread of its own (My.Forms is per thread, so everything that touches the program goes
''' through Ui/Post). Tests that drive it share it and run one at a time (collection "Program").
''' </summary>
Public NotInheritable Class Program
    Private Shared uiThread As Thread
    Private Shared form As CalviTo.Main

    ''' <summary>An exception the program's UI thread did not handle (the test that sees it fails).</summary>
    Public Shared UiError As Exception

    Private Shared standIns As List(Of StubPlayer.StandInPlayer)

    ''' <summary>
    ''' Two stand-in players on this machine (test.sh gives the namespace 192.168.77.2 and .3), started
    ''' once: Lobby (00A0B0C0D002) and Cafe (00A0B0C0D003). They answer the program's player search.
    ''' </summary>
    Public Shared Function Players() As List(Of StubPlayer.StandInPlayer)
        If standIns Is Nothing Then
            standIns = New List(Of StubPlayer.StandInPlayer)
            For Each p In {({"192.168.77.2", "00A0B0C0D002", "Lobby"}), ({"192.168.77.3", "00A0B0C0D003", "Cafe"})}
                Dim sp As New StubPlayer.StandInPlayer(p(0), Path.Combine(Path.GetTempPath(), "standin-" & Guid.NewGuid().ToString("N")), p(1), p(2))
                sp.Start()
                standIns.Add(sp)
            Next
        End If
        Return standIns
    End Function

    Public Shared ReadOnly Property Main As CalviTo.Main
        Get
            Return Start()
        End Get
    End Property

    ''' <summary>Starts the program unless it runs; answers the start-up player search.</summary>
    Public Shared Function Start() As CalviTo.Main
        If form IsNot Nothing AndAlso Not form.IsDisposed Then
            CloseDialogs()
            Return form
        End If
        ' The program reads Img and HelpFiles beside itself (Application.StartupPath), which here is the
        ' test host's folder: put them there as the build puts them beside CalviTo.exe.
        For Each d In {"Img", "HelpFiles"}
            CopyFolder(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, d), Path.Combine(Application.StartupPath, d))
        Next
        UiError = Nothing
        Dim shown As New ManualResetEventSlim()
        Dim created As New ManualResetEventSlim()
        uiThread = New Thread(Sub()
                            ' Mono's WindowsFormsSynchronizationContext posts (e.g. BackgroundWorker results) through
                            ' one static control made on the first UI thread; after a restart, make it on this one.
                            Try
                                Dim marshal As New Control()
                                marshal.CreateControl()
                                GetType(WindowsFormsSynchronizationContext).GetField("invoke_control", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)?.SetValue(Nothing, marshal)
                                form = CalviTo.My.MyProject.Forms.Main
                                AddHandler Application.ThreadException, Sub(s, e) UiError = e.Exception
                            Catch ex As Exception
                                UiError = ex
                                Return
                            Finally
                                created.Set()
                            End Try
                            AddHandler form.Shown, Sub() shown.Set()
                            Application.Run(form)
                        End Sub)
        uiThread.SetApartmentState(ApartmentState.STA)
        uiThread.IsBackground = True
        uiThread.Start()
        created.Wait()
        If UiError IsNot Nothing Then Throw New Exception("the main window could not be made", UiError)
        Dim deadline = Date.Now.AddSeconds(90)
        While Not shown.Wait(200)
            If UiError IsNot Nothing Then Throw New Exception("the program failed", UiError)
            If Date.Now > deadline Then Throw New TimeoutException("the main window did not show")
            If Not form.IsHandleCreated Then Continue While
            Dim scan = Find(Of CalviTo.DialogPlayerScan)()
            If scan IsNot Nothing AndAlso Ui(Function() scan.btnOK.Enabled) Then Ui(Sub() scan.btnOK.PerformClick())
        End While
        Return form
    End Function

    Private Shared Sub CopyFolder(src As String, dst As String)
        For Each f In Directory.GetFiles(src, "*", SearchOption.AllDirectories)
            Dim target = Path.Combine(dst, f.Substring(src.Length + 1))
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            File.Copy(f, target, True)
        Next
    End Sub

    ''' <summary>The program's database file, where Form1_Load puts it.</summary>
    Public Shared ReadOnly Property DatabaseFile As String
        Get
            Return Path.Combine(Path.GetDirectoryName(Application.UserAppDataPath), "qsMP80.vdb3")
        End Get
    End Property

    ''' <summary>The tables as the database file holds them, read through a data manager of their own.</summary>
    Public Shared Function Stored() As CalviTo.DataManagerQS
        Dim dm As New CalviTo.DataManagerQS(New CCMServerLib.DBILocal("Data Source=" & DatabaseFile))
        Dim err As String = ""
        Assert.True(dm.FillDataTables(err), err)
        Return dm
    End Function

    ''' <summary>Makes folder\name with ffmpeg from the given input arguments and returns its path.</summary>
    Public Shared Function MakeMedia(ByVal folder As String, ByVal name As String, ByVal args As String) As String
        Dim f As String = Path.Combine(folder, name)
        Dim psi As New ProcessStartInfo("/usr/bin/ffmpeg", args & " -y """ & f & """") With {.UseShellExecute = False, .RedirectStandardError = True}
        Using p As Process = Process.Start(psi)
            p.StandardError.ReadToEnd()
            p.WaitForExit()
        End Using
        Return f
    End Function

    ''' <summary>
    ''' Ctrl+Alt+M, then the code in the maintenance password box and OK; returns the message the
    ''' program answers with, when one is expected.
    ''' </summary>
    Public Shared Function EnterMaintenanceCode(ByVal code As String, Optional answered As Boolean = False) As String
        Dim onKeyDown = GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Dim done = Post(Sub() onKeyDown.Invoke(form, {New KeyEventArgs(Keys.M Or Keys.Control Or Keys.Alt)}))
        Dim dlg = WaitFor(Of CalviTo.DialogMaintenancePassword)()
        Ui(Sub() dlg.tbPassword.Text = code)
        Post(Sub() dlg.btnOK.PerformClick())
        Dim message As String = If(answered, AnswerMessageBox(), Nothing)
        Assert.True(Returned(done))
        Return message
    End Function

    ''' <summary>Closes the program as the user does (File, Exit) and waits for it to end.</summary>
    Public Shared Sub Close()
        If form Is Nothing OrElse form.IsDisposed Then Return
        Post(Sub() form.Close())
        If Not uiThread.Join(TimeSpan.FromSeconds(60)) Then Throw New TimeoutException("the program did not end")
        form = Nothing
        ' Mono finalizes the fonts of the closed windows on its finalizer thread, and libgdiplus frees a
        ' shared font family twice when that runs while another window makes its fonts: finish it now.
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

    ''' <summary>Runs f on the UI thread and returns its result.</summary>
    Public Shared Function Ui(Of T)(f As Func(Of T)) As T
        Dim ar = form.BeginInvoke(f)
        ' A test that opens a modal dialog here (instead of through Post) fails rather than hangs.
        If Not ar.AsyncWaitHandle.WaitOne(TimeSpan.FromSeconds(60)) Then Throw New TimeoutException("the UI thread did not answer")
        Return CType(form.EndInvoke(ar), T)
    End Function

    Public Shared Sub Ui(a As Action)
        Ui(Function()
               a()
               Return True
           End Function)
    End Sub

    ''' <summary>Closes the dialogs and message boxes an earlier test left open.</summary>
    Public Shared Sub CloseDialogs()
        Dim deadline = Date.Now.AddSeconds(20)
        Do
            Dim open = Ui(Function() Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot form AndAlso f.Visible AndAlso Not f.InvokeRequired).ToList())
            If open.Count = 0 OrElse Date.Now > deadline Then Return
            For Each f In open
                Post(Sub() f.Close())
            Next
            Thread.Sleep(200)
        Loop
    End Sub

    ''' <summary>
    ''' Starts a on the UI thread without waiting: for an action that opens a modal dialog. The result
    ''' is signalled once a has returned.
    ''' </summary>
    Public Shared Function Post(a As Action) As IAsyncResult
        ' What the action throws is kept in UiError, so the test can tell it from a dialog that did not open.
        Return form.BeginInvoke(New Action(Sub()
                                        Try
                                            a()
                                        Catch ex As Exception
                                            UiError = ex
                                        End Try
                                    End Sub))
    End Function

    ''' <summary>Waits (30 s at most) until the call Post started has returned.</summary>
    Public Shared Function Returned(posted As IAsyncResult) As Boolean
        Return posted.AsyncWaitHandle.WaitOne(TimeSpan.FromSeconds(30))
    End Function

    ''' <summary>
    ''' Tools, Player Search, answered with OK once the search is complete; returns its report once the
    ''' program has added the players found and selected the last of them, after the dialog closed.
    ''' </summary>
    Public Shared Function RunPlayerSearch(main As CalviTo.Main) As String
        Dim search = Post(Sub() main.PlayerSearchToolStripMenuItem.PerformClick())
        Dim scan = WaitFor(Of CalviTo.DialogPlayerScan)()
        Assert.True(WaitUntil(Function() scan.btnOK.Enabled))
        Dim report As String = Ui(Function() scan.tbMessages.Text)
        Ui(Sub() scan.btnOK.PerformClick())
        Assert.True(Returned(search))
        Return report
    End Function

    ''' <summary>The open form of type T, or Nothing.</summary>
    Public Shared Function Find(Of T As Form)() As T
        Return Ui(Function() Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible))
    End Function

    ''' <summary>Waits until a form of type T is open (a dialog the program opened) and returns it.</summary>
    Public Shared Function WaitFor(Of T As Form)(Optional seconds As Integer = 30) As T
        Dim deadline = Date.Now.AddSeconds(seconds)
        Do
            Dim f = Find(Of T)()
            If f IsNot Nothing Then Return f
            If Date.Now > deadline Then Throw New TimeoutException(GetType(T).Name & " did not open", UiError)
            Thread.Sleep(100)
        Loop
    End Function

    ''' <summary>
    ''' Waits for a message box (CodeProject.Dialog.MsgBox → MessageBox.Show; under Mono a Form of
    ''' type MessageBoxForm), answers it with result, waits until it has closed and returns its text.
    ''' </summary>
    Public Shared Function AnswerMessageBox(Optional result As DialogResult = DialogResult.OK, Optional seconds As Integer = 30) As String
        Dim deadline = Date.Now.AddSeconds(seconds)
        Do
            Dim box = Ui(Function() Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible))
            If box IsNot Nothing Then
                Dim text = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(box)
                Ui(Sub() box.DialogResult = result)
                ' Until its modal loop has ended, a dialog the next action opens would run inside it.
                WaitUntil(Function() Not Application.OpenForms.Cast(Of Form)().Contains(box))
                Return CStr(text)
            End If
            If Date.Now > deadline Then Throw New TimeoutException("no message box opened")
            Thread.Sleep(100)
        Loop
    End Function

    ''' <summary>
    ''' Clicks the cell of grid in column (by name) and the row whose first cell shows first, as a
    ''' mouse click does (raises CellClick); posted, so an action that opens a dialog can run.
    ''' </summary>
    Public Shared Sub ClickCell(grid As DataGridView, first As String, column As String)
        Dim e = Ui(Function() New DataGridViewCellEventArgs(grid.Columns(column).Index, grid.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = first).Index))
        Dim onClick = GetType(DataGridView).GetMethod("OnCellClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Post(Sub() onClick.Invoke(grid, {e}))
    End Sub

    ''' <summary>
    ''' Answers the file dialog the program opened (under Mono a Form of type DialogForm whose
    ''' owner is the OpenFileDialog/SaveFileDialog): goes to path's folder, types path as the file
    ''' name and clicks Open/Save (closing the form any other way makes Mono's dialog answer Cancel;
    ''' Save refuses while the folder the dialog shows, e.g. a missing Desktop, does not exist).
    ''' </summary>
    Public Shared Sub AnswerFileDialog(path As String, Optional seconds As Integer = 30)
        Dim deadline = Date.Now.AddSeconds(seconds)
        Dim dlg As Form = Nothing
        While dlg Is Nothing
            If Date.Now > deadline Then Throw New TimeoutException("no file dialog opened")
            Thread.Sleep(100)
            dlg = Ui(Function() Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "DialogForm" AndAlso f.Visible))
        End While
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim owner = dlg.GetType().GetField("owner", flags).GetValue(dlg)
        Ui(Sub()
               Dim view = GetType(FileDialog).GetField("mwfFileView", flags).GetValue(owner)
               view.GetType().GetMethod("ChangeDirectory", {GetType(Object), GetType(String)}).Invoke(view, {Nothing, IO.Path.GetDirectoryName(path)})
               CType(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(owner), ComboBox).Text = path
               CType(GetType(FileDialog).GetField("openSaveButton", flags).GetValue(owner), Button).PerformClick()
           End Sub)
        WaitUntil(Function() Not Application.OpenForms.Cast(Of Form)().Contains(dlg))
    End Sub

    ''' <summary>
    ''' Waits for a common dialog the program opened (FolderBrowserDialog, OpenFileDialog…; under Mono a
    ''' Form of type CommonDialog+DialogForm whose field owner is the dialog), lets answer fill it in on
    ''' the UI thread, and closes it with OK.
    ''' </summary>
    Public Shared Sub AnswerCommonDialog(answer As Action(Of CommonDialog), Optional seconds As Integer = 30)
        Dim deadline = Date.Now.AddSeconds(seconds)
        Do
            Dim f = Ui(Function() Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Visible AndAlso x.GetType().FullName = "System.Windows.Forms.CommonDialog+DialogForm"))
            If f IsNot Nothing Then
                Ui(Sub()
                       answer(CType(f.GetType().GetField("owner", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), CommonDialog))
                       f.DialogResult = DialogResult.OK
                   End Sub)
                Return
            End If
            If Date.Now > deadline Then Throw New TimeoutException("no common dialog opened")
            Thread.Sleep(100)
        Loop
    End Sub

    ''' <summary>Waits until cond (run on the UI thread) holds.</summary>
    Public Shared Function WaitUntil(cond As Func(Of Boolean), Optional seconds As Integer = 30) As Boolean
        Dim deadline = Date.Now.AddSeconds(seconds)
        While Not Ui(cond)
            If Date.Now > deadline Then Return False
            Thread.Sleep(100)
        End While
        Return True
    End Function
End Class

''' <summary>The tests that share the running program; it is closed after the last of them.</summary>
<CollectionDefinition("Program", DisableParallelization:=True)>
Public Class ProgramCollection
    Implements ICollectionFixture(Of ProgramCollection.Ending)

    ''' <summary>Closes the program, so no window of it is left when the test host exits.</summary>
    Public Class Ending
        Implements IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
            Program.Close()
            ' Mono's System.Drawing shuts libgdiplus down when the test host ends, before the fonts still
            ' left are finalized, which then frees a shared font family twice: leave libgdiplus be.
            Dim onExit = GetType(Drawing.Font).Assembly.GetType("System.Drawing.SafeNativeMethods+Gdip")?.GetMethod("OnProcessExit", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
            If onExit Is Nothing Then Return
            Dim handler = CType([Delegate].CreateDelegate(GetType(EventHandler), onExit), EventHandler)
            RemoveHandler AppDomain.CurrentDomain.ProcessExit, handler
            RemoveHandler AppDomain.CurrentDomain.DomainUnload, handler
        End Sub
    End Class
End Class
