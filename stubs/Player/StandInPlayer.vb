' Stands in for a networked signage player (the device CalviTo drives; it is not rebuilt here).
' It listens on one IP address of this machine and answers the wire protocol the program speaks:
' commands on TCP 12889 (one command per connection, answered in ASCII, then closed), file data on
' TCP 12881 after SEND_FILE, and the player search on UDP 12885. Received files are kept in a folder
' (one subfolder per file type); STATUS reports what the player was last told to play.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Public Class StandInPlayer
    Public Const COMMAND_PORT As Integer = 12889
    Public Const FILE_PORT As Integer = 12881
    Public Const SEARCH_PORT As Integer = 12885

    ' SEND_FILE type names; the index is the typeIndex GET_FILE_LIST reports.
    Private Shared ReadOnly TypeDirs As String() = {"config", "html", "picture", "music", "playlist", "video"}

    Public ReadOnly IP As String
    Public ReadOnly Folder As String
    Public Serial As String
    Public Name As String
    Public Description As String = ""
    Public Group As String = ""
    Public TimeZoneId As String = "UTC"
    Public SyncMode As String = "none"
    Public PackageName As String = "player.standin"
    Public Version As String = "1.9.7"
    Public StartupItem As String = ""
    Public LastUpdateUrl As String = ""
    Public Capacity As Long = 8000000000L
    ''' <summary>Every command received, without its prefix.</summary>
    Public ReadOnly Log As New List(Of String)

    ' What STATUS reports
    Private videoState As Integer, videoType As Integer, videoItem As String = ""
    Private webState As Integer, webItem As String = ""
    Private playListFile As String = "", playListName As String = ""

    Private ReadOnly lock As New Object
    Private ReadOnly pending As New Queue(Of String())   ' {type, name, size} awaiting data on FILE_PORT
    Private cmdListener, fileListener As TcpListener
    Private udp As UdpClient

    Public Sub New(ip As String, folder As String, serial As String, name As String)
        Me.IP = ip
        Me.Folder = folder
        Me.Serial = serial
        Me.Name = name
        For Each d In TypeDirs
            Directory.CreateDirectory(Path.Combine(folder, d))
        Next
    End Sub

    ''' <summary>Starts the listeners. The discovery listener is left out with listenForSearch False.</summary>
    Public Sub Start(Optional listenForSearch As Boolean = True)
        cmdListener = New TcpListener(IPAddress.Parse(IP), COMMAND_PORT)
        cmdListener.Start()
        fileListener = New TcpListener(IPAddress.Parse(IP), FILE_PORT)
        fileListener.Start()
        RunLoop(Sub() Serve(cmdListener.AcceptSocket(), AddressOf HandleCommand))
        RunLoop(Sub() Serve(fileListener.AcceptSocket(), AddressOf HandleFileData))
        If listenForSearch Then
            udp = New UdpClient()
            udp.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
            udp.Client.Bind(New IPEndPoint(IPAddress.Any, SEARCH_PORT))
            RunLoop(AddressOf AnswerSearch)
        End If
    End Sub

    Public Sub [Stop]()
        cmdListener.Stop()
        fileListener.Stop()
        If udp IsNot Nothing Then udp.Close()
    End Sub

    ' Runs the step on a background thread until it throws (a listener closed by Stop).
    Private Shared Sub RunLoop(stepOnce As Action)
        Dim t As New Thread(Sub()
                                Try
                                    Do
                                        stepOnce()
                                    Loop
                                Catch ex As Exception
                                End Try
                            End Sub)
        t.IsBackground = True
        t.Start()
    End Sub

    ' Each connection is served on the thread pool; the reply is sent and the connection closed.
    Private Shared Sub Serve(s As Socket, handler As Func(Of Socket, String))
        ThreadPool.QueueUserWorkItem(Sub()
                                         Try
                                             s.ReceiveTimeout = 5000
                                             Dim reply As String = handler(s)
                                             s.Send(Encoding.ASCII.GetBytes(reply))
                                             s.Shutdown(SocketShutdown.Both)
                                         Catch ex As Exception
                                         Finally
                                             s.Close()
                                         End Try
                                     End Sub)
    End Sub

    ' The program writes a command without terminator and waits for the close: the command ends
    ' when no more bytes come within 0.1 s.
    Private Function HandleCommand(s As Socket) As String
        Dim buf(65535) As Byte, ms As New MemoryStream
        Do
            Dim n As Integer = s.Receive(buf)
            If n <= 0 Then Exit Do
            ms.Write(buf, 0, n)
        Loop While s.Poll(100000, SelectMode.SelectRead)
        Return Execute(Encoding.ASCII.GetString(ms.ToArray()))
    End Function

    ''' <summary>The reply to one command text as the program sends it, e.g. "[G1]qsCommand:GET_NAME".</summary>
    Public Function Execute(text As String) As String
        If text.StartsWith("[") AndAlso text.Contains("]") Then text = text.Substring(text.IndexOf("]"c) + 1)
        For Each prefix In {"qsCommand:", "xmCommand:"}
            If text.StartsWith(prefix) Then text = text.Substring(prefix.Length)
        Next
        Dim cmd As String = text, arg As String = ""
        Dim open As Integer = text.IndexOf("("c), close As Integer = text.LastIndexOf(")"c)
        If open >= 0 AndAlso close > open Then
            cmd = text.Substring(0, open)
            arg = text.Substring(open + 1, close - open - 1)
        End If
        SyncLock lock
            Log.Add(text)
            Select Case cmd
                Case "STATUS"
                    Dim f As String() = {videoState, videoType, videoItem, webState, webItem, 0, "", playListFile, playListName,
                                         Path.GetFileName(videoItem), webItem, "", 0, "", ""}
                    Return String.Join(",", f.Select(Function(x) x.Replace(",", " ")))
                Case "GET_FILE_LIST"
                    Dim files As New List(Of String), used As Long = 0
                    For i As Integer = 0 To TypeDirs.Length - 1
                        For Each fi In New DirectoryInfo(Path.Combine(Folder, TypeDirs(i))).GetFiles()
                            files.Add(String.Format("{{""typeIndex"":{0},""fileName"":""{1}"",""fileSize"":{2}}}", i, fi.Name.Replace("\", "\\").Replace("""", "\"""), fi.Length))
                            used += fi.Length
                        Next
                    Next
                    Return String.Format("{{""freeSpace"":{0},""files"":[{1}]}}", Capacity - used, String.Join(",", files))
                Case "SEND_FILE"   ' type,name,size,device
                    Dim a As String() = arg.Split(","c)
                    If a.Length < 4 OrElse Array.IndexOf(TypeDirs, a(0)) < 0 Then Return "ERROR"
                    pending.Enqueue({a(0), String.Join(",", a, 1, a.Length - 3), a(a.Length - 2)})
                    Return "OK"
                Case "DELETE_FILE"   ' not used,<type>,<name>
                    Dim a As String() = arg.Split(New Char() {","c}, 3)
                    If a.Length < 3 OrElse Not File.Exists(Path.Combine(Folder, a(1).ToLower(), a(2))) Then Return "ERROR"
                    File.Delete(Path.Combine(Folder, a(1).ToLower(), a(2)))
                    Return "OK"
                Case "PLAY_QS_PLAYLIST"
                    Dim p As String = Path.Combine(Folder, "playlist", arg)
                    If Not File.Exists(p) Then Return "ERROR"
                    PlayList(arg, File.ReadAllLines(p))
                    Return "OK"
                Case "PLAY_QS_LAYOUT", "PLAY_QS_SCHEDULE", "PLAY_QS_KIOSK"
                    StopAll()
                    webState = 1
                    webItem = arg
                    Return "OK"
                Case "STOP_ALL"
                    StopAll()
                    Return "OK"
                Case "SET_STARTUP_ITEM"
                    StartupItem = arg
                    Return "OK"
                Case "GET_SYNC_MODE", "GET_SYNC_MODE_2"
                    Return SyncMode
                Case "SET_SYNC_MODE"
                    SyncMode = arg
                    Return "OK"
                Case "GET_NAME"
                    Return Name
                Case "SET_NAME"
                    Name = arg
                    Return "OK"
                Case "GET_DESCRIPTION"
                    Return Description
                Case "SET_DESCRIPTION"
                    Description = arg
                    Return "OK"
                Case "GET_SERIAL_NUMBER"
                    Return Serial
                Case "GET_TIME"
                    Return DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
                Case "GET_TIMEZONE_ID"
                    Return TimeZoneId
                Case "SET_TIMEZONE"
                    TimeZoneId = arg
                    Return "OK"
                Case "GET_PACKAGE"
                    Return PackageName
                Case "GET_VERSION"
                    Return Version
                Case "UPDATE_APK"
                    LastUpdateUrl = arg
                    Return "OK"
                Case "GET_STORAGE_DEVICES"
                    Return "SD=1,USB=0,HDD=1"
                Case "SHOW_INFO", "HIDE_INFO", "ENABLE_SCRIPT_DEBUG", "CLEAR_DEBUG_WINDOW", "DO_STARTUP"
                    Return "OK"
                Case Else
                    Return "UNKNOWN COMMAND"
            End Select
        End SyncLock
    End Function

    Private Sub StopAll()
        videoState = 0 : videoType = 0 : videoItem = ""
        webState = 0 : webItem = ""
        playListFile = "" : playListName = ""
    End Sub

    ' Plays the first entry of a playlist file ("ENTRY1 = VIDEO, a.mp4, ...").
    Private Sub PlayList(file As String, lines As String())
        StopAll()
        playListFile = file
        playListName = file
        For Each line In lines
            If line.StartsWith("NAME=") Then playListName = line.Substring(5)
        Next
        Dim entry = lines.FirstOrDefault(Function(l) l.StartsWith("ENTRY") AndAlso Not l.EndsWith("LOOP"))
        If entry Is Nothing Then Return
        Dim parts As String() = entry.Substring(entry.IndexOf("="c) + 1).Split(","c).Select(Function(x) x.Trim()).ToArray()
        Select Case parts(0)
            Case "BROWSER"
                webState = 1 : webItem = parts(1)
            Case Else
                videoState = 1 : videoItem = parts(1)
                videoType = If(parts(0) = "PICTURE", 3, If(parts(0) = "STREAM", 2, 1))
        End Select
    End Sub

    ' After SEND_FILE the data comes on its own connection: exactly <size> bytes.
    Private Function HandleFileData(s As Socket) As String
        Dim p As String()
        SyncLock lock
            If pending.Count = 0 Then Return "error: no SEND_FILE pending"
            p = pending.Dequeue()
        End SyncLock
        Dim size As Long = Long.Parse(p(2)), got As Long = 0
        Dim buf(8191) As Byte, ms As New MemoryStream
        While got < size
            Dim n As Integer = s.Receive(buf, CInt(Math.Min(buf.Length, size - got)), SocketFlags.None)
            If n <= 0 Then Return "error: short data"
            ms.Write(buf, 0, n)
            got += n
        End While
        File.WriteAllBytes(Path.Combine(Folder, p(0), p(1)), ms.ToArray())
        Return "OK"
    End Function

    ' Answers "[group]1.3.6.1.4.1.38010.3.1.8.0" with "QSPlayer:<serial>:<name>[:<group>]", sent
    ' from this player's address.
    Private Sub AnswerSearch()
        Dim from As New IPEndPoint(IPAddress.Any, 0)
        Dim q As String = Encoding.ASCII.GetString(udp.Receive(from))
        If Not q.EndsWith("]1.3.6.1.4.1.38010.3.1.8.0") Then Return
        Dim reply As Byte() = Encoding.ASCII.GetBytes("QSPlayer:" & Serial & ":" & Name & If(Group <> "", ":" & Group, ""))
        Using sender As New UdpClient(New IPEndPoint(IPAddress.Parse(IP), 0))
            sender.Send(reply, reply.Length, from)
        End Using
    End Sub
End Class
