' Lets the user pick a layout from the template table and export it to a zip file. Load fills the
' combo box and preselects the template chosen in the main templates grid. Export looks the layout
' up, asks for a target path, reads the designer file and starts the export on a separate thread.
' While that thread runs, the buttons are disabled and closing is refused. TSClose brings the
' result back to the UI thread, reports it and closes the dialog.
#Region " Imports "

Imports System.Threading

#End Region

Public Class DialogExportLayout

#Region " Attributes "

    Private mDataManager As DataManagerQS

    ''' <summary>
    ''' False while an export thread runs, and FormClosing uses it to refuse closing.
    ''' </summary>
    Private mBAllowClose = True

#End Region

#Region " Constructor(s) "

    ''' <summary>
    ''' Private, so the dialog is only created through ShowExportDialog.
    ''' </summary>
    Private Sub New(dm As DataManagerQS)

        ' This call is required by the designer.
        InitializeComponent()

        mDataManager = dm
    End Sub

#End Region

#Region " Event Handlers "

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click

        Dim serr As String = ""
        Dim layout As String = cboxLayout.Text

        ' Looks the row up by the template table's primary key using the combo text, and Nothing
        ' means there is no such layout.
        Dim template = mDataManager.DataTableTemplateInfo.Table.Rows.Find(cboxLayout.Text)
        If (IsNothing(template)) Then
            serr = "layout not found"
            CodeProject.Dialog.MsgBox.Show(Me, serr)
            Exit Sub
        End If


        ' now build the layout file

        ' filename is same as the layout
        ' ask where to save the file
        Dim saveFileDialog1 As New SaveFileDialog()

        saveFileDialog1.FileName = layout + ".zip"
        saveFileDialog1.Filter = "Zip file | *.zip"
        saveFileDialog1.OverwritePrompt = True

        If saveFileDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If

        ' get the design file
        Dim desfile As String = mDataManager.DataTableTemplateInfo.GetData(template, 3, "")
        ' An empty result, which is the default passed to GetData, stops here before any thread is
        ' started.
        If desfile.Length = 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, "Unable to read from designer file from database")
            Exit Sub
        End If

        ' construct the parametes for LayoutDesigner
        Dim eo = New LayoutDesigner.Publish.PerformCCM2ExportFromLDParmeters()
        eo.layoutName = layout
        eo.playlistName = "f9"
        eo.ldfile = desfile

        ' start Thread with export
        EnableItems(False)

        Dim th = New Thread(AddressOf DoCCMExport)
        ' The apartment state has to be set before Start is called.
        th.SetApartmentState(ApartmentState.STA)

        ' The parameters and the path travel as one object because a thread start method takes a
        ' single argument.
        Dim ed = New DoExportData(eo, saveFileDialog1.FileName)

        th.Start(ed)

    End Sub


    Private Class DoExportData
        Public eo As LayoutDesigner.Publish.PerformCCM2ExportFromLDParmeters
        Public filename As String = ""

        Public Sub New(eo As LayoutDesigner.Publish.PerformCCM2ExportFromLDParmeters, fname As String)
            Me.eo = eo
            filename = fname
        End Sub
    End Class

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

#End Region

#Region " Shared Methods "

    Private Shared Form As DialogExportLayout

    ''' <summary>
    ''' Shows the dialog modally and returns OK only after a successful export.
    ''' </summary>
    Public Shared Function ShowExportDialog(dm As DataManagerQS) As System.Windows.Forms.DialogResult
        Dim dlg = New DialogExportLayout(dm)
        Return dlg.ShowDialog()
    End Function

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Lists each non-empty name from column 0 of the template rows. It then preselects the first
    ''' template selected in the main grid, and falls back to the first listed item when none is
    ''' selected.
    ''' </summary>
    Private Sub DialogExportLayout_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        cboxLayout.Items.Clear()

        For Each erow As DataRow In mDataManager.DataTableTemplateInfo.Table.Rows

            Dim cRowName As String = mDataManager.DataTableTemplateInfo.GetData(erow, 0, "")
            If (cRowName.Length = 0) Then
                Continue For
            End If

            cboxLayout.Items.Add(cRowName)

        Next

        ' pre select the selected project if it exists in the list of items
        Dim selected = DirectCast(Main.DGVTemplates.GetSelectedRows(), List(Of DataRow))
        Dim selLayout As String = ""
        If (selected.Count <> 0) Then
            selLayout = CStr(selected(0)(0))
        End If

        If (selLayout.Length <> 0) Then
            cboxLayout.SelectedItem = selLayout

        ElseIf (cboxLayout.Items.Count <> 0) Then
            cboxLayout.SelectedIndex = 0

        End If

    End Sub

    Private Delegate Sub TSCloseDelegate(gotError As Boolean, errmsg As String)

    ''' <summary>
    ''' Runs on the worker thread, and each path ends in a single TSClose call that reports the
    ''' outcome.
    ''' </summary>
    Private Sub DoCCMExport(userData As Object)

        Dim dat = CType(userData, DoExportData)

        Dim errmsg = ""
        dat.eo.AndroidCCMPublish = True
        If (Not LayoutDesigner.Publish.PerformCCM2ExportFromLD(dat.eo, dat.filename, errmsg)) Then
            TSClose(True, errmsg)
            Exit Sub
        End If

        TSClose(False, "")

    End Sub

    ''' <summary>
    ''' When called from the worker, it first re-invokes itself on the UI thread. Controls are
    ''' re-enabled before Close, since FormClosing would otherwise cancel the close.
    ''' </summary>
    Public Sub TSClose(ByVal gotError As Boolean, ByVal errmsg As String)
        If (Me.InvokeRequired) Then
            Invoke(New TSCloseDelegate(AddressOf TSClose), gotError, errmsg)
            Exit Sub
        End If

        EnableItems(True)
        If (gotError) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Export failed, " + errmsg, "")
        Else
            CodeProject.Dialog.MsgBox.Show(Me, "Export Succeeded!", "")
            Me.DialogResult = DialogResult.OK
        End If

        Close()

    End Sub

    Private Sub EnableItems(enable As Boolean)
        If (enable) Then
            Me.Cursor = Cursors.Default
        Else
            Me.Cursor = Cursors.WaitCursor
        End If

        btnExport.Enabled = enable
        Cancel_Button.Enabled = enable
        mBAllowClose = enable
    End Sub


#End Region

    ''' <summary>
    ''' Cancels every close attempt, including the title bar button, while an export is running.
    ''' </summary>
    Private Sub DialogExportLayout_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If (Not mBAllowClose) Then
            e.Cancel = True
        End If
    End Sub
End Class
