Imports System.Net
Imports System.Net.Sockets

Public Class NetworkUtils

    ''' <summary>
    ''' The local IPv4 address this computer uses to reach the given player, or "" when it cannot be
    ''' found. Nothing is sent: connecting a UDP socket only chooses the route.
    ''' </summary>
    Public Shared Function DetermineLocalIP(ByVal remoteIP As String) As String
        Try
            Using s As New Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp)
                s.Connect(IPAddress.Parse(remoteIP), MP700DEF.XMPORT)
                Return CType(s.LocalEndPoint, IPEndPoint).Address.ToString()
            End Using
        Catch ex As Exception
            Return ""
        End Try
    End Function

End Class
