''' <summary>
''' What the idle loop last saw on each player, by MAC address.
''' </summary>
Public Class PlayerStatusObj

    Public Class StatusItem
        Public template As String = "?"
        Public video As String = "?"
        Public schedule As String = "<none>"
        Public schedule_pl As String = "<none>"
        Public schedule_layout As String = "<none>"
    End Class

    Private Shared mInstance As New PlayerStatusObj
    Private mItems As New Dictionary(Of String, StatusItem)

    Public Shared Function Instance() As PlayerStatusObj
        Return mInstance
    End Function

    Public Sub AddPlayer(ByVal macAddr As String)
        If Not mItems.ContainsKey(macAddr) Then mItems(macAddr) = New StatusItem()
    End Sub

    ''' <summary>
    ''' A player never seen gets an item with the default values.
    ''' </summary>
    Public Function GetStatusItem(ByVal macAddr As String) As StatusItem
        AddPlayer(macAddr)
        Return mItems(macAddr)
    End Function

    Public Sub SetCurrent(ByVal macAddr As String, ByVal item As StatusItem)
        mItems(macAddr) = item
    End Sub

End Class
