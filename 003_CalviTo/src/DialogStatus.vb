''' <summary>
''' The progress window of a loader job. The loader raises its events on its own thread, so the
''' members the event handlers call post themselves to the UI thread.
''' </summary>
Public Class DialogStatus
    Private mCancelRequest As Action
    Private mLoader As TNETLoader
    Private mCommand As TNETLoader.Commands
    Private mArgs As Object

    Public Sub SetTitle(ByVal title As String)
        Me.Text = title
    End Sub

    ''' <summary>
    ''' Also clears what the previous job left, since callers reuse the default instance.
    ''' </summary>
    Public Sub SetInitialMessage(ByVal message As String)
        tbMessages.Text = message
        ProgressBar1.Value = 0
    End Sub

    Public Sub SetCancelRequestHandler(ByVal handler As Action)
        mCancelRequest = handler
    End Sub

    ''' <summary>
    ''' The command is handed to the loader when the dialog is shown.
    ''' </summary>
    Public Sub SetLoaderRequest(ByVal loader As TNETLoader, ByVal command As TNETLoader.Commands, ByVal args As Object)
        mLoader = loader
        mCommand = command
        mArgs = args
    End Sub

    Public Sub EnableOKButton(ByVal enable As Boolean)
        If InvokeRequired Then
            BeginInvoke(New Action(Of Boolean)(AddressOf EnableOKButton), enable)
            Return
        End If
        OK_Button.Enabled = enable
        Cancel_Button.Enabled = Not enable
    End Sub

    ''' <summary>
    ''' clearFirst empties the message box before the line is added.
    ''' </summary>
    Public Sub AddMessage(ByVal message As String, ByVal clearFirst As Boolean)
        If InvokeRequired Then
            BeginInvoke(New Action(Of String, Boolean)(AddressOf AddMessage), message, clearFirst)
            Return
        End If
        If clearFirst Then tbMessages.Clear()
        tbMessages.AppendText(message & vbCrLf)
    End Sub

    Public Sub SetProgressBar(ByVal percent As Integer)
        If InvokeRequired Then
            BeginInvoke(New Action(Of Integer)(AddressOf SetProgressBar), percent)
            Return
        End If
        ProgressBar1.Value = Math.Max(0, Math.Min(100, percent))
    End Sub

    Private Sub DialogStatus_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' The request is taken once, so showing the reused instance again does not repeat it.
        Dim loader As TNETLoader = mLoader
        mLoader = Nothing
        If loader IsNot Nothing Then loader.PerformAction(mCommand, mArgs)
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        If mCancelRequest IsNot Nothing Then mCancelRequest()
    End Sub
End Class
