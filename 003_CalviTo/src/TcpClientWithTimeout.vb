Imports System.Net.Sockets

''' <summary>
''' Opens a TcpClient connection that gives up after a set time.
''' </summary>
Public Class TcpClientWithTimeout
    Private ReadOnly mHost As String
    Private ReadOnly mPort As Integer
    Private ReadOnly mTimeout As Integer

    Public Sub New(ByVal host As String, ByVal port As Integer, ByVal timeoutMilliseconds As Integer)
        mHost = host
        mPort = port
        mTimeout = timeoutMilliseconds
    End Sub

    ''' <summary>
    ''' Returns the connected client. Throws a TimeoutException when no connection is made within
    ''' the timeout, or the connect error itself (for example a refused connection).
    ''' </summary>
    Public Function Connect() As TcpClient
        Dim client As New TcpClient()
        Try
            If Not client.ConnectAsync(mHost, mPort).Wait(mTimeout) Then
                Throw New TimeoutException(String.Format("Connection to {0}:{1} timed out after {2} ms", mHost, mPort, mTimeout))
            End If
        Catch ex As Exception
            client.Close()
            If TypeOf ex Is AggregateException Then
                Throw ex.InnerException
            End If
            Throw
        End Try
        Return client
    End Function
End Class
