Imports System.Windows.Forms
Imports CalviTo
' TEMPORARY probe (jobscontent), removed before the report.
<Collection("Program")>
Public Class ScratchJobsContent
    <Fact>
    Public Sub Probe()
        Dim m = Program.Start()
        Program.Ui(Sub() m.ToolStripBtnWebsites.PerformClick())
        Dim s2 = Program.Ui(Function() m.ToolStripBtnWebsites.Visible & " " & m.ToolStripBtnWebsites.Enabled & " " & m.Enabled & " " & m.Visible & " " & m.WindowState.ToString() & " " & m.MainPanel.Visible & " " & String.Join(";", m.MainPanel.Controls.Cast(Of Control).Select(Function(f) f.GetType().Name & ":" & f.Visible)))
        IO.File.WriteAllText("/tmp/jcscratch/out.txt", s2 & vbLf & If(Program.UiError?.ToString(), ""))
    End Sub
End Class
