Imports System.Reflection
Imports System.Windows.Forms
Imports CalviTo
Imports StubPlayer

''' <summary>
''' The dialogs' jobs through the running program (collection "Program"), on its UI thread. Modal
''' dialogs are opened with Post and answered through Ui while they are shown.
''' </summary>
<Collection("Program")>
Public Class DialogsTests

    <Fact>
    Public Sub GPIOTransition_FadeComesBackAsFade()
        ' The type, duration 2500, background colour as ARGB and image are the values checked
        ' after the round trip.
        Dim tr As New GPIOTransition(GPIOTransition.TRANSITION_TYPE_FADE, 2500, System.Drawing.Color.Red.ToArgb, "bg.png", 0, 1, 500)
        ' The transition is rebuilt from its definition string, so any field the string drops
        ' would fail the checks below.
        Dim back As New GPIOTransition(tr.ToTransitionDefString)
        Assert.True(back.isValid())
        Assert.Equal(GPIOTransition.TRANSITION_TYPE_FADE, back.TransitionType)
        Assert.Equal(2500, back.Duration)
        Assert.Equal(System.Drawing.Color.Red.ToArgb, back.BackColor)
        Assert.Equal("bg.png", back.Image)
    End Sub

    ''' <summary>
    ''' Tools, Button Setup: a fade chosen with a row's Transition button is saved with the
    ''' configuration and comes back as that fade when the configuration is opened.
    ''' </summary>
    <Fact>
    Public Sub ButtonSetup_FadeFromTheTransitionDialog_IsSavedAndOpenedAgain()
        Dim main As Main = Program.Start()
        Dim name As String = "dialogs " & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' The grid's private cell-click handler is fetched by reflection, so the test can invoke
        ' it as a click on a row's Transition button would.
        Dim clickCell As MethodInfo = GetType(Dialog6ButtonCfg2).GetMethod("DataGridView1_CellContentClick", BindingFlags.NonPublic Or BindingFlags.Instance)
        ' Post is used rather than Ui because the menu item opens a modal dialog, and Ui would not
        ' return until it closed.
        Program.Post(Sub() main.ButtonSetupToolStripMenuItem.PerformClick())
        Dim setup As Dialog6ButtonCfg2 = Program.WaitFor(Of Dialog6ButtonCfg2)()
        ' The lambda reads the GPIOTransition kept in the Tag of row 3's colTransition cell afresh
        ' on each call, so later calls see the reopened configuration.
        Dim transition As Func(Of GPIOTransition) = Function() Program.Ui(Function() CType(setup.DataGridView1.Rows(3).Cells("colTransition").Tag, GPIOTransition))
        Try
            Program.Post(Sub() clickCell.Invoke(setup, {setup.DataGridView1, New DataGridViewCellEventArgs(setup.DataGridView1.Columns("colTransitionButton").Index, 3)}))
            Dim dlg As DialogButtonTransition = Program.WaitFor(Of DialogButtonTransition)()
            Program.Ui(Sub()
                           dlg.cboxType.SelectedItem = GPIOTransition.TRANSITION_TYPE_FADE
                           dlg.nudDuration.Value = 2000
                           dlg.OK_Button.PerformClick()
                       End Sub)
            ' WaitUntil polls because the cell is updated on the UI thread after the dialog's OK.
            Assert.True(Program.WaitUntil(Function() CStr(setup.DataGridView1.Rows(3).Cells("colTransition").Value) = "fade"))

            Program.Post(Sub() setup.btnSave.PerformClick())
            Dim saveDlg As DialogSaveButtonConfig = Program.WaitFor(Of DialogSaveButtonConfig)()
            Program.Ui(Sub()
                           saveDlg.tbName.Text = name
                           saveDlg.OK_Button.PerformClick()
                       End Sub)
            Assert.True(Program.WaitUntil(Function() setup.Label1.Text.EndsWith(name)))
            ' The label, cell text and Tag are cleared, so the checks after Open can only pass if
            ' the values came back from the saved configuration.
            Program.Ui(Sub()
                           setup.Label1.Text = ""
                           setup.DataGridView1.Rows(3).Cells("colTransition").Value = "none"
                           setup.DataGridView1.Rows(3).Cells("colTransition").Tag = Nothing
                       End Sub)
            Program.Post(Sub() setup.btnOpen.PerformClick())
            Dim openDlg As DialogOpenButtonConfig = Program.WaitFor(Of DialogOpenButtonConfig)()
            Program.Ui(Sub()
                           openDlg.lbConfigs.SelectedItem = name
                           openDlg.OK_Button.PerformClick()
                       End Sub)
            Assert.True(Program.WaitUntil(Function() setup.Label1.Text.EndsWith(name)))
            Assert.Equal("fade", Program.Ui(Function() CStr(setup.DataGridView1.Rows(3).Cells("colTransition").Value)))
            Assert.Equal(GPIOTransition.TRANSITION_TYPE_FADE, transition().TransitionType)
            Assert.Equal(2000, transition().Duration)
        Finally
            Program.Ui(Sub()
                           setup.Close()
                           Dim t As DTButtonConfig = main.DataManager.DataTableButtonConfig
                           Dim r As DataRow = t.Table.Rows.Find(name)
                           If r IsNot Nothing Then r.Delete()
                           t.ApplyChangesToDB("")
                       End Sub)
        End Try
    End Sub

    ''' <summary>
    ''' Tools, Player Search: a known player found at its stored address with an empty label keeps
    ''' its stored name.
    ''' </summary>
    <Fact>
    Public Sub PlayerSearch_EmptyScannedLabel_KeepsTheStoredName()
        ' The second player from Program.Players() is used; its name is changed below and restored
        ' in Finally.
        Dim cafe As StandInPlayer = Program.Players()(1)
        Dim main As Main = Program.Start()
        Dim label As String = cafe.Name
        Program.Ui(Sub()
                       ' The player is registered under its current label, overwriting any stored
                       ' entry, and the tree is refreshed so the search has a known player to
                       ' match.
                       PlayerDataObj.Instance().AddPlayer(cafe.Serial, cafe.IP, label, PlayerDataObj.AddPlayerOpt.OVERWRITE_IF_EXISTING, "")
                       main.PopulateTreeView()
                   End Sub)
        ' An empty name makes the player report an empty label when scanned.
        cafe.Name = ""
        Try
            Program.RunPlayerSearch(main)
            Assert.Equal(label, Program.Ui(Function() PlayerDataObj.Instance().GetPlayerObj(cafe.Serial).PlayerName))
        Finally
            ' The name is restored so later tests in the collection see the player labelled again.
            cafe.Name = label
        End Try
    End Sub
End Class
