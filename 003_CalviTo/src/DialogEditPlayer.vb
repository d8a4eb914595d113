' A dialog for editing a player's name and description. It reads the current values from the
' device, writes edits back through the shared TNETLoader, and reports the results asynchronously.
' EditPlayer fills the shared dlg instance and shows it modally. Its Load handler disables the
' inputs and sends a get_item request, and OK sends a set_item request. Both requests register
' LoaderEventHandler on the loader, and that handler updates PlayerDataObj, the main tree node and
' the controls.
Imports CCMServerLib
Imports System.Net
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.Data.SqlTypes


Public Class DialogEditPlayer

    ''' <summary>
    ''' The two error states keep OK disabled and Cancel enabled, so no further write can be sent
    ''' from this dialog.
    ''' </summary>
    Private Enum EnableState
        ReadingItems = 0
        Normal = 1
        ReadError = 2
        SetError = 3
    End Enum

    ''' <summary>
    ''' Matches LoaderEventHandler's signature so that the handler can re-invoke itself on the UI
    ''' thread.
    ''' </summary>
    Private Delegate Sub LoaderEventHandlerDelegate(ByVal eo As TNETLoader.TLEventObj)

    Public player As PlayerObj = Nothing
    ''' <summary>
    ''' This shared instance is the form that EditPlayer populates and shows, and whose controls
    ''' EnableItems toggles.
    ''' </summary>
    Private Shared dlg As New DialogEditPlayer()

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
            ' Locking the controls first prevents a second request or a cancel while set_item is
            ' pending. The trimmed name is what gets sent and later stored.
            EnableItems(EnableState.ReadingItems)
            txtPlayerName.Text = txtPlayerName.Text.Trim()
            SetNameAndDescription()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
            DialogResult = System.Windows.Forms.DialogResult.Cancel
            Close()
    End Sub

    ''' <summary>
    ''' Enables or disables the controls of the shared dlg instance, and writes the status text to
    ''' this instance's lblMessage.
    ''' </summary>
    Private Sub EnableItems(ByVal state As EnableState)

        Select Case state

            Case EnableState.ReadingItems
                dlg.txtPlayerName.Enabled = False
                dlg.tbDescription.Enabled = False

                dlg.OK_Button.Enabled = False
                dlg.Cancel_Button.Enabled = False

                dlg.lblIPAddress.Enabled = False
                dlg.lblMACAddress.Enabled = False

                lblMessage.Text = "Reading from player ...."


            Case EnableState.Normal
                dlg.txtPlayerName.Enabled = True
                dlg.tbDescription.Enabled = True

                dlg.OK_Button.Enabled = True
                dlg.Cancel_Button.Enabled = True

                dlg.lblIPAddress.Enabled = True
                dlg.lblMACAddress.Enabled = True

                lblMessage.Text = ""

            Case EnableState.ReadError
                dlg.txtPlayerName.Enabled = True
                dlg.tbDescription.Enabled = True

                dlg.OK_Button.Enabled = False
                dlg.Cancel_Button.Enabled = True

                dlg.lblIPAddress.Enabled = True
                dlg.lblMACAddress.Enabled = True

                lblMessage.Text = ""
                lblMessage.Text = "Error reading label and description from player!"

            Case EnableState.SetError
                dlg.txtPlayerName.Enabled = True
                dlg.tbDescription.Enabled = True

                dlg.OK_Button.Enabled = False
                dlg.Cancel_Button.Enabled = True

                dlg.lblIPAddress.Enabled = True
                dlg.lblMACAddress.Enabled = True

                lblMessage.Text = ""
                lblMessage.Text = "Unable to set label and description!"

        End Select

    End Sub

    ''' <summary>
    ''' The values copied here are shown until the Load-time read completes, and a successful read
    ''' then overwrites the name and description.
    ''' </summary>
    Public Sub EditPlayer(ByVal po As PlayerObj)
            dlg.player = po
            dlg.txtPlayerName.Text = po.PlayerName
            dlg.lblIPAddress.Text = po.IPAddress
            dlg.lblMACAddress.Text = po.MACAddress
            dlg.lblPlayerType.Text = po.PlayerType
            dlg.tbDescription.Text = po.Description

            dlg.ShowDialog()
    End Sub

    ''' <summary>
    ''' The loader may call this from another thread, so InvokeRequired reroutes the call
    ''' synchronously onto the UI thread. Only ETOperationComplete events are acted on. CommandName
    ''' is matched against the enum member's ToString text, such as "set_item".
    ''' </summary>
    Public Sub LoaderEventHandler(ByVal eo As TNETLoader.TLEventObj)
        If InvokeRequired Then
            Invoke(New LoaderEventHandlerDelegate(AddressOf LoaderEventHandler), New Object() {eo})
        Else
            Dim eventType As TNETLoader.TLEventType = eo.EventType

            If (eventType = TNETLoader.TLEventType.ETOperationComplete) Then
                Dim status As TNETLoader.CompleteStatus = eo.EventTypeData
                Select Case status.CommandName

                    Case TNETLoader.Commands.set_item.ToString
                        ' Zero errors means both SET commands were accepted. The typed values are
                        ' then stored in PlayerDataObj, keyed by MAC address, and that player's
                        ' tree node is refreshed.
                        If status.errorCount = 0 Then
                                DialogResult = System.Windows.Forms.DialogResult.OK
                                Dim pdo = PlayerDataObj.Instance
                            pdo.UpdatePlayer(player.MACAddress, txtPlayerName.Text, player.IPAddress, tbDescription.Text)
                            Main.UpdateTreeViewNode(pdo.GetPlayerObj(player.MACAddress))
                            Close()
                        Else
                            CodeProject.Dialog.MsgBox.Show(String.Format("Unable to set label and description"))
                            EnableItems(EnableState.SetError)
                        End If

                    Case TNETLoader.Commands.get_item.ToString
                        If (status.errorCount = 0) Then
                                ' Tag holds the replies in the order they were requested in
                                ' GetNameAndDescription, so index 0 is the name and index 1 is the
                                ' description.
                                Dim values As List(Of String) = status.Tag
                                Dim name As String = values(0)
                                Dim description As String = values(1)

                                Dim pdo As PlayerDataObj = PlayerDataObj.Instance()
                                ' The cache and tree are updated only when the device differs from
                                ' the cached player. For example, a cached name "Lobby" with a
                                ' device name "Lobby 2" triggers the update.
                                If player.PlayerName <> name OrElse player.Description <> description Then
                                    pdo.UpdatePlayer(player.MACAddress, name, player.IPAddress, description)
                                    Main.UpdateTreeViewNode(pdo.GetPlayerObj(player.MACAddress))
                                End If
                                txtPlayerName.Text = name
                                tbDescription.Text = description
                                EnableItems(EnableState.Normal)

                            Else
                                CodeProject.Dialog.MsgBox.Show(String.Format("Failed to get label and description"))
                                EnableItems(EnableState.ReadError)
                            End If

                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' The handler is registered before PerformAction so the completion reaches this dialog. The
    ''' name command is queued before the description command.
    ''' </summary>
    Private Sub SetNameAndDescription()
            Dim loader As TNETLoader = Main.TNETLoader

            loader.SetTLEventHandler(AddressOf LoaderEventHandler)
            Dim arg As New TNETLoader.args_set_item()
            arg.player = player
            arg.commands.Add(New TNETLoader.SetItemCommand("SET_NAME", txtPlayerName.Text))
            arg.commands.Add(New TNETLoader.SetItemCommand("SET_DESCRIPTION", tbDescription.Text))
            loader.PerformAction(TNETLoader.Commands.set_item, arg)
    End Sub

    ''' <summary>
    ''' This request order fixes the reply indices read in LoaderEventHandler's get_item branch.
    ''' </summary>
    Private Sub GetNameAndDescription()
            Dim loader As TNETLoader = Main.TNETLoader

            loader.SetTLEventHandler(AddressOf LoaderEventHandler)
            Dim arg As New TNETLoader.args_get_item()
            arg.player = player
            arg.commands.Add("GET_NAME")
            arg.commands.Add("GET_DESCRIPTION")
            loader.PerformAction(TNETLoader.Commands.get_item, arg)
    End Sub

    ''' <summary>
    ''' Inputs stay disabled until the get_item completion calls EnableItems with Normal or
    ''' ReadError.
    ''' </summary>
    Private Sub DialogEditPlayer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EnableItems(EnableState.ReadingItems)

        Dim pso = PlayerStatusObj.Instance()

        GetNameAndDescription()

    End Sub
End Class
