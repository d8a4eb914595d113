' Provides a modal dialog for picking a player from the shared player list and a time zone from an
' embedded XML list, then setting or reading that player's time zone and reading its clock.
' Setting a time zone is asynchronous: the click handler disables the controls and hands the
' request to the shared TNETLoader, and ExtStatusTLEvent turns the controls back on when the
' operation-complete event arrives. Reading the time or the time zone sends a command and waits
' for the reply before showing it. EnableActions and FormClosing share mAllowClose, so the form
' refuses to close while a command is running. Initialize must call PopulateTimeZones before
' ApplyTimezoneList, because the combo box is filled from the lists that PopulateTimeZones builds.
Imports System.Reflection
Imports System.IO
Imports CalviTo.TNETLoader
Imports System.Xml
Imports System.Threading

Public Class DialogSetTimeZone
    ''' <summary>
    ''' IP of the player to preselect, set by RunDialog before the form loads; an empty value keeps
    ''' the default first-item selection.
    ''' </summary>
    Private m_SelectedPlayerIP As String = ""
    Private m_players As List(Of PlayerObj)
    ''' <summary>
    ''' FormClosing cancels any close while this is false; Initialize sets it to true and
    ''' EnableActions toggles it.
    ''' </summary>
    Private mAllowClose As Boolean = False

    Private Class PlayerItem
        Private m_po As PlayerObj

        Private mCurrentTime As String
        Public Sub New(ByVal po As PlayerObj)
            m_po = po
            ' Now is implicitly converted to text when it is stored; nothing in this file reads
            ' the value afterwards.
            mCurrentTime = DateAndTime.Now()
        End Sub

        Public Property PlayerObject() As PlayerObj
            Get
                Return m_po
            End Get
            Set(ByVal value As PlayerObj)
                m_po = value
            End Set
        End Property

        Public Property CurrentTime() As String
            Get
                Return mCurrentTime
            End Get
            Set(ByVal value As String)
                mCurrentTime = value
            End Set
        End Property

        ''' <summary>
        ''' Because cbPlayer is sorted, players appear in the order of this text, so they sort by
        ''' name, and unnamed players sort together under "&lt;no label&gt;".
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim label As String = "<no label>"
            If m_po.PlayerName.Length > 0 Then label = m_po.PlayerName
            Return String.Format("{0}, {1}, {2}", label, m_po.IPAddress, m_po.MACAddress)
        End Function
    End Class

    Private Class TimeZoneItem
        Public Property ID As String = ""
        Public Property DisplayName As String = ""

        Public Sub New(ByVal ID As String, ByVal DisplayName As String)
            Me.ID = ID
            Me.DisplayName = DisplayName
        End Sub

        Public Overrides Function ToString() As String
            ' The display name is left-aligned and padded to 28 characters so the IDs line up in
            ' the list; longer names are not cut.
            Return String.Format("{0,-28} - {1}", Me.DisplayName, Me.ID)
        End Function
    End Class


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs from Load and selects the first player; if m_SelectedPlayerIP matches an item's IP,
    ''' that item replaces the first one as the selection, otherwise the first stays selected.
    ''' </summary>
    Private Sub Initialize()
        Me.cbPlayer.Items.Clear()
        Me.cbPlayer.Sorted = True
        mAllowClose = True
        Dim players As List(Of PlayerObj) = PlayerDataObj.Instance.GetPlayerObjList()
        For Each po As PlayerObj In players
            cbPlayer.Items.Add(New PlayerItem(po))
        Next

        If (cbPlayer.Text = Nothing) And (cbPlayer.Items.Count > 0) Then
            cbPlayer.SelectedIndex = 0
        End If

        If Me.m_SelectedPlayerIP.Length <> 0 Then
            For Each pi As PlayerItem In cbPlayer.Items
                If pi.PlayerObject.IPAddress = m_SelectedPlayerIP Then
                    cbPlayer.SelectedItem = pi
                    Exit For
                End If
            Next
        End If

        ' Prepare the TimeZone items
        PopulateTimeZones()
        ' This must follow PopulateTimeZones, which fills the lists that this call copies into the
        ' combo box.
        ApplyTimezoneList()

        Me.btnExit.Enabled = True

        Me.tbMessages.Clear()
    End Sub

    ''' <summary>
    ''' No return type is declared, so the DialogResult from ShowDialog is returned as Object.
    ''' </summary>
    Public Shared Function RunDialog(ByVal initialPlayerIP As String)
        Dim d As New DialogSetTimeZone
        d.m_SelectedPlayerIP = initialPlayerIP
        Return d.ShowDialog()
    End Function

    Private Sub DialogSetTimeZone_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Initialize()
    End Sub


    ''' <summary>
    ''' Every player action calls this with False before it starts and with True on each exit path,
    ''' including errors, so the controls, close permission and wait cursor always change together.
    ''' </summary>
    Private Sub EnableActions(ByVal enable As Boolean)
        Me.btnSetTimeZone.Enabled = enable
        Me.btnGetTimeZone.Enabled = enable
        Me.cbPlayer.Enabled = enable
        Me.btnGetTime.Enabled = enable
        Me.mAllowClose = enable
        Me.btnExit.Enabled = enable
        Me.cboxTimeZones.Enabled = enable
        Me.rbUSCanada.Enabled = enable
        Me.rbAll.Enabled = enable
        If Not enable Then
            Me.Cursor = Cursors.WaitCursor
        Else
            Me.Cursor = Cursors.Default
        End If

        If enable Then
            ' Forces set index to stay current with new list
            Dim idx As Integer = Me.cbPlayer.SelectedIndex
            Me.cbPlayer.SelectedIndex = -1
            Me.cbPlayer.SelectedIndex = idx

            ' The same reset trick is applied to the time zone selection.
            idx = Me.cboxTimeZones.SelectedIndex
            Me.cboxTimeZones.SelectedIndex = -1
            Me.cboxTimeZones.SelectedIndex = idx
        End If
    End Sub

    Public Sub AddMessage(ByVal msg As String)
        If Me.tbMessages.Lines.Length > 100 Then
            Dim lines As New List(Of String)
            For i As Integer = 0 To Me.tbMessages.Lines.Length - 1 - 10
                lines.Add(Me.tbMessages.Lines(i + 10))
            Next
            Me.tbMessages.ResetText()
            Me.tbMessages.Lines = lines.ToArray() ' set lines dropping the oldest 10 lines
            Me.tbMessages.AppendText(msg & ControlChars.NewLine)
        Else
            Me.tbMessages.AppendText(msg & ControlChars.NewLine)
        End If
    End Sub

    ' Time Zone
    Private Sub btnSetTimeZone_Click(sender As Object, e As System.EventArgs) Handles btnSetTimeZone.Click
        ' Controls are disabled before validation, so each early return re-enables them; on
        ' success they stay disabled until ExtStatusTLEvent receives ETOperationComplete.
        EnableActions(False)
        Dim tl As TNETLoader = Main.TNETLoader

        ' Routes the shared loader's status events for this action to this form's log.
        tl.SetTLEventHandler(AddressOf ExtStatusTLEvent)
        Dim args As New TNETLoader.args_set_time_zone
        Dim pi As PlayerItem = cbPlayer.SelectedItem
        If IsNothing(pi) Then
            AddMessage("ERROR: no player selected")
            EnableActions(True)
            Return
        End If
        Dim players As New List(Of PlayerObj)
        players.Add(pi.PlayerObject) ' Add the target player
        args.players = players

        Dim tzitem As TimeZoneItem = Me.cboxTimeZones.SelectedItem
        If IsNothing(tzitem) Then
            AddMessage("INTERNAL ERROR: invalid time zone")
            EnableActions(True)
            Return
        End If
        args.timezoneID = tzitem.ID

        ' This call does not wait for the result; the outcome is reported only through
        ' ExtStatusTLEvent.
        tl.PerformAction(TNETLoader.Commands.set_time_zone, args)
    End Sub

    Private Delegate Sub ExtStatusTLEventDelegate(ByVal eo As TLEventObj) ' This matches the input args of ExtStatusTLEvent

    ''' <summary>
    ''' Events may arrive on worker threads, and Invoke re-enters this method on the UI thread and
    ''' waits until it finishes. Only ETOperationComplete re-enables the controls; the get_time
    ''' event also fills tbPlayerTime, and resolution events are ignored.
    ''' </summary>
    Private Sub ExtStatusTLEvent(ByVal eo As TNETLoader.TLEventObj)
        If Me.InvokeRequired Then
            ' NOTE: Since ExtStatusTLEvent can be initiated by multiple threads, this method MUST BE thread-safe
            Me.Invoke(New ExtStatusTLEventDelegate(AddressOf ExtStatusTLEvent), eo)
        Else
            If eo.EventType = TNETLoader.TLEventType.ETOperationComplete Then
                AddMessage(eo.Message)
                EnableActions(True)
            ElseIf eo.EventType = TLEventType.ET_get_time Then
                With DirectCast(eo.EventTypeData, TNETLoader.ed_get_time)
                    tbPlayerTime.Text = .playerTime.ToString
                End With
                AddMessage(eo.Message)
            ElseIf eo.EventType = TLEventType.ETResolutionSet Then
                ' do nothing
            Else
                AddMessage(eo.Message)
            End If
        End If
    End Sub

    Private Sub DialogSetTimeZone_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not mAllowClose Then
            e.Cancel = True
        End If
    End Sub

    Private Sub btnExit_Click(sender As Object, e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Expects cbPlayer to have a selection. SendCommand runs on the UI thread, so the form shows
    ''' the wait cursor and does not respond until the reply arrives.
    ''' </summary>
    Private Sub btnGetTime_Click(sender As Object, e As System.EventArgs) Handles btnGetTime.Click
        Dim populatedResponse As String = ""
        Dim rawResponse As String = ""
        Dim playerObj As PlayerObj = DirectCast(cbPlayer.SelectedItem, PlayerItem).PlayerObject

        EnableActions(False)
        If Not XAPPManagerComm.SendCommand(playerObj.IPAddress, MP80Command.Format(playerObj, "GET_TIME"), populatedResponse, rawResponse, MP700DEF.XMPORT) Then
            Me.tbPlayerTime.Text = "ERROR: communication error"
            EnableActions(True)
            Return
        End If

        ' Make sure the response is valid (version check)
        If String.Compare(populatedResponse, "INVALID", True) = 0 Then
            Me.tbPlayerTime.Text = "ERROR: invalid command (QSPlayer v197 or higher is required on player)"
            EnableActions(True)
            Return
        End If

        Me.tbPlayerTime.Text = populatedResponse
        EnableActions(True)
    End Sub

    Private Sub btnGetTimeZone_Click(sender As Object, e As System.EventArgs) Handles btnGetTimeZone.Click
        Dim populatedResponse As String = ""
        Dim rawResponse As String = ""

        Dim playerObj As PlayerObj = DirectCast(cbPlayer.SelectedItem, PlayerItem).PlayerObject
        EnableActions(False)
        If Not XAPPManagerComm.SendCommand(playerObj.IPAddress, MP80Command.Format(playerObj, String.Format("GET_TIMEZONE_ID")), populatedResponse, rawResponse, MP700DEF.XMPORT) Then
            Me.tbTimeZone.Text = "ERROR: communication error"
            EnableActions(True)
            Return
        End If

        ' Make sure the response is valid (version check)
        If String.Compare(populatedResponse, "INVALID", True) = 0 Then
            Me.tbTimeZone.Text = "ERROR: invalid command (QSPlayer v197 or higher is required on player)"
            EnableActions(True)
            Return
        End If

        ' Stays "?" if the returned ID does not occur in the full list.
        Dim displayname As String = "?"

        ' find display name for this ID
        For Each item As TimeZoneItem In listAllTimeZones
            If String.Compare(item.ID, populatedResponse) = 0 Then
                displayname = item.ToString()
                Exit For
            End If
        Next

        Me.tbTimeZone.Text = displayname
        EnableActions(True)
    End Sub

    '
    '   Retrieves requested files from assembly
    '
    Private Function GetEmbeddedFile(ByVal FileName As String, Optional ByRef ErrInfo As String = "") As String
        Dim assembly__1 = System.Reflection.Assembly.GetExecutingAssembly
        For Each resname As String In assembly__1.GetManifestResourceNames()
            If resname.IndexOf(FileName) > -1 Then
                Try
                    Dim sr As StreamReader = New StreamReader(assembly__1.GetManifestResourceStream(resname))
                    Dim result As String = sr.ReadToEnd
                    sr.Close()
                    Return result
                Catch ex As Exception
                    ErrInfo = ex.Message
                    Return ""
                End Try
            End If
        Next
        Return ""
    End Function


    Dim listUsCanadaTimeZones As New List(Of TimeZoneItem)
    Dim listAllTimeZones As New List(Of TimeZoneItem)

    Private Sub PopulateTimeZones()
        ' These IDs select the short list and must match the id attributes of the XML exactly,
        ' including case.
        Dim UsCanadaTimeZones() As String = _
            New String() { _
                "America/Halifax", "America/New_York", "America/Chicago", _
                "America/Denver", "America/Phoenix", "Pacific/Honolulu", _
                "America/Anchorage", "America/Los_Angeles" }

        ' Feed this function our embedded file (which we cannot remove from memory later)
        Dim strTimeZoneList As String = GetEmbeddedFile("timezones.xml")

        '
        '   Load the XML text into a document
        '
        Try

            Dim xmlTimeZoneList As New XmlDocument()
            ' With no resolver, loading fetches no external resources referenced by the XML.
            xmlTimeZoneList.XmlResolver = Nothing
            xmlTimeZoneList.LoadXml(strTimeZoneList)
            Dim root As XmlElement = xmlTimeZoneList.DocumentElement

            Dim xpath As String = "timezone"
            ' Selects the root's direct child elements named timezone; each must have an id
            ' attribute, and its inner text is the display name.
            Dim nodeList As XmlNodeList = root.SelectNodes(xpath)
            If nodeList Is Nothing Then
                AddMessage("INTERNAL ERROR: Invalid time zone list!")
                Exit Sub
            End If

            For Each node As XmlNode In nodeList
                ' Any exception here or during parsing is caught below, logged, and ends the
                ' loading; items already added stay in the lists.
                Dim id As String = node.Attributes("id").Value
                If Not IsNothing(id) Then
                    ' The lists are appended to and never cleared, so loading relies on running
                    ' once per form, from Initialize.
                    Me.listAllTimeZones.Add(New TimeZoneItem(id, node.InnerText))
                    For Each item In UsCanadaTimeZones
                        If String.Compare(item, id) = 0 Then
                            Me.listUsCanadaTimeZones.Add(New TimeZoneItem(id, node.InnerText))
                            Exit For
                        End If
                    Next
                End If
            Next

        Catch ex As Exception
            AddMessage("INTERNAL ERROR: Invalid time zone list!")
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the combo box from the list chosen by rbAll and selects its first entry; an empty
    ''' list leaves nothing selected, which btnSetTimeZone reports as an invalid time zone.
    ''' </summary>
    Private Sub ApplyTimezoneList()
        Me.cboxTimeZones.Items.Clear()

        If Me.rbAll.Checked Then
            Me.cboxTimeZones.Items.AddRange(Me.listAllTimeZones.ToArray())
        Else
            Me.cboxTimeZones.Items.AddRange(Me.listUsCanadaTimeZones.ToArray())
        End If

        If Me.cboxTimeZones.Items.Count > 0 Then
            Me.cboxTimeZones.SelectedIndex = 0
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds the list whenever rbUSCanada's checked state changes; which list is used is decided
    ''' by rbAll.Checked.
    ''' </summary>
    Private Sub rbUSCanada_CheckedChanged_1(sender As Object, e As System.EventArgs) Handles rbUSCanada.CheckedChanged
        ApplyTimezoneList()
    End Sub
End Class
