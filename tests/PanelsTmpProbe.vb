Imports System.Windows.Forms
Public Class PanelsTmpProbe
    <Fact>
    Public Sub Probe()
        Using f As New Form
            Dim g As New DataGridView
            f.Controls.Add(g)
            f.Show()
            Dim w As New CCMServerLib.CCMDataGridView(g, New CCMServerLib.CCMDataTable())
            Dim d As New Form
            AddHandler d.Shown, Sub() d.BeginInvoke(Sub() d.Close())
            Dim r = d.ShowDialog(w)
            IO.File.WriteAllText("/tmp/panels_probe.txt", r.ToString & " owner=" & If(d.Owner Is f, "f", "other"))
        End Using
    End Sub
End Class
