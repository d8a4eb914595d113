Imports System.ComponentModel

''' <summary>
''' Runs a script tool job on a BackgroundWorker while showing its progress. The job may be
''' cancelled; when it fails, the text it left in e.Result, else the exception's message, is shown.
''' Returns OK when the job finished, Cancel when it was cancelled and Abort when it failed.
''' </summary>
Public Class DialogScriptToolProgress
    Private mWork As DoWorkEventHandler
    Private mArgument As Object
    Private mFailed As Boolean = False

    Public Shared Function RunDialog(ByVal title As String, ByVal work As DoWorkEventHandler, ByVal argument As Object) As DialogResult
        Dim dlg As New DialogScriptToolProgress
        dlg.Text = title
        dlg.mWork = work
        dlg.mArgument = argument
        Return dlg.ShowDialog()
    End Function

    Private Sub DialogScriptToolProgress_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        bw.RunWorkerAsync(mArgument)
    End Sub

    Private Sub bw_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles bw.DoWork
        Try
            mWork(sender, e)
        Catch ex As Exception
            ' A failed job cannot hand back e.Result, so the text it put there travels as the error.
            Throw New Exception(If(TypeOf e.Result Is String, CStr(e.Result), ex.Message), ex)
        End Try
    End Sub

    Private Sub bw_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Handles bw.ProgressChanged
        ProgressBar1.Value = Math.Max(0, Math.Min(100, e.ProgressPercentage))
    End Sub

    Private Sub bw_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles bw.RunWorkerCompleted
        ' A failure stays on screen until the user closes it.
        If e.Error IsNot Nothing Then
            mFailed = True
            btnCancel.Text = "Close"
            tbStatus.Text = e.Error.Message
        Else
            Me.DialogResult = If(e.Cancelled, DialogResult.Cancel, DialogResult.OK)
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        If mFailed Then
            Me.DialogResult = DialogResult.Abort
        Else
            tbStatus.Text = "Cancelling ..."
            bw.CancelAsync()
        End If
    End Sub

End Class
