Imports System.Deployment.Application
Partial Public NotInheritable Class AboutBox1

    Private Sub AboutBox1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set the title of the form.
        Dim applicationTitle As String
        ' Falls back to the assembly name, minus any extension, when the assembly title is blank.
        If My.Application.Info.Title <> "" Then
            applicationTitle = My.Application.Info.Title
        Else
            applicationTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        Me.Text = String.Format("About {0}", applicationTitle)
        ' Initialize all of the text displayed on the About Box.
        Me.LabelProductName.Text = My.Application.Info.ProductName
        Me.LabelVersion.Text = String.Format("Version {0}", VersionNumber())
        Me.LabelCopyright.Text = My.Application.Info.Copyright
        ' The link label shows the configured website text; UseHyperlink later launches that same
        ' text, and the copy menu item copies it.
        Me.LinkLabel1.Text = My.Settings.CompanyWebSite
        Me.TextBoxDescription.Text = My.Application.Info.Description
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub


    Private Function VersionNumber() As String
        If ApplicationDeployment.IsNetworkDeployed Then
            Dim minr As String = CStr(CInt(ApplicationDeployment.CurrentDeployment.CurrentVersion.MinorRevision))
            Return (Application.ProductVersion & "." & minr)
        Else
            Return Application.ProductVersion
        End If
    End Function

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Only a left-button click opens the link; other buttons do nothing here.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            UseHyperlink()
        End If
    End Sub

    Private Sub UseHyperlink()
        Try
            ' Passes the label's Text, not a link target, to Process.Start so the shell opens it,
            ' and does so only when the label has at least one link area; any failure is rethrown
            ' as an ArgumentException and escapes the click handler.
            If LinkLabel1.Links.Count > 0 Then
                System.Diagnostics.Process.Start(CType(CType(LinkLabel1.Text, String), String))
            End If
        Catch ex As Exception
            Throw New ArgumentException("Link error!", ex)
        End Try
    End Sub

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        Clipboard.SetDataObject(Me.LinkLabel1.Text)
    End Sub
End Class
