Imports System.Windows.Forms
Imports CalviTo
' TEMPORARY probe (jobscontent), removed before the report.
<Collection("Program")>
Public Class ScratchJobsContent
    <Fact>
    Public Sub Probe()
        Dim m = Program.Start()
        Program.Ui(Sub() m.ToolStripBtnVideo.PerformClick())
        Dim panel = Program.Ui(Function() m.MainPanel.Controls.OfType(Of UCVideoPanel).Single(Function(c) c.Visible))
        Program.Post(Sub() panel.btnAddFiles.PerformClick())
        Threading.Thread.Sleep(3000)
        Dim s = Program.Ui(Function() String.Join(";", Application.OpenForms.Cast(Of Form).Select(Function(f) f.GetType().FullName & ":" & f.Visible & ":" & f.Text)))
        Program.AnswerFileDialog("/tmp/jcscratch/x.mp4")
        Threading.Thread.Sleep(5000)
        Dim s2 = Program.Ui(Function() String.Join(";", Application.OpenForms.Cast(Of Form).Select(Function(f) f.GetType().FullName & ":" & f.Visible & ":" & f.Text)))
        Dim n = Program.Ui(Function() String.Join(";", m.DataManager.DataTableMedia.Table.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0)) & "|" & r.RowState.ToString())))
        Dim p = Program.Ui(Function() m.ToolStripBtnKioskProjects.Available & " " & m.ToolStripBtnKioskProjects.Visible & " " & CalviTo.My.MySettings.Default.enableInteractivity)
        Assert.Equal("", s & vbLf & s2 & vbLf & n & vbLf & p & vbLf & If(Program.UiError?.ToString(), ""))
    End Sub
End Class
