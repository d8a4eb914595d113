' Finds players on the local IPv4 networks by broadcasting a UDP query and collecting the replies.
' PerformScan lists each IPv4 interface address with its mask and works out one broadcast address
' per distinct subnet. It then queues a thread-pool worker for each of those addresses. Each
' worker binds the shared receive port, sends the query, and adds each parsed reply to the
' instance's concurrent playerList until a receive times out, then signals its event. PerformScan
' empties that queue at the start and waits on all events before returning a snapshot of it.
Imports System.Net.NetworkInformation
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Public Class Scanner
    ''' <summary>
    ''' Queries go to this port on each broadcast address, and replies are read on
    ''' SEARCH_PORT_RECEIVE.
    ''' </summary>
    Public Const SEARCH_PORT_SEND As Integer = 12885
    Public Const SEARCH_PORT_RECEIVE As Integer = 12886
    ''' <summary>
    ''' Several workers add to this queue at the same time, which is why it is a concurrent type;
    ''' PerformScan reads it only after every worker has signalled.
    ''' </summary>
    Private playerList As New Concurrent.ConcurrentQueue(Of ScannedPlayer)

    Public Class ScannedPlayer

        Public Ip As String = ""
        Public MAC As String = ""
        Public PlayerLabel As String = ""
        Public secureGroupCode As String = ""

        Public Sub New(ipstring As String, MACstring As String, playerLabel As String, secureGroupCode As String)
            Me.Ip = ipstring
            Me.MAC = MACstring
            Me.PlayerLabel = playerLabel
            Me.secureGroupCode = secureGroupCode
        End Sub

    End Class

    Public Class IPandMask
        Public IP As IPAddress
        Public Mask As IPAddress
        Sub New()

        End Sub

    End Class
    ''' <summary>
    ''' Holds one worker's arguments. resetEvent is set on every exit path of run_single_ip_scan, so
    ''' the WaitAll in PerformScan returns.
    ''' </summary>
    Private Class IPScanArgs
        Public broadcast As IPAddress
        Public resetEvent As New Threading.ManualResetEvent(False)
        Public timeout As Integer = 1000
        Public secureCode As String = ""
        Public Sub New(broadcastIP As IPAddress, timeout As Integer, secureCode As String)
            broadcast = broadcastIP
            Me.timeout = timeout
            Me.secureCode = secureCode
        End Sub

    End Class
    ''' <summary>
    ''' Walks every adapter's unicast addresses and keeps only the IPv4 ones that report a mask,
    ''' since CalculateBroadcastIP needs both. With no adapters it returns an empty list.
    ''' </summary>
    Public Shared Function GetIPV4_IPsAndMasks() As List(Of IPandMask)
        Dim nics() As NetworkInterface = NetworkInterface.GetAllNetworkInterfaces()
        Dim ipV4List As New List(Of IPandMask)
        If nics Is Nothing OrElse nics.Length < 1 Then
            Return ipV4List
        End If
        For Each adapter As NetworkInterface In nics
            Dim collection As UnicastIPAddressInformationCollection = adapter.GetIPProperties().UnicastAddresses
            If Not collection Is Nothing Then
                For Each i As UnicastIPAddressInformation In collection
                    If i.Address.AddressFamily = AddressFamily.InterNetwork Then
                        Dim ipm As New IPandMask
                        ipm.IP = i.Address
                        If ipm.IP.AddressFamily = Net.Sockets.AddressFamily.InterNetwork AndAlso Not IsNothing(i.IPv4Mask) Then


                            ipm.Mask = i.IPv4Mask
                            ipV4List.Add(ipm)
                        End If
                    End If
                Next
            End If
        Next
        Return ipV4List
    End Function


    Public Function PerformScan(timeout As Integer, secureCode As String) As ScannedPlayer()
        Dim ipm As List(Of IPandMask) = GetIPV4_IPsAndMasks()
        Dim BroadcastList As New List(Of String)

        Dim rand As New Random
        rand.Next()
        Dim es As New List(Of Threading.ManualResetEvent)
        Dim ScanLength As Integer = 5000
        ' A timeout outside 500 to 10000 ms falls back to 5000 ms, so both 200 and 20000 become
        ' 5000.
        If timeout >= 500 AndAlso timeout <= 10000 Then
            ScanLength = timeout
        End If
        Dim playerdummy As ScannedPlayer = Nothing
        ' Clears the results of any earlier scan on this instance.
        Do While playerList.TryDequeue(playerdummy)

        Loop


        If ipm.Count = 0 Then
            Return playerList.ToArray

        End If

        Dim broadcastList2 As New List(Of IPAddress)

        For Each ip As IPandMask In ipm
            If ip.IP.ToString <> "127.0.0.1" Then
                Dim broadcast As IPAddress = CalculateBroadcastIP(ip)
                If Not BroadcastList.Contains(broadcast.ToString) Then
                    BroadcastList.Add(broadcast.ToString)
                    Dim scna As New IPScanArgs(broadcast, ScanLength, secureCode)
                    es.Add(scna.resetEvent)
                    Threading.ThreadPool.QueueUserWorkItem(AddressOf run_single_ip_scan, scna)
                End If
            End If
        Next

        If es.Count > 0 Then
            ' Blocks until each worker has finished.
            Threading.WaitHandle.WaitAll(es.ToArray)
        End If
        Return playerList.ToArray

    End Function

    Private Sub run_single_ip_scan(obj As Object)
        Dim d As IPScanArgs = DirectCast(obj, IPScanArgs)

        Dim b As IPAddress = d.broadcast
        Dim c As UdpClient = Nothing
        Dim receiver As UdpClient = Nothing
        Dim listenEndpoint As New IPEndPoint(IPAddress.Any, SEARCH_PORT_RECEIVE)
        Try


            receiver = New UdpClient
            ' The timeout applies to each Receive call separately. A worker therefore keeps
            ' listening while replies arrive and stops after timeout ms with no reply.
            receiver.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, d.timeout)
            ' ReuseAddress lets the workers for different subnets bind the same receive port at
            ' the same time.
            receiver.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)

            receiver.Client.Bind(listenEndpoint)
        Catch ex As Exception
            d.resetEvent.Set()
            If Not IsNothing(receiver) Then
                receiver.Close()
            End If
            Exit Sub
        End Try

        ' The secure code goes in brackets ahead of the fixed query text, so an empty code gives
        ' the prefix "[]".
        Dim sendstring As String = $"[{d.secureCode}]1.3.6.1.4.1.38010.3.1.8.0"
        Dim sendBytes As Byte() = Encoding.ASCII.GetBytes(sendstring)
        Try
            Dim ipe As New IPEndPoint(b, SEARCH_PORT_SEND)

            ' The query goes out from the receiver itself, so it leaves from SEARCH_PORT_RECEIVE and
            ' the replies reach the socket that reads them (a second socket bound to the same port
            ' would take some of them).
            c = receiver
            c.EnableBroadcast = True
            c.Send(sendBytes, sendBytes.Length, ipe)
        Catch ex As Exception
            d.resetEvent.Set()
            If Not IsNothing(c) Then
                c.Close()
            End If
            Exit Sub
        End Try

        Dim from_ipe As New IPEndPoint(IPAddress.Any, 0)
        Dim closing As Boolean = False
        Try
            While Not closing
                ' Receive overwrites listenEndpoint with the sender's address, which the IP
                ' extraction below reads. The loop ends only when Receive throws, normally because
                ' the receive timeout ran out. The Catch swallows that exception and Finally
                ' signals the event.
                Dim receive_bytes As Byte() = receiver.Receive(listenEndpoint)
                Dim receive_string As String = Encoding.ASCII.GetString(receive_bytes, 0, receive_bytes.Length)

                ' A reply has the form QSPlayer:MAC:label, with an optional fourth field for the
                ' secure group code. Fields after the fourth are ignored, and replies with fewer
                ' than three fields are dropped.
                If receive_string.StartsWith("QSPlayer") Then
                    Dim sp = receive_string.Split(":"c)
                    If sp.Length >= 3 Then
                        Dim ipstring As String = listenEndpoint.ToString()

                        'remove the PORT# from the end of the string
                        Dim colonIndex As Integer = ipstring.IndexOf(":"c)
                        If colonIndex <> -1 Then
                            ipstring = ipstring.Remove(colonIndex)
                        End If
                        Dim newPlayer As ScannedPlayer = Nothing
                        If sp.Length > 3 Then
                            newPlayer = New ScannedPlayer(ipstring, sp(1), sp(2), sp(3))

                        Else
                            newPlayer = New ScannedPlayer(ipstring, sp(1), sp(2), "")

                        End If

                        playerList.Enqueue(newPlayer)

                    End If
                End If
            End While
        Catch ex As Exception

        Finally
            receiver.Close()
            c.Close()
            d.resetEvent.Set()
        End Try

    End Sub

    Private Shared Function CalculateBroadcastIP(ipm As IPandMask) As IPAddress

        Dim IP As IPAddress = ipm.IP
        Dim Mask As IPAddress = ipm.Mask
        Dim ipAdressBits As UInteger = BitConverter.ToUInt32(IP.GetAddressBytes, 0)
        Dim maskAdressBits As UInteger = BitConverter.ToUInt32(Mask.GetAddressBytes, 0)

        Dim reverseMask As UInteger = Not maskAdressBits

        Dim broadcast As UInteger = reverseMask Or ipAdressBits
        Dim broadcast_ipaddress As New IPAddress(BitConverter.GetBytes(broadcast))
        Return broadcast_ipaddress

    End Function


End Class
