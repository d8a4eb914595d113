''' <summary>
''' Runs a modal dialog that checks a player for a newer application version through the main form's
''' TNETLoader and, on request, performs the update. RunDialog fills the shared instance with the
''' player and update type before showing it. The Load handler then starts a check-only request
''' whose progress events come back through LoadEventMessage. Events may arrive off the UI thread,
''' so LoadEventMessage and AddMessage re-invoke themselves on the form's thread. EnableItems and
''' mAllowClose lock the buttons and block closing while a loader operation runs, and myState tells
''' a completed check apart from a completed update.
''' </summary>
Public Class DialogUpdateManager

    ''' <summary>
    ''' Delegate types used by Invoke to marshal calls back onto the UI thread.
    ''' </summary>
    Private Delegate Sub AddMessageDelegate(ByVal msg As String)
    Private Delegate Sub LoadEventMessagDelegate(ByVal eo As TNETLoader.TLEventObj)
    Private Enum EnableState
        es_start
        es_update_available
        es_no_update_available
        es_update_complete
        es_update_in_process
    End Enum
    Private Enum OpState
        op_CheckForUpdates
        op_Updating
    End Enum
    ''' <summary>
    ''' One shared instance is reused by every RunDialog call, so fields set there persist between
    ''' showings.
    ''' </summary>
    Private Shared DLG As New DialogUpdateManager
    Private mLoader As TNETLoader
    ''' <summary>
    ''' Checked by FormClosing; when false, every close attempt is cancelled, including the
    ''' title-bar button.
    ''' </summary>
    Private mAllowClose As Boolean = True
    Private mPlayer As PlayerObj = Nothing
    Public Enum UpdateType
        ut_player_app
        ut_player_launcher
    End Enum
    Private mUpdateType As UpdateType = UpdateType.ut_player_app
    ''' <summary>
    ''' Lets LoadEventMessage decide whether a completion event belongs to the version check or to
    ''' the actual update.
    ''' </summary>
    Private myState As OpState = OpState.op_CheckForUpdates

    ''' <summary>
    ''' Both buttons request a close, but FormClosing cancels it while the dialog is locked.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click, btnExit.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Maps each stage to button availability and close permission. Only es_start and
    ''' es_update_in_process block closing, and only es_update_available enables the start button.
    ''' </summary>
    Private Sub EnableItems(ByVal es As EnableState)
        Select Case es
            Case EnableState.es_start
                btnStartUpdate.Enabled = False
                btnExit.Enabled = False

                mAllowClose = False
            Case EnableState.es_update_available
                btnStartUpdate.Enabled = True
                btnExit.Enabled = True

                mAllowClose = True
            Case EnableState.es_no_update_available

                btnStartUpdate.Enabled = False
                btnExit.Enabled = True

                mAllowClose = True
            Case EnableState.es_update_complete
                btnStartUpdate.Enabled = False
                btnExit.Enabled = True

                mAllowClose = True
            Case EnableState.es_update_in_process

                btnStartUpdate.Enabled = False
                btnExit.Enabled = False

                mAllowClose = False
        End Select
    End Sub
    Public Sub AddMessage(ByVal msg As String)
        If Me.InvokeRequired Then
            Me.Invoke(New AddMessageDelegate(AddressOf AddMessage), New Object() {msg})
        Else
            ' Keeps the log bounded: once it holds more than 100 lines, the oldest 10 are dropped
            ' before appending. For example, 101 lines keep indexes 10 through 100, leaving 91
            ' lines plus the new message.
            If tbMessage.Lines.Length > 100 Then
                Dim lines As List(Of String) = New List(Of String)
                For i As Int32 = 0 To tbMessage.Lines.Length - 1 - 10
                    lines.Add(tbMessage.Lines(i + 10))
                Next
                tbMessage.ResetText()
                tbMessage.Lines = lines.ToArray()
                tbMessage.AppendText(String.Format("{0}{1}", msg, vbNewLine))
            Else
                tbMessage.AppendText(String.Format("{0}{1}", msg, vbNewLine))
            End If
        End If
    End Sub
    Public Sub LoadEventMessage(ByVal eo As TNETLoader.TLEventObj)
        If Me.InvokeRequired Then
            Me.Invoke(New LoadEventMessagDelegate(AddressOf LoadEventMessage), New Object() {eo})
        Else
            ' Error and completion both unlock the dialog so the user can exit; event types not
            ' listed are ignored.
            Select Case eo.EventType
                Case TNETLoader.TLEventType.ETMessage
                    AddMessage(eo.Message)
                Case TNETLoader.TLEventType.ETError
                    AddMessage(eo.Message)
                    EnableItems(EnableState.es_update_complete)
                Case TNETLoader.TLEventType.ETOperationComplete
                    EnableItems(EnableState.es_update_complete)
                    Dim cs As TNETLoader.CompleteStatus = eo.EventTypeData

                    ' An update is offered only after a check-only request that finished with no
                    ' errors and a result object in Tag. A finished real update has myState set to
                    ' op_Updating, so it skips this and leaves start disabled.
                    If cs.errorCount = 0 AndAlso myState = OpState.op_CheckForUpdates AndAlso Not IsNothing(cs.Tag) Then
                        ' Tag's type depends on the update type, so it is read as the matching
                        ' result structure.
                        If mUpdateType = UpdateType.ut_player_app Then
                            Dim args As TNETLoader.ct_update_xapp_manager
                            args = cs.Tag
                            ' Requires both the availability flag and a strictly greater version;
                            ' equal versions offer nothing.
                            If args.bUpdateAvailable AndAlso args.NewVersion > args.PlayerVersion Then
                                AddMessage("There is a new version available.")
                                AddMessage("Click Start Update to update the player application." & vbCrLf)
                                EnableItems(EnableState.es_update_available)

                            End If
                        Else
                            Dim args As TNETLoader.ct_update_firmware
                            args = cs.Tag
                            If args.bUpdateAvailable AndAlso args.NewVersion > args.PlayerVersion Then
                                AddMessage("There is a new version available.")
                                AddMessage("Click Start Update to update the player firmware (update could take 5 or more minutes)" & vbCrLf)
                                EnableItems(EnableState.es_update_available)

                            End If
                        End If
                    End If

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Sets the player and type on the shared instance before ShowDialog, because the Load handler
    ''' reads them.
    ''' </summary>
    Public Shared Function RunDialog(ByVal player As PlayerObj, ByVal type As UpdateType) As DialogResult
        DLG.mPlayer = player
        DLG.mUpdateType = type
        If type = UpdateType.ut_player_app Then
            DLG.Text = "Update Player Application"
        Else
            DLG.Text = "Update Player Launcher"

        End If
        Return DLG.ShowDialog()
    End Function
    Private Sub btnStartUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartUpdate.Click
        ' Only the player application is updated here; for other types the click does nothing.
        If mUpdateType = UpdateType.ut_player_app Then

            ' Re-registers the handler and sends the same addresses as the check, but with
            ' bCheckForUpdateOnly false so the loader performs the update.
            mLoader.SetTLEventHandler(AddressOf LoadEventMessage)
            Dim args As TNETLoader.args_update_player_app

            args = New TNETLoader.args_update_player_app
            args.player = mPlayer
            args.bCheckForUpdateOnly = False
            args.UpdateFileAddress = My.Settings.PlayerAppUpdateAddress
            args.UpdateQSKioskAddress = My.Settings.PlayerApp2UpdateAddress
            args.UpdateMP90UpdateAddress = My.Settings.PlayerMP90UpdateAddress
            EnableItems(EnableState.es_update_in_process)
            ' Switched before PerformAction so the completion event is not read as a check result.
            myState = OpState.op_Updating
            mLoader.PerformAction(TNETLoader.Commands.update_player_app, args)
        End If
    End Sub

    Private Sub DialogUpdateManager_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The loader belongs to the main form; this dialog borrows it and redirects its event
        ' handler to itself.
        mLoader = My.Forms.Main.TNETLoader

        ' For the player application, closing stays blocked until the loader reports completion or an error.
        EnableItems(EnableState.es_start)
        tbPlayerName.Text = mPlayer.ToString(PlayerObj.FORMAT_NAME_MAC_IP)
        tbMessage.Clear()
        If mUpdateType = UpdateType.ut_player_app Then
            StartCheckPlayerManagerVersion()
        Else
            ' No check runs for other types, so exit is enabled at once.
            EnableItems(EnableState.es_no_update_available)
        End If
    End Sub
    ''' <summary>
    ''' Issues the check-only request; results arrive asynchronously through LoadEventMessage.
    ''' </summary>
    Private Sub StartCheckPlayerManagerVersion()
        mLoader.SetTLEventHandler(AddressOf LoadEventMessage)
        Dim args As TNETLoader.args_update_player_app

        args = New TNETLoader.args_update_player_app
        args.player = mPlayer
        args.bCheckForUpdateOnly = True
        args.UpdateFileAddress = My.Settings.PlayerAppUpdateAddress
        args.UpdateQSKioskAddress = My.Settings.PlayerApp2UpdateAddress
        args.UpdateMP90UpdateAddress = My.Settings.PlayerMP90UpdateAddress
        myState = OpState.op_CheckForUpdates
        mLoader.PerformAction(TNETLoader.Commands.update_player_app, args)

    End Sub

    Private Sub DialogUpdateManager_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If mAllowClose = False Then
            e.Cancel = True
        End If
    End Sub
End Class
