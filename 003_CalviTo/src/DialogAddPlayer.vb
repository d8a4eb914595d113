' A modal dialog that looks up a networked player by IP address before the player can be added.
' Clicking Get Info validates the address, records whether the private group setting is used, and
' sends a serial-number request asynchronously. That request's callback sends a name request, and
' the name callback fills in the ID and label fields and enables Add. While a request is pending,
' the controls are disabled and closing is blocked through a shared flag. RunDialog shows the form
' and copies the fields back through its ByRef parameters only when the result is OK.
Imports CelabsAPI
Public Class DialogAddPlayer
    Private Delegate Sub CommandCompleteDelegate(ByVal resultMessage As String, ByVal gotError As Boolean, ByVal errorMessage As String, ByVal userData As Object)
    ''' <summary>
    ''' EnableItems(False) clears this while a request is outstanding, and FormClosing cancels any
    ''' close while it is False.
    ''' </summary>
    Private mbAllowClose As Boolean = True
    ''' <summary>
    ''' Holds the serial number from the first reply until the name reply arrives, when both are
    ''' written to the form together.
    ''' </summary>
    Private SavedPlayerId As String = ""
    ''' <summary>
    ''' Set from the checkbox in btnGetInfo_Click; CommandComplete reads it to decide whether the
    ''' name request also carries the group.
    ''' </summary>
    Private mbUseSecureGroup As Boolean = False
    Private mSecureGroup As String = ""

    Public ReadOnly Property IPAddress() As String
        Get
            Return txtIPAddress.Text
        End Get
    End Property
    ''' <summary>
    ''' Handles the Cancel button, despite its name.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()

    End Sub

    Public Shared Function RunDialog(ByVal GroupEnable As Boolean, ByVal PlayerGroup As String, ByRef playerId As String, ByRef playerLabel As String, ByRef playerIPAddress As String, ByRef useSecureGroup As Boolean, ByRef secureGroup As String) As DialogResult
        Dim dialog As New DialogAddPlayer()
        dialog.SavedPlayerId = ""
        ' Add stays disabled until both replies succeed, so OK can only come back after a complete
        ' lookup.
        dialog.btnAdd.Enabled = False
        Dim Result As DialogResult = 0

        Result = dialog.ShowDialog
        If Result = DialogResult.OK Then
            playerId = dialog.tbPlayerID.Text
            playerLabel = dialog.tbPlayerLabel.Text
            playerIPAddress = dialog.txtIPAddress.Text
            useSecureGroup = dialog.mbUseSecureGroup
            secureGroup = dialog.mSecureGroup
        End If
        ' ShowDialog does not dispose the form on close, so the fields are read first and the form
        ' is disposed here.
        dialog.Dispose()
        Return Result
    End Function

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    Private Sub DialogAddPlayer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EnableItems(True)
        txtMessage.Clear()
    End Sub
    Private Sub CommandComplete(ByVal resultMessage As String, ByVal gotError As Boolean, ByVal errorMessage As String, ByVal userData As Object)
        ' Replies may arrive on another thread; BeginInvoke re-posts the same call with the same
        ' arguments to the UI thread before any control is touched.
        If Me.InvokeRequired Then
            BeginInvoke(New CommandCompleteDelegate(AddressOf CommandComplete), resultMessage, gotError, errorMessage, userData)
        Else
            If gotError Then
                JWMsgBox.ShowMsgBox(Me, "Player not found!")
                EnableItems(True)

            Else
                ' The comparison ignores case, so "invalid" or "Error" is also rejected, and each
                ' failure re-enables the controls so the user can retry.
                If String.Compare(resultMessage, "INVALID", True) = 0 Then
                    JWMsgBox.ShowMsgBox(Me, "Invalid response from player!")
                    EnableItems(True)
                    Return
                End If
                If String.Compare(resultMessage, "ERROR", True) = 0 Then
                    JWMsgBox.ShowMsgBox(Me, "Error in player response!")
                    EnableItems(True)
                    Return
                End If
                ' Any other reply is taken as the serial number, and the name request goes to the
                ' same address while the form stays disabled.
                SavedPlayerId = resultMessage
                Dim player As PlayerObj = New PlayerObj
                player.IPAddress = txtIPAddress.Text
                If mbUseSecureGroup Then
                    ' Reads the setting directly rather than mSecureGroup, though btnGetInfo_Click
                    ' filled that field from the same setting.
                    player.SecureGroup = My.Settings.PlayerGroup
                End If
                XAPPManagerComm.SendCommandAsync(txtIPAddress.Text, MP80Command.Format(player, "GET_NAME"), AddressOf CommandComplete1, Nothing)

            End If
        End If
    End Sub

    Private Sub CommandComplete1(ByVal resultMessage As String, ByVal gotError As Boolean, ByVal errorMessage As String, ByVal userData As Object)
        If Me.InvokeRequired Then
            BeginInvoke(New CommandCompleteDelegate(AddressOf CommandComplete1), resultMessage, gotError, errorMessage, userData)
        Else
            If gotError Then
                JWMsgBox.ShowMsgBox(My.Forms.Main, "Player not found!")
                EnableItems(True)

            Else

                If String.Compare(resultMessage, "INVALID", True) = 0 Then
                    JWMsgBox.ShowMsgBox(My.Forms.Main, "Invalid response from player!")
                    EnableItems(True)
                    Return
                End If
                If String.Compare(resultMessage, "ERROR", True) = 0 Then
                    JWMsgBox.ShowMsgBox(My.Forms.Main, "Error in player response!")
                    EnableItems(True)

                    Return
                End If

                tbPlayerLabel.Text = resultMessage
                tbPlayerID.Text = SavedPlayerId
                EnableItems(True)
                btnAdd.Enabled = True
                ' Locking the address keeps the returned ID and label tied to the address that
                ' produced them.
                txtIPAddress.Enabled = False
            End If

        End If
    End Sub
    ''' <summary>
    ''' With enable False, the progress text is shown, the address becomes read-only, and Get Info
    ''' and Cancel are disabled.
    ''' </summary>
    Private Sub EnableItems(ByVal enable As Boolean)
        Label2.Enabled = enable
        btnGetInfo.Enabled = enable
        txtIPAddress.ReadOnly = Not enable
        btnCancel.Enabled = enable
        txtMessage.Visible = Not enable
        mbAllowClose = enable
    End Sub

    Private Sub DialogAddPlayer_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not mbAllowClose Then
            e.Cancel = True
        End If
    End Sub

    Private Sub btnGetInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetInfo.Click
        ' An invalid address returns before any state changes or any request is sent.
        If Not Utilities.ValidateIPAddress(txtIPAddress.Text) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please enter a valid IP address in form nnn.nnn.nnn.nnn", "", MessageBoxButtons.OK)
            Return
        End If

        Dim player As PlayerObj = New PlayerObj

        If chkUsePrivateGroup.Checked Then
            player.SecureGroup = My.Settings.PlayerGroup
            mbUseSecureGroup = True
            mSecureGroup = My.Settings.PlayerGroup
        Else
            mbUseSecureGroup = False
            mSecureGroup = ""
        End If
        player.IPAddress = txtIPAddress.Text
        XAPPManagerComm.SendCommandAsync(txtIPAddress.Text, MP80Command.Format(player, "GET_SERIAL_NUMBER"), AddressOf CommandComplete, Nothing)
        txtMessage.Text = "Getting Player Info ..."
        ' This runs after the send, but any reply is marshalled through BeginInvoke and so is
        ' handled only after this handler finishes.
        EnableItems(False)
    End Sub

End Class
