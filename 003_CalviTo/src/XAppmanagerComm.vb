Imports System
Imports System.Net.Sockets
Imports System.Text
Imports System.IO
Imports System.ComponentModel

''' <summary>
''' Provide methods for communication with XmServer
''' </summary>
''' <remarks></remarks>
Public Class XAPPManagerComm

    ''' <summary>
    ''' Send a command message to Player App Manager
    ''' </summary>
    ''' <param name="server">Player IP Address</param>
    ''' <param name="message">Player Command to send</param>
    ''' <param name="resultMsg">Player Response message</param>
    ''' <param name="errmsg"></param>
    ''' <returns>Return true if successfully or return false if failed</returns>
    ''' <remarks>Use Synchronized communication</remarks>
    Public Shared Function SendCommand(ByVal server As String, ByVal message As String,
                                       ByRef resultMsg As String, ByRef errmsg As String, ByVal port As Integer) As Boolean

        ' This overload uses a 5000 ms connect timeout. The receive and send timeouts are fixed
        ' inside the full overload.
        Return SendCommand(server, message, resultMsg, errmsg, port, 5000)
    End Function

    ''' <summary>
    ''' Send a command message to Player App Manager
    ''' </summary>
    ''' <param name="server">Player IP Address</param>
    ''' <param name="message">Player Command to send</param>
    ''' <param name="resultMsg">Player Response message</param>
    ''' <param name="errmsg"></param>
    ''' <returns>Return true if successfully or return false if failed</returns>
    ''' <remarks>Use Synchronized communication</remarks>
    Public Shared Function SendCommand(ByVal server As String, ByVal message As String,
                                       ByRef resultMsg As String, ByRef errmsg As String, ByVal port As Integer,
                                       ByVal timeout As Integer) As Boolean

        ' This starts True and is cleared only by a caught exception. A reply of UNKNOWN COMMAND
        ' or ERROR still counts as success here.
        Dim res As Boolean = True

        Dim client As System.Net.Sockets.TcpClient = Nothing
        Dim swp As System.Diagnostics.Stopwatch = New System.Diagnostics.Stopwatch()
        swp.Start()

        Try
            'create TcpClient with timeout
            client = New TcpClientWithTimeout(server, port, timeout).Connect
            ' Each Read waits at most 3 s. The reply is read until the player closes the
            ' connection. If it stays open, the timed-out Read throws, the general handler reports
            ' failure and the partial reply is discarded.
            client.ReceiveTimeout = 3000
            client.SendTimeout = 2000
            ' ASCII encoding turns any non-ASCII character in the command into '?', so commands
            ' must be plain ASCII.
            Dim data As [Byte]() = System.Text.Encoding.ASCII.GetBytes(message)
            ' Get a client stream for reading and writing.
            Dim stream As NetworkStream = client.GetStream()


            stream.Write(data, 0, data.Length)


            ' The upper bound 102400 gives a 102401-byte buffer. Longer replies are gathered over
            ' several reads in streamResponse.
            data = New [Byte](102400) {}

            Dim responseData As [String] = [String].Empty

            Dim streamResponse As New MemoryStream()
            Dim streamResponseBytes As Integer = stream.Read(data, 0, data.Length)
            While (streamResponseBytes > 0)
                streamResponse.Write(data, 0, streamResponseBytes)
                streamResponseBytes = stream.Read(data, 0, data.Length)
            End While
            responseData = System.Text.Encoding.ASCII.GetString(streamResponse.ToArray())

            resultMsg = responseData
        Catch e1 As ArgumentNullException
            res = False
            errmsg = "ArgumentNullException"
        Catch e As SocketException
            res = False
            errmsg = "SocketException"
        Catch ex As Exception
            res = False
            errmsg = String.Format("Unknown Exception: {0}", ex.Message)
        End Try
        ' This runs on success and failure alike, so the connection is closed before the result is
        ' returned.
        If Not IsNothing(client) Then
            client.Client.Close()
            client.Close()
        End If
        Return res
    End Function

    ''' <summary>
    ''' Define the callback to be called when task completed in SendCommandAsync
    ''' </summary>
    ''' <param name="resultMessage"></param>
    ''' <param name="gotError"></param>
    ''' <param name="errorMessage"></param>
    ''' <paramarray name="userData">user object to be returned to the callback function</paramarray>
    ''' <remarks>the parameter userData</remarks>

    Public Delegate Sub SendCommandAsyncCallback(ByVal resultMessage As String, ByVal gotError As Boolean,
        ByVal errorMessage As String, ByVal userData As Object)

    ''' <summary>
    ''' Send a command message to Player App Manager using asynchronized communication
    ''' </summary>
    ''' <param name="ip">Player IP Address</param>
    ''' <param name="xmCommand">Player Command to send</param>
    ''' <paramarray name="userData"></paramarray>
    ''' <remarks></remarks>
    Public Shared Sub SendCommandAsync(ByVal ip As String, ByVal xmCommand As String, ByVal cb As SendCommandAsyncCallback, ByVal userData As Object)
        ' Each call gets its own worker, so several commands may be in flight at once. The
        ' callback runs from RunWorkerCompleted on the caller's synchronization context.
        Dim worker As BackgroundWorker = New BackgroundWorker()
        AddHandler worker.DoWork, AddressOf OnDoWork
        AddHandler worker.RunWorkerCompleted, AddressOf taskCompleted
        Dim args As SendCommandAsyncArgs = New SendCommandAsyncArgs()
        args.ip = ip
        args.xmCommand = xmCommand
        args.UserCallBack = cb
        args.UserData = userData
        worker.RunWorkerAsync(args)
    End Sub

    'used to pass args to DoWork process
    Private Class SendCommandAsyncArgs
        Public ip As String = ""
        Public xmCommand As String = ""
        Public UserCallBack As SendCommandAsyncCallback
        Public UserData As Object
    End Class

    'used to pass results to Task_Complete function
    Private Class SendCommandAsyncResult
        Public resultMessage As String = ""
        Public GotError As Boolean = False
        Public errorMessage As String = ""
        Public UserCallBack As SendCommandAsyncCallback
        Public UserData As Object
    End Class

    'do the processing in the background
    Private Shared Sub OnDoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        Dim args As SendCommandAsyncArgs = TryCast(e.Argument, SendCommandAsyncArgs)

        Dim resultMessage As String = ""
        Dim errorMessage As String = ""

        Dim scr As New SendCommandAsyncResult
        scr.UserCallBack = args.UserCallBack
        scr.UserData = args.UserData

        ' Background commands always go to port 12889 with the default 5000 ms connect timeout.
        If Not SendCommand(args.ip, args.xmCommand, resultMessage, errorMessage, MP700DEF.XMPORT) Then
            scr.GotError = True
            scr.errorMessage = String.Format("Communication error! {0}", errorMessage)

        Else
            ' Only exact, case-sensitive matches of these replies count as errors. Any other
            ' reply, including an empty one, passes through as success.
            Select Case resultMessage
                Case "UNKNOWN COMMAND"
                    scr.GotError = True
                    scr.errorMessage = "unknown command"

                Case "ERROR"
                    scr.GotError = True
                    scr.errorMessage = "command returned: " & resultMessage

            End Select
            ' The reply is kept even on ERROR or UNKNOWN COMMAND, so the callback can show it.
            scr.resultMessage = resultMessage
        End If
        'pass returned message or error message to the task complete routine
        e.Result = scr
        'back to taskCompleted
    End Sub

    'delegate for user's callback function when async send command task is completed
    Private Shared Sub taskCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        Dim scr As SendCommandAsyncResult = TryCast(e.Result, SendCommandAsyncResult)
        ' A Nothing callback is allowed, and the result is then dropped.
        If Not IsNothing(scr.UserCallBack) Then
            scr.UserCallBack(scr.resultMessage, scr.GotError, scr.errorMessage, scr.UserData)
        End If
    End Sub

End Class
''' <summary>
''' Helper class to send files to Player via XmSendFile service
''' </summary>
''' <remarks>Send files to player synchronizely via TCP. 
''' Use xmServer command to monitor all simultaneous uploads
''' </remarks>
Public Class XmSendFile
    ''' <summary>
    ''' File bytes go to this port only after the command port has answered OK to SEND_FILE.
    ''' </summary>
    Private Const XMSENDFILE_PORT As Integer = 12881
    Private Const XMCOMMAND_PORT As Integer = 12889

    ''' <summary>
    ''' Member names are sent as text through ToString in the SEND_FILE command, so renaming one
    ''' changes what the player receives.
    ''' </summary>
    Public Enum SendFileStorageDevice
        flash
        sd
        hdd
        usb
    End Enum

    ''' <summary>
    ''' File type qualifier
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum SendFileTypes

        'media
        config
        ''' <summary>
        ''' These names also go into SEND_FILE unchanged, so adding or renaming a member changes the
        ''' text sent to the player.
        ''' </summary>
        html
        music
        picture
        playlist
        video

        'application
        ce7xxApp
    End Enum

    ''' <summary>
    ''' Represent a file 
    ''' </summary>
    ''' <remarks></remarks>
    Public Class SendFileItem
        ''' <summary>
        ''' For a disk file, FileName should be an absolute path or file URI, since SendTCP converts
        ''' it through Uri.
        ''' </summary>
        Public Sub New(ByVal FileName As String, ByVal fileType As SendFileTypes)
            File = FileName
            Me.fileType = fileType
            Me.IsString = False
        End Sub

        ''' <summary>
        ''' With IsString True, StringData is sent as the file body, and FileName only names it on
        ''' the player and in progress reports.
        ''' </summary>
        Public Sub New(ByVal FileName As String, ByVal fileType As SendFileTypes,
                       ByVal IsString As Boolean, ByVal StringData As String)
            File = FileName
            Me.fileType = fileType
            Me.IsString = IsString
            Me.StringData = StringData
        End Sub

        'full path file name or string name
        Public File As String = ""
        'file type
        Public fileType As SendFileTypes = SendFileTypes.ce7xxApp
        'special flag, if the 'file' is a string, not a file name
        Public IsString As Boolean = False
        'if 'file' is a string
        Public StringData As String = ""
        'filesize or stringlengeth, populated by SendFile function
        Public FileOrStringSize As Long = 0
    End Class


    ''' <summary>
    ''' Arguments to pass to the DoWork procedure
    ''' </summary>
    ''' <remarks></remarks>
    Private Class DoXMSendFilesArgs
        Public DestIP As String = ""
        Public CommandPrefix As String = ""
        ''' <summary>
        ''' Items are changed during the upload: the worker writes FileOrStringSize into each one.
        ''' </summary>
        Public FileList As List(Of SendFileItem)
        Public UpdateProgessCallback As UpdateProgressDelegate
        Public SendFileCompleteCallback As SendFileCompleteDelegate
        Public SendFileStartUpload As SendFileStartUploadDelegate
        Public StorageDevice As SendFileStorageDevice = SendFileStorageDevice.sd
    End Class

    'used to pass results to taskCompleted function
    Private Class DoXMSendFilesResult
        Public resultMessage As String = ""
        Public GotError As Boolean = False
        Public errorMessage As String = ""
        Public SendFileCompleteCallback As SendFileCompleteDelegate
    End Class

    ''' <summary>
    ''' callback called when send files completed
    ''' </summary>
    ''' <param name="resultMessage"></param>
    ''' <param name="gotError"></param>
    ''' <param name="errorMessage"></param>
    ''' <remarks></remarks>
    Private Delegate Sub DoXMSendFilesCallback(ByVal resultMessage As String, ByVal gotError As Boolean,
                                        ByVal errorMessage As String)

    Public Enum ProgressCode
        InProgress
        FileCompleteNoError
        FileCompleteWithError
    End Enum

    ''' <summary>
    ''' callback called to update progress
    ''' </summary>
    ''' <param name="CurrentFile">Current File uploaded</param>
    ''' <param name="CurrentFileProgress">Current File uploaded (0-100%)</param>
    ''' <param name="OverallProgress">Overall uploaded (0-100%)</param>
    ''' <param name="PC">Process Code</param>
    ''' <returns>true to continue upload or false to cancel the process</returns>
    ''' <remarks></remarks>
    Public Delegate Function UpdateProgressDelegate(ByVal CurrentFile As String, ByVal CurrentFileProgress As Double,
                                                    ByVal OverallProgress As Double, ByVal PC As ProgressCode) As Boolean

    ''' <summary>
    ''' callback called when file upload complete
    ''' </summary>
    ''' <param name="resultMessage">resultMessage from Player</param>
    ''' <param name="gotError">true if there was an error</param>
    ''' <param name="errorMessage">error message string</param>
    ''' <remarks></remarks>
    Public Delegate Sub SendFileCompleteDelegate(ByVal resultMessage As String, ByVal gotError As Boolean,
                                                 ByVal errorMessage As String)

    ''' <summary>
    ''' callback called when is about to send a file
    ''' </summary>
    ''' <param name="CurrentFile">current file name to send</param>
    ''' <remarks></remarks>
    Public Delegate Sub SendFileStartUploadDelegate(ByVal CurrentFile As String)

    ''' <summary>
    ''' Send one or multiple files to a player's app manager media directory
    ''' </summary>
    ''' <param name="player">destination player</param>
    ''' <param name="files">a list of files to send</param>
    ''' <param name="UpdateProgressCallback">callback to update upload progress</param>
    ''' <param name="SendFileCompleteCallback">callback to for the end of file upload</param>
    ''' <remarks>use Async function call</remarks>
    Public Sub SendFiles(ByVal player As PlayerObj, ByVal files As List(Of SendFileItem),
                         ByVal UpdateProgressCallback As UpdateProgressDelegate,
                         ByVal SendFileCompleteCallback As SendFileCompleteDelegate,
                         ByVal SendFileStartUploadCallback As SendFileStartUploadDelegate,
                         ByVal desinationStorageDevice As SendFileStorageDevice)

        ' This returns at once. Progress and start-upload callbacks run on the worker thread, so a
        ' form must marshal them itself. The completion callback comes from RunWorkerCompleted.
        Dim worker As BackgroundWorker = New BackgroundWorker()
        AddHandler worker.DoWork, AddressOf OnDoWork
        AddHandler worker.RunWorkerCompleted, Sub(s As Object, ev As RunWorkerCompletedEventArgs)
                                                  If IsNothing(ev.Error) Then
                                                      taskCompleted(s, ev)
                                                  Else
                                                      SendFileComplete(SendFileCompleteCallback, "", True, String.Format("error sending files: {0}", ev.Error.Message))
                                                  End If
                                              End Sub
        Dim args As DoXMSendFilesArgs = New DoXMSendFilesArgs()
        args.DestIP = player.IPAddress
        ' The prefix is taken from the player here, on the calling thread, and put before every
        ' SEND_FILE command.
        args.CommandPrefix = MP80Command.GetPrefix(player)
        args.FileList = files
        args.UpdateProgessCallback = UpdateProgressCallback
        args.SendFileCompleteCallback = SendFileCompleteCallback
        args.SendFileStartUpload = SendFileStartUploadCallback
        args.StorageDevice = desinationStorageDevice

        worker.RunWorkerAsync(args)

    End Sub


    'call back to update progress
    Private Function UpdateProgress(ByVal UpdateProgressCallback As UpdateProgressDelegate,
                                    ByVal CurrentFile As String, ByVal CurrentFileProgress As Double,
                                ByVal OverallProgress As Double, ByVal PC As ProgressCode) As Object

        ' With no callback, True is returned, so the upload cannot be canceled.
        If Not IsNothing(UpdateProgressCallback) Then
            Return UpdateProgressCallback(CurrentFile, CurrentFileProgress, OverallProgress, PC)
        End If
        Return True
    End Function

    'call back to finish upload
    Private Sub SendFileComplete(ByVal SendFileCompleteCallback As SendFileCompleteDelegate,
                                    ByVal resultMessage As String, ByVal gotError As Boolean,
                                    ByVal errorMessage As String)

        If Not IsNothing(SendFileCompleteCallback) Then
            SendFileCompleteCallback(resultMessage, gotError, errorMessage)
        End If
    End Sub


    'do the upload in the background
    Private Sub OnDoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        Dim args As DoXMSendFilesArgs = TryCast(e.Argument, DoXMSendFilesArgs)
        Dim scr As New DoXMSendFilesResult
        Dim distIP As String = ""
        scr.SendFileCompleteCallback = args.SendFileCompleteCallback
        ' e.Result is set before any check, so every early Exit Sub still hands this result, with
        ' its error fields, to taskCompleted.
        e.Result = scr

        Dim storageDevice As String = args.StorageDevice.ToString

        distIP = args.DestIP
        'check if params are correct
        If distIP.Length = 0 Then
            scr.GotError = True
            scr.errorMessage = "destination ip address not specified"
            scr.resultMessage = ""

            ' Every failure path sends a final FileCompleteWithError at 100/100 before exiting.
            UpdateProgress(args.UpdateProgessCallback, "", 100, 100, ProgressCode.FileCompleteWithError)
            Exit Sub
        End If
        If args.FileList.Count = 0 Then
            scr.GotError = True
            scr.errorMessage = "empty file list"
            scr.resultMessage = ""

            UpdateProgress(args.UpdateProgessCallback, "", 100, 100, ProgressCode.FileCompleteWithError)
            Exit Sub
        End If
        ' This first report lets the caller cancel before anything is sent. For a string item, the
        ' name comes from its File field.
        Dim filecurrent As String = System.IO.Path.GetFileName(args.FileList.Item(0).File)
        If Not UpdateProgress(args.UpdateProgessCallback, filecurrent, 0, 0, ProgressCode.InProgress) Then
            scr.GotError = True
            scr.errorMessage = "upload canceled"
            scr.resultMessage = ""
            UpdateProgress(args.UpdateProgessCallback, "", 100, 100, ProgressCode.FileCompleteWithError)
            Exit Sub

        End If


        'validate files and sizes
        Dim overallTotSize As Long = 0
        ' All items are sized before any is sent, so a missing file stops the batch with nothing
        ' uploaded. overallTotSize is the sum used for overall progress.
        For Each file As SendFileItem In args.FileList
            If Not file.IsString Then
                'string not a filename
                Dim fullFileName As String = file.File
                Dim fname As String = System.IO.Path.GetFileName(fullFileName)

                'get file size
                Dim fi As System.IO.FileInfo = Nothing
                Try
                    fi = New System.IO.FileInfo(fullFileName)
                    ' FileInfo.Length throws for a missing file. The catch reports "file not
                    ' found" whatever the actual cause.
                    file.FileOrStringSize = fi.Length
                    overallTotSize += fi.Length
                Catch ex As Exception
                    scr.GotError = True
                    scr.errorMessage = String.Format("file not found {0}", fullFileName)
                    scr.resultMessage = ""
                    UpdateProgress(args.UpdateProgessCallback, "", 100, 100, ProgressCode.FileCompleteWithError)

                    Exit Sub
                End Try
            Else
                'only string
                file.FileOrStringSize = file.StringData.Length
                ' StringData.Length counts characters, which equals the byte count of the ASCII
                ' encoding used to send ASCII text.
                overallTotSize += file.FileOrStringSize
            End If
            

        Next
        Dim overallCurrentSize As Long = 0

        'send files
        For Each file As SendFileItem In args.FileList
            Dim fullFileName As String = file.File
            Dim fname As String = System.IO.Path.GetFileName(fullFileName)

            'get file size
            Dim size As Long = file.FileOrStringSize

            Dim fileUploadComplete As Boolean = False
            ' This allows up to 10 retries after the first BUSY reply, 1 s apart. That is at most
            ' 11 SEND_FILE attempts and about 10 s of waiting per file.
            Dim retryCount As Integer = 10
            'send the file with retries if player replied with "Busy"
            Do
                'send the file
                Dim filetype As String = file.fileType.ToString
                ' Example: the prefix followed by SEND_FILE(video,clip.mp4,1048576,sd). Only the
                ' file name is sent, never its local directory.
                Dim cmd As String = String.Format("{4}SEND_FILE({0},{1},{2},{3})", filetype, fname, size, storageDevice, args.CommandPrefix)
                Dim resultMsg As String = ""
                Dim errorMsg As String = ""

                ' Each attempt opens a new command connection with a 5000 ms connect timeout.
                If XAPPManagerComm.SendCommand(distIP, cmd, resultMsg, errorMsg, XMCOMMAND_PORT, 5000) Then
                    '=========================

                    If String.Compare(resultMsg, "OK", True) = 0 Then

                        'start the upload progress bar for next file
                        StartUpload(args.SendFileStartUpload, fname)

                        Dim erDesc As String = ""
                        Dim res As Boolean = False


                        ' The player has accepted the file, and the data now goes over a separate
                        ' connection to XMSENDFILE_PORT. OK is matched case-insensitively.
                        If file.IsString Then
                            res = SendStringDataTCP(fullFileName, file.StringData, distIP, XMSENDFILE_PORT,
                                                        overallTotSize, overallCurrentSize, args.UpdateProgessCallback, erDesc)
                        Else
                            'normal file copy
                            res = SendTCP(fullFileName, distIP, XMSENDFILE_PORT,
                                                        overallTotSize, overallCurrentSize, args.UpdateProgessCallback, erDesc)
                        End If


                        ' A failed or canceled transfer ends the whole batch, and later files are
                        ' not attempted.
                        If Not res Then
                            scr.GotError = True
                            scr.errorMessage = erDesc
                            scr.resultMessage = ""
                            UpdateProgress(args.UpdateProgessCallback, "", 100, 100, ProgressCode.FileCompleteWithError)
                            Exit Sub
                        Else

                            ' Overall progress counts finished files here. Example: files of 300
                            ' and 700 bytes give 30 after the first. If every item is empty,
                            ' overallTotSize is 0 and ov is NaN.
                            overallCurrentSize += size
                            'update progress bar        
                            Dim ov As Double = (overallCurrentSize / overallTotSize) * 100
                            UpdateProgress(args.UpdateProgessCallback, fname, 100, ov, ProgressCode.FileCompleteNoError)

                            'exit the do loop and send next file in the list
                            fileUploadComplete = True
                        End If


                    Else
                        ' These replies are matched case-sensitively, unlike OK above.
                        Select Case resultMsg
                            Case "UNKNOWN COMMAND"
                                scr.GotError = True
                                scr.errorMessage = "Selected player does not support Fast Uploading. Player Application Manager v115 or higher is required. Go to Main->Setup for loading options or go to Tools->Update Player Application Manager"

                            Case "ERROR"
                                scr.GotError = True
                                scr.errorMessage = "command returned: " & resultMsg

                            Case "BUSY"
                                If retryCount > 0 Then
                                    retryCount -= 1
                                    System.Threading.Thread.Sleep(1000)
                                    ' Continue Do jumps to the Loop Until test. fileUploadComplete
                                    ' is still False there, so the same file is requested again.
                                    Continue Do
                                End If
                                scr.GotError = True
                                scr.errorMessage = "Too many retries"
                            Case Else

                        End Select
                        ' Any reply other than OK ends the batch with GotError set. Replies not
                        ' listed above keep an empty errorMessage.
                        scr.resultMessage = resultMsg
                        scr.GotError = True
                        UpdateProgress(args.UpdateProgessCallback, fname, 100, 100, ProgressCode.FileCompleteWithError)
                        Exit Sub
                    End If
                Else
                    scr.GotError = True
                    scr.errorMessage = String.Format("communication error")
                    scr.resultMessage = ""
                    UpdateProgress(args.UpdateProgessCallback, fname, 100, 100, ProgressCode.FileCompleteWithError)
                    Exit Sub
                End If

            Loop Until fileUploadComplete



        Next

    End Sub

    'notify that upload finished
    Private Sub taskCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        ' e.Result is the object OnDoWork assigned at its start, carrying any error set before it
        ' exited.
        Dim scr As DoXMSendFilesResult = TryCast(e.Result, DoXMSendFilesResult)
        If Not IsNothing(scr.SendFileCompleteCallback) Then
            scr.SendFileCompleteCallback(scr.resultMessage, scr.GotError, scr.errorMessage)
        End If
    End Sub

    ''' <summary>
    ''' Send file to the xmServer's XmSendFile listener
    ''' </summary>
    ''' <param name="fname">full local path file name to send</param>
    ''' <param name="IPA">IP address to send the file to</param>
    ''' <param name="PortN">port (usually 12881)</param>
    ''' <returns>Return true if the file was successfully copied or return false when failed
    ''' Entered errorMessage if copy failed
    ''' </returns>
    ''' <remarks></remarks>
    Public Function SendTCP(ByVal fname As String, ByVal IPA As String, ByVal PortN As Integer, ByVal OverallTotSize As Long, ByVal OverallCurrentSize As Long, ByVal UpdateProgessCallback As UpdateProgressDelegate, ByRef errorMessage As String) As Boolean
        Dim buffsize As Integer = 8192
        'Declare buffer for data byte length
        Dim send_bytes As Byte() = Nothing
        Dim objClient As System.Net.Sockets.TcpClient = Nothing
        Dim objNetStream As System.Net.Sockets.NetworkStream = Nothing
        Dim success As Boolean = True
        ' An absolute path such as C:\media\a.mp4 and a file: URI both yield a plain local path.
        Dim localpfname As String = ConvertToLocalPath(fname)
        Dim currentFilename As String = System.IO.Path.GetFileName(localpfname)
        Dim cancel As Boolean = False
        Dim Fs As FileStream = Nothing

        If localpfname = String.Empty Then
            errorMessage = String.Format("file not accessible {0}", fname)
            Return False
        End If

        Try
            'create talnenix client
            objClient = New System.Net.Sockets.TcpClient(IPA, PortN)

            'get netwrok stream
            objNetStream = objClient.GetStream()
            Fs = New FileStream(localpfname, FileMode.Open, FileAccess.Read)

            ' Example: 20000 bytes gives 3 chunks of 8192, 8192 and 3616. A zero-length file gives
            ' no chunks, and only the reply is read.
            Dim num_loops As Integer = Math.Ceiling(Fs.Length / buffsize)
            Dim total_bytes_remaining As Long = Fs.Length
            Dim thisBufferSize As Integer
            For i As Integer = 0 To num_loops - 1
                If total_bytes_remaining > buffsize Then
                    thisBufferSize = buffsize
                Else
                    ' This is the last chunk: the remainder fits in one buffer, so it fits an
                    ' Integer.
                    thisBufferSize = CInt(total_bytes_remaining)
                End If
                total_bytes_remaining -= thisBufferSize
                'Adjust array size to buffer size
                ReDim send_bytes(thisBufferSize - 1)
                ' read file data into buffer
                Fs.Read(send_bytes, 0, thisBufferSize)
                'send buffer data to server
                objNetStream.Write(send_bytes, 0, send_bytes.Length)

                'update gui/////////////////////////////////
                
                Dim percDone As Double = (Fs.Length - total_bytes_remaining) / Fs.Length * 100

                ' Bytes from earlier files are added to show progress across the whole batch.
                ' OverallTotSize comes from the validation pass.
                Dim perDoneOverall As Double = ((Fs.Length - total_bytes_remaining + OverallCurrentSize) / OverallTotSize) * 100
                ' A False from the callback stops sending. The reply is still read and the
                ' connection closed, then the result becomes a cancel error.
                If Not UpdateProgress(UpdateProgessCallback, currentFilename, percDone, perDoneOverall, ProgressCode.InProgress) Then
                    'if cancel is clicked abort procedure
                    cancel = True
                    Exit For
                End If

            Next i

            'clean
            Fs.Close()

            'read server messages
            Dim bytes_read As Integer
            'Declare buffer for incoming data
            Dim Incomingdata(1024) As Byte
            ' No ReceiveTimeout is set on this client, so the first Read waits until the listener
            ' replies or closes the connection. Further reads happen only while data is already
            ' buffered.
            Do
                bytes_read = objNetStream.Read(Incomingdata, 0, Incomingdata.Length)

                If bytes_read > 0 Then
                    Dim s As String = System.Text.Encoding.ASCII.GetString(Incomingdata, 0, bytes_read)
                    ' Any reply chunk containing lowercase "error" marks failure and becomes the
                    ' message. Other text is ignored.
                    If s.Contains("error") Then
                        success = False
                        errorMessage = s
                    End If
                    
                End If

            Loop While objNetStream.DataAvailable 'Loop until no more data


            ' This is checked after the reply, so a cancel overrides any reply text.
            If cancel Then
                success = False
                errorMessage = String.Format("upload canceled while sending file {0}", currentFilename)
            End If

        Catch ex As Exception
            success = False
            errorMessage = String.Format("error sending file {0} : {1}", fname, ex.Message)

        Finally
            ' The stream and client are closed in Finally, so the connection is released on
            ' success, failure and cancel.
            If Not IsNothing(Fs) Then
                Fs.Close()
            End If
            If Not IsNothing(objNetStream) Then
                objNetStream.Close()
            End If
            If Not IsNothing(objClient) Then
                objClient.Close()
            End If
        End Try

        Return success

    End Function


    ''' <summary>
    ''' Save a string srtream to the file on the specified player
    ''' </summary>
    ''' <param name="DestFileName">full local path file name to send</param>
    ''' <param name="IPA">IP address to send the file to</param>
    ''' <param name="PortN">port (usually 12881)</param>
    ''' <returns>Return true if the file was successfully copied or return false when failed
    ''' Entered errorMessage if copy failed
    ''' </returns>
    ''' <remarks></remarks>
    Public Function SendStringDataTCP(ByVal DestFileName As String, ByVal StringData As String, ByVal IPA As String, ByVal PortN As Integer, ByVal OverallTotSize As Long, ByVal OverallCurrentSize As Long, ByVal UpdateProgessCallback As UpdateProgressDelegate, ByRef errorMessage As String) As Boolean
        Dim buffsize As Integer = 8192
        'Declare buffer for data byte length
        Dim send_bytes As Byte() = Nothing
        Dim objClient As System.Net.Sockets.TcpClient = Nothing
        Dim objNetStream As System.Net.Sockets.NetworkStream = Nothing
        Dim success As Boolean = True

        ' ASCII encoding sends one byte per character and turns non-ASCII characters into '?'.
        Dim Bp() As Byte = System.Text.Encoding.ASCII.GetBytes(StringData)
        Dim Fs As New MemoryStream(Bp)

        ' The name here only labels progress and error text. The name on the player comes from the
        ' SEND_FILE command.
        Dim filename As String = DestFileName

        Try

            'create talnenix client
            objClient = New System.Net.Sockets.TcpClient(IPA, PortN)


            'get netwrok stream
            objNetStream = objClient.GetStream()


            Dim num_loops As Integer = Math.Ceiling(Fs.Length / buffsize)
            Dim total_bytes_remaining As Long = CInt(Fs.Length)
            Dim thisBufferSize As Integer
            For i As Integer = 0 To num_loops - 1
                If total_bytes_remaining > buffsize Then
                    thisBufferSize = buffsize
                Else
                    thisBufferSize = CInt(total_bytes_remaining)
                End If
                total_bytes_remaining -= thisBufferSize
                'Adjust array size to buffer size
                ReDim send_bytes(thisBufferSize - 1)
                ' read file data into buffer
                Fs.Read(send_bytes, 0, thisBufferSize)
                'send buffer data to server
                objNetStream.Write(send_bytes, 0, send_bytes.Length)

                'update gui/////////////////////////////////

                Dim percDone As Double = (Fs.Length - total_bytes_remaining) / Fs.Length * 100

                Dim perDoneOverall As Double = ((Fs.Length - total_bytes_remaining + OverallCurrentSize) / OverallTotSize) * 100
                ' The callback result is not checked here, so a string upload runs to its end.
                UpdateProgress(UpdateProgessCallback, filename, percDone, perDoneOverall, ProgressCode.InProgress)

            Next i

            'clean
            Fs.Close()

            'read server messages
            Dim bytes_read As Integer
            'Declare buffer for incoming data
            Dim Incomingdata(1024) As Byte
            ' Reply handling is the same as in SendTCP: wait for the first reply, then read only
            ' buffered data.
            Do
                bytes_read = objNetStream.Read(Incomingdata, 0, Incomingdata.Length)

                If bytes_read > 0 Then
                    Dim s As String = System.Text.Encoding.ASCII.GetString(Incomingdata, 0, bytes_read)
                    If s.Contains("error") Then
                        success = False
                        errorMessage = s
                    End If

                End If

            Loop While objNetStream.DataAvailable 'Loop until no more data

        Catch ex As Exception
            success = False
            errorMessage = String.Format("error sending file {0} : {1}", DestFileName, ex.Message)

        Finally
            If Not IsNothing(objNetStream) Then
                objNetStream.Close()
            End If
            If Not IsNothing(objClient) Then
                objClient.Close()
            End If
        End Try

        Return success

    End Function


    'call back to start a new upload on the status form
    Private Sub StartUpload(ByVal StartUploadCallback As SendFileStartUploadDelegate, ByVal CurrentFile As String)

        ' This is called only after SEND_FILE returned OK, once per file.
        If Not IsNothing(StartUploadCallback) Then
            StartUploadCallback(CurrentFile)
        End If
    End Sub


    ''' <summary>
    ''' Convert an URL path into local path
    ''' </summary>
    ''' <param name="filePath"></param>
    ''' <returns>Return a local path of blank if failure</returns>
    ''' <remarks></remarks>
    Private Shared Function ConvertToLocalPath(ByVal filePath As String) As String
        Dim uri As Uri = Nothing
        If System.Uri.TryCreate(filePath, UriKind.Absolute, uri) Then
            Return uri.LocalPath
        Else
            Return String.Empty
        End If
    End Function


End Class
