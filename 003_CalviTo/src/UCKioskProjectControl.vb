''' <summary>
''' A user control that lists kiosk projects in a combo box and acts on the chosen one. The list is
''' rebuilt from the data manager's kiosk project table each time Main raises its table-changed
''' event, sorted by display text, and the earlier selection is kept when the same text is still
''' present. Publishing passes the selected item's display text, loading sends its value to the
''' active player, and the picker dialog selects the item whose value matches what it returns. The
''' constructor needs the player main control, because loading reads its active MAC address.
''' </summary>
Public Class UCKioskProjectControl
    Private mPlayerMain As UCPlayerMain

    Public Sub New(ByVal playerMain As UCPlayerMain)

        InitializeComponent()

        mPlayerMain = playerMain

        ' Subscribing to Main's events lets the list follow table changes and the controls follow
        ' player selection.
        AddHandler Main.KioskProjectInfoTableChanged, AddressOf KioskProjectInfoTableChanged
        AddHandler Main.SelectedPlayerChanged, AddressOf UpdatePlayer

    End Sub

    ''' <summary>
    ''' ToString returns Text, so the combo box shows the friendly name while Value (column 0)
    ''' identifies the project.
    ''' </summary>
    Private Class cbKiosKProjectItem
        Public Text As String = ""
        Public Value As String = ""
        Public previewImg As Bitmap
        Public Overrides Function ToString() As String
            Return Me.Text
        End Function
        Public Sub New(ByVal cbText As String, ByVal cbValue As String, ByVal pimg As Bitmap)
            Me.Text = cbText
            Me.Value = cbValue
            Me.previewImg = pimg
        End Sub
    End Class

    ''' <summary>
    ''' Joins columns 0 and 1, with "?" passed to GetData as the default; name "Lobby" and
    ''' description "Welcome" give "Lobby - Welcome", and an empty description gives just "Lobby".
    ''' </summary>
    Private Function MakeFriendlyKioskProjectName(ByVal dtp As DTKioskProjectInfo, ByVal templateRow As DataRow) As String
        Dim res As String = dtp.GetData(templateRow, 0, "?")
        Dim Description As String = dtp.GetData(templateRow, 1, "?")
        If Description.Length > 0 Then
            res = res & " - " & Description
        End If
        Return res
    End Function

    Public Sub KioskProjectInfoTableChanged()
        ' The text is captured before Clear, because clearing the items drops the current
        ' selection.
        Dim origSelectionText As String = Me.cbKioskProjects.Text

        Me.cbKioskProjects.Items.Clear()

        'Sort projects by name
        Dim itemList As New List(Of cbKiosKProjectItem)

        Dim item As cbKiosKProjectItem = Nothing
        For Each dsrow As DataRow In Main.DataManager.DataTableKioskProjectInfo.Table.Rows
            Dim cellSetting As String = Main.DataManager.DataTableKioskProjectInfo.GetData(dsrow, 0, "?")
            ' Column 3, defaulting to empty, is the key used to look up the preview bitmap.
            Dim itemSetting As String = Main.DataManager.DataTableKioskProjectInfo.GetData(dsrow, 3, "")
            Dim FriendlyName As String = MakeFriendlyKioskProjectName(Main.DataManager.DataTableKioskProjectInfo, dsrow)
            Dim previewImg As Bitmap = PreviewManager.Instance.GetPreview(itemSetting)
            item = New cbKiosKProjectItem(FriendlyName, cellSetting, previewImg)
            itemList.Add(item)
        Next
        Dim comparer As New KioskProjectItemComparer
        ' String.Compare with two arguments is culture-sensitive and case-sensitive, so the order
        ' follows the current culture.
        itemList.Sort(comparer)

        Me.cbKioskProjects.Items.AddRange(itemList.ToArray)
        ' Index 0 is a fallback, and the loop below replaces it when an item's text equals the old
        ' text; with duplicate texts the first match wins.
        If Me.cbKioskProjects.Items.Count > 0 Then
            Me.cbKioskProjects.SelectedIndex = 0
        End If
        For Each setItem As cbKiosKProjectItem In Me.cbKioskProjects.Items
            If setItem.Text = origSelectionText Then
                Me.cbKioskProjects.SelectedItem = setItem
                Exit For
            End If
        Next
    End Sub

    Private Class KioskProjectItemComparer
        Implements IComparer(Of cbKiosKProjectItem)
        Public Function Compare(ByVal li1 As cbKiosKProjectItem, ByVal li2 As cbKiosKProjectItem) As Integer Implements IComparer(Of cbKiosKProjectItem).Compare
            Return String.Compare(li1.Text, li2.Text)
        End Function
    End Class


    Private Sub btnPublishKioskProject_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPublishKioskProject.Click
        Dim selectedItem As cbKiosKProjectItem = CType(Me.cbKioskProjects.SelectedItem, cbKiosKProjectItem)
        Dim projectName As String = ""
        If Not IsNothing(selectedItem) Then
            projectName = selectedItem.Text
        End If
        ' The dialog receives the display text rather than Value, or an empty string when nothing
        ' is selected.
        DialogProjectPublish.RunDialog(projectName)
    End Sub

    Private Sub btnLoadPlayKioskProject_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLoadPlayKioskProject.Click
        Dim selectedItem As cbKiosKProjectItem = CType(Me.cbKioskProjects.SelectedItem, cbKiosKProjectItem)
        If selectedItem Is Nothing Then
            Exit Sub
        End If
        Dim players As New List(Of PlayerObj)
        Dim mac_addr As String = mPlayerMain.ActiveMACAddress
        ' Only the single player behind the active MAC address is targeted.
        players.Add(PlayerDataObj.Instance.GetPlayerObj(mac_addr))
        Dim pplayer As New PlayerTNET300
        ' CInt throws if the port setting is not numeric.
        pplayer.Initialize("", CInt(My.Settings.httpServerPort))
        Dim kioskProjectName As String = selectedItem.Value

        pplayer.LoadKioskProject(players, kioskProjectName)
    End Sub

    Private Sub UpdatePlayer(ByVal enabled As Boolean, ByVal macAddr As String, ByVal ip As String, ByVal player_name As String, ByVal multiEnabled As Boolean)
        ' With multiEnabled set, the controls stay enabled whatever the enabled flag says.
        If multiEnabled Then
            Me.btnLoadPlayKioskProject.Enabled = True
            Me.btnPickProject.Enabled = True
            Me.cbKioskProjects.Enabled = True
            Me.Label1.Enabled = True
        Else
            Me.btnLoadPlayKioskProject.Enabled = enabled
            Me.btnPickProject.Enabled = enabled
            Me.cbKioskProjects.Enabled = enabled
            Me.Label1.Enabled = enabled
        End If
    End Sub

    Private Sub btnPickProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPickProject.Click
        Dim projectPath As String = ""
        If Me.cbKioskProjects.SelectedItem IsNot Nothing Then
            ' The current item's value is handed to the picker, presumably as its starting point.
            projectPath = CType(Me.cbKioskProjects.SelectedItem, cbKiosKProjectItem).Value
        End If
        Dim selectedProject As String = ""
        Dim res As DialogResult = DialogPickLayout.ShowKioskProjectPicker(projectPath, selectedProject)

        If Not (res = DialogResult.OK) Then
            Exit Sub
        End If

        'Find the project in the projects combo box and select it
        Dim idx As Integer = 0
        ' Matching is by Value, not Text; if nothing matches, the selection is left as it was.
        For idx = 0 To cbKioskProjects.Items.Count - 1
            Dim line As cbKiosKProjectItem = CType(Me.cbKioskProjects.Items.Item(idx), cbKiosKProjectItem)
            If line.Value = selectedProject Then
                cbKioskProjects.SelectedIndex = idx
                Exit For
            End If
        Next
    End Sub
End Class
