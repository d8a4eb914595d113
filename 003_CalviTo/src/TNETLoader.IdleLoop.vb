' Runs a background idle loop that polls one media player at a time with a STATUS command and
' reports each result as an idle status event. An optional hot player gets every other poll slot.
' The loop keeps its cursor, counters and hot-player index in m_IdleStateData and touches them
' only while holding IdleLoopLock. When m_bExitIdleLoop becomes nonzero the loop ends and signals
' IdleLoopCompleteEvent. RaiseTLEvent is how these members notify listeners, and it clears the
' busy flag when the loader thread reports a finished operation. Other members build player
' playlist text, map resolution codes to pixel sizes, read embedded resources, delete files by
' wildcard and send STOP_ALL.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Timers
Imports System.Net.Mail
Imports CCMServerLib
Imports System.Management
Imports System.Runtime.InteropServices
Imports System.Deployment
Imports CLAppUpdate
Imports System.Deployment.Application
Imports LayoutLib
Imports CelabsAPI
Imports Newtonsoft.Json.Linq

Partial Public Class TNETLoader

#Region "TLEvents"
  ''' <summary>
  ''' Wraps every notification in a TLEventObj stamped with local time. The busy flag is cleared
  ''' only for ETOperationComplete raised on m_threadBGLoader; completions raised from any other
  ''' thread leave m_bBusy untouched.
  ''' </summary>
  Private Sub RaiseTLEvent(et As TLEventType, po As PlayerObj, msg As String, Optional EventData As Object = Nothing)
    ' A command's completion ends its busy state first, so a handler may start the next command.
    If et = TLEventType.ETOperationComplete AndAlso Threading.Thread.CurrentThread Is m_threadBGLoader Then Threading.Interlocked.Exchange(m_bBusy, 0)
    ' A Nothing player still produces an event: IP, name and MAC become empty strings while Player
    ' itself stays Nothing.
    RaiseEvent TLEvent(New TLEventObj With {.TimeStamp = Now, .EventType = et,
                            .EventTypeData = EventData,
                            .PlayerIP = If(IsNothing(po), "", po.IPAddress),
                            .PlayerName = If(IsNothing(po), "", po.PlayerName),
                            .PlayerMACAddress = If(IsNothing(po), "", po.MACAddress),
                            .Player = po, .Message = msg})
  End Sub

  ''' <summary>
  ''' Removes exactly one pair of surrounding double quotes and nothing else. For example "abc" in
  ''' quotes becomes abc, while a value quoted only on one side is returned unchanged.
  ''' </summary>
  Private Function SNMPDeQuote(snmpResult As String) As String
    If (snmpResult.StartsWith("""")) And (snmpResult.EndsWith("""")) Then
      Return snmpResult.Substring(1, snmpResult.Length - 2)
    Else
      Return snmpResult
    End If
  End Function

#End Region

  Private Sub RunSetResolution(RD As ResolutionData)

  End Sub

  ''' <summary>
  ''' The hot player is not changed here: the IP is queued as a SET_HOT_PLAYER command through
  ''' PushCommand and is applied when that command is processed.
  ''' </summary>
  Public Sub SetIdleHotPlayer(IPAddress As String)
    PushCommand("SET_HOT_PLAYER", IPAddress)
  End Sub

  ''' <summary>
  ''' Compares IPs as exact strings and keeps the first match, so with duplicate IPs the earlier
  ''' player wins. No match leaves HotPlayerIndex at -1, which turns off the hot-player alternation
  ''' in NewRunIdleLoop.
  ''' </summary>
  Private Sub InternalSetIdleStateHotPlayer(Ip As String)
    m_IdleStateData.HotPlayerIndex = -1
    Dim i As Integer = 0
    For Each p As PlayerObj In m_IdleStateData.players
      If p.IPAddress = Ip Then
        m_IdleStateData.HotPlayerIndex = i
        Exit Sub
      End If
      i += 1
    Next
  End Sub

  ''' <summary>
  ''' Thread.Interrupt makes the loader thread throw ThreadInterruptedException the next time it
  ''' blocks in Sleep, Wait or Join. If it is running it continues until then.
  ''' </summary>
  Private Sub WakeUp_DONOTCALL()
    m_threadBGLoader.Interrupt()
  End Sub

  ''' <summary>
  ''' Renders the text in 24-pixel bold Arial, white on a black 800x600 bitmap, starting at the
  ''' top-left corner. Text wider or taller than the bitmap is clipped. The caller owns the returned
  ''' bitmap and must dispose it.
  ''' </summary>
  Private Function CreateBitmapImage(ByVal sImageText As String) As Bitmap
    ' The 1x1 bitmap exists only so Graphics.FromImage has a surface to measure text on.
    Dim objBmpImage As Bitmap = New Bitmap(1, 1)

    Dim intWidth As Int32 = 0
    Dim intHeight As Int32 = 0

    ' Create the Font object for the image text drawing.
    Dim objFont As Font = New Font("Arial", 24, FontStyle.Bold, GraphicsUnit.Pixel)

    ' Create a graphics object to measure the text's width and height.
    Dim objGraphics As Graphics = Graphics.FromImage(objBmpImage)

    intWidth = CType(objGraphics.MeasureString(sImageText, objFont).Width, Int32)
    intHeight = CType(objGraphics.MeasureString(sImageText, objFont).Height, Int32)

    ' Create the bmpImage again at 800 x 600.
    Dim objTmpImage As Bitmap = objBmpImage
    ' The Bitmap(image, width, height) constructor scales the 1x1 image up to 800x600. Its content
    ' does not matter because Clear paints it black below.
    objBmpImage = New Bitmap(objTmpImage, 800, 600)
    objGraphics.Dispose()
    ' The scaled copy is independent of the source, so the temporary bitmap and its Graphics can
    ' be released here.
    objTmpImage.Dispose()

    ' Add the colors to the new bitmap.
    objGraphics = Graphics.FromImage(objBmpImage)

    ' Set Background color
    objGraphics.Clear(Color.Black)
    objGraphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
    objGraphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
    Using objBrush As New SolidBrush(Color.White)
      objGraphics.DrawString(sImageText, objFont, objBrush, 0, 0)
    End Using

    objGraphics.Flush()
    objGraphics.Dispose()
    objFont.Dispose()

    Return (objBmpImage)

  End Function

  Private Sub run_quick_delete_files(obj As args_quick_delete_files)
    run_quick_delete_files_Android(obj)
  End Sub


  ''' <summary>
  ''' Wakes about once a second, and pingTimeCounter counts down the ticks between polls. For
  ''' example, with pingTime = 2 one player is polled every third tick. With a hot player set, polls
  ''' alternate between the rotation and the hot player. With 4 players, hot index 2 and cursor 0,
  ''' the order is 0,2,1,2,3,2,0,2. The cursor only advances after a hot poll and skips the hot
  ''' index.
  ''' </summary>
  Private Sub NewRunIdleLoop()
    ' Tasks that the idle loop does:
    ' a. Get the status of a particular player each time we loop through players and raise a status event.
    '    If the player does not answer, raise a status event with 'player state' no comm for the player.
    ' b. Look at the HotPlayer index and if set make sure to check that player ASAP.
    ' c. Ping each player only once every 'pingTime' loops. Set the counter member variable 'pingTimeCounter' after each
    '    player status update.
    While True
      ' run about once every 1000 ms
      System.Threading.Thread.Sleep(1000)
      ' The lock stays held across the network round trip, so any code waiting on IdleLoopLock
      ' blocks until the STATUS reply arrives or fails.
      SyncLock (IdleLoopLock)
        ' The stop request is checked only after the sleep, so the loop can take up to about a
        ' second to notice it.
        If System.Threading.Interlocked.Read(m_bExitIdleLoop) Then
          Exit While
        End If
        ' A nonzero counter means this tick is spent waiting. Zero means this tick polls one
        ' player.
        If m_IdleStateData.pingTimeCounter = 0 Then
          Dim idx      As Integer = m_IdleStateData.currentPlayerIndex
          ' bCheckHotPlayer flips on every poll slot. When it is found set, this slot goes to the
          ' hot player; otherwise the rotation player is polled and the flag is set for next time.
          If m_IdleStateData.HotPlayerIndex <> -1 Then
            If m_IdleStateData.bCheckHotPlayer Then
              'next time go back to the normal order of checking stuff
              m_IdleStateData.bCheckHotPlayer = False
              idx = m_IdleStateData.HotPlayerIndex
            Else
              'next time check the Hot Player
              m_IdleStateData.bCheckHotPlayer = True


            End If
          Else
            'just to be sure
            m_IdleStateData.bCheckHotPlayer = False
          End If
          ' Guards against a cursor or hot index that is past the end of the list, which happens
          ' when the list is empty or has shrunk. Such a slot polls nobody but still resets the
          ' counter below.
          If idx < m_IdleStateData.players.Count Then
            Dim p As PlayerObj = m_IdleStateData.players.Item(idx)
            Dim idleStatus As New IdleStatus
            If 1 Then

              ' This sends the STATUS command to the player and gets the reply.
              Dim replyStr    As String = ""
              Dim errMsg      As String = ""
              Dim cmdStr      As String

              cmdStr = MP80Command.Format(p, "STATUS")

              ' Note: Use MP80Command.Format() for all commands to ensure all commands are formatted the same way

              If Not XAPPManagerComm.SendCommand(p.IPAddress, cmdStr, replyStr, errMsg, MP700DEF.XMPORT) Then
                ' A failed send is reported as PSNoComm rather than raised as an error, so the
                ' loop keeps running.
                idleStatus.PlayerState = TLPlayerState.PSNoComm
                RaiseIdleLoopStatus(p, idleStatus)
              Else
                ' Note:  Raising events with an event data object is probably best practice

                Dim replyAPB As AndroidPlaybackState =
                      AndroidPlaybackState.createFromString(replyStr)

                ' we need to get the player status and determine if anything is playing
                If Not IsNothing(replyAPB) Then
                  ' anything video or browser playing?

                  'video playing?
                  Select Case replyAPB.videoState
                    ' videoState values 1 and 3 both count as playing video. Any other value falls
                    ' through to the website check.
                    Case 1, 3
                      idleStatus.VideoPlaying = True
                      Try
                        ' Only the file name is kept. Path.GetFileName throws ArgumentException on
                        ' illegal path characters in .NET Framework, which is why the placeholder
                        ' text exists.
                        idleStatus.VideoFile = Path.GetFileName(replyAPB.videoItem)
                      Catch ex As System.ArgumentException
                        idleStatus.VideoFile = "<invalid character in filename>"
                      End Try
                    Case Else
                      ' Check for website
                      If (replyAPB.websiteTopState = 1) Then
                        idleStatus.VideoPlaying = True
                        ' A top-layer website is reported through the video fields with a
                        ' "website: " prefix, so it also makes the player state PSVideoOn.
                        idleStatus.VideoFile = "website: " & replyAPB.websiteTopName
                      End If
                  End Select

                  'browser playing?
                  Select Case replyAPB.webBaseState
                    Case 1, 3
                      idleStatus.BrowserPlaying = True
                      Try
                        idleStatus.BrowserURL = Path.GetFileName(replyAPB.webBaseItem)
                      Catch ex As System.ArgumentException
                        idleStatus.BrowserURL = "<invalid character in filename>"
                      End Try
                  End Select

                  ' any video or browser going?
                  If idleStatus.BrowserPlaying Or idleStatus.VideoPlaying Then
                    idleStatus.PlayerState = TLPlayerState.PSVideoOn
                  Else
                    idleStatus.PlayerState = TLPlayerState.PSVideoOff
                  End If


                  ' Schedule, layout and playlist names are copied whether or not anything is
                  ' playing.
                  idleStatus.Schedule = replyAPB.ScheduleName
                  idleStatus.ScheduleLayout = replyAPB.ScheduleLayoutName
                  idleStatus.SchedulePL = replyAPB.SchedulePlaylistName


                  RaiseIdleLoopStatus(p, idleStatus)
                Else
                  ' Data was null...
                  idleStatus.PlayerState = TLPlayerState.PSNoComm
                  RaiseIdleLoopStatus(p, idleStatus)
                End If
              End If

            Else
              idleStatus.PlayerState = TLPlayerState.PSNoComm
              RaiseIdleLoopStatus(p, idleStatus)
            End If
          End If
          ' The counter restarts after every poll slot, including slots that polled nobody.
          m_IdleStateData.pingTimeCounter = m_IdleStateData.pingTime
          'also move to the next player here if we are not checking the HotPlayer
          If m_IdleStateData.bCheckHotPlayer = False Then
            ' The cursor wraps to 0 at the end of the list. If it then lands on the hot index it
            ' steps once more, because the hot player already gets its own alternate slots.
            m_IdleStateData.currentPlayerIndex += 1
            If m_IdleStateData.currentPlayerIndex >= m_IdleStateData.players.Count Then
              m_IdleStateData.currentPlayerIndex = 0
            End If
            If m_IdleStateData.currentPlayerIndex = m_IdleStateData.HotPlayerIndex Then
              m_IdleStateData.currentPlayerIndex += 1
              If m_IdleStateData.currentPlayerIndex >= m_IdleStateData.players.Count Then
                m_IdleStateData.currentPlayerIndex = 0
              End If
            End If
          End If
        Else
          m_IdleStateData.pingTimeCounter -= 1
        End If
      End SyncLock

    End While
    ' Signalled once the loop has left the While, so a thread waiting on this event knows no
    ' further status events will come from it.
    IdleLoopCompleteEvent.Set()

  End Sub

  ''' <summary>
  ''' Records the message as "PlayerName: message" in the caller's list and raises ETError. Both p
  ''' and elist must be non-null, since PlayerName is read and Add is called directly.
  ''' </summary>
  Private Sub RaiseTLErrorEvent(p As PlayerObj, errmsg As String, ByRef elist As List(Of String))
    elist.Add(p.PlayerName + ": " + errmsg)
    RaiseTLEvent(TLEventType.ETError, p, errmsg, Nothing)
  End Sub

  Private Sub RaiseET_command_progress(progress As Integer, max_progress As Integer)
    ' The division is done in floating point and then CInt rounds half to even. For example,
    ' progress 1 of 8 gives 12.5, which rounds to 12, and 2 of 3 gives 66.67, which rounds to 67.
    Dim pct As Integer = CInt(progress * 100 / max_progress)
    Dim configError As New ed_command_progress With {.progressPercent = pct}
    RaiseTLEvent(TLEventType.ET_command_progress, Nothing, "progress", configError)
  End Sub

  ''' <summary>
  ''' Builds INI-style playlist text. For example, one image C:\m\a.jpg with duration 10 at 0,0
  ''' sized 100x100 with looping gives [Control], PlaylistVersion=2.0, [List], then "ENTRY1 =
  ''' PICTURE, a.jpg, xleft=0, yupper=0, xsize=100, ysize=100, duration=10", then ENTRY2 = LOOP.
  ''' Position and size are Bytes, so they range from 0 to 255.
  ''' </summary>
  Public Shared Function MakeTNETPlayList(ByVal plo As PlayListObj, ByVal leftX As Byte, ByVal topY As Byte, ByVal width As Byte, ByVal height As Byte, bDoNotLoop As Boolean, PLName As String) As String
    MakeTNETPlayList = ""
    Dim newPlaylist As String = ""
    newPlaylist = "[Control]" & vbCrLf
    newPlaylist += "PlaylistVersion=2.0" & vbCrLf
    ' An empty name leaves out the NAME line entirely.
    If PLName.Length <> 0 Then
      newPlaylist += "NAME=" & PLName & vbCrLf
    End If

    newPlaylist += "[List]" & vbCrLf
    ' Entries are numbered from 1 in list order. The counter advances for every item, including
    ' types that emit no line, so such items leave a gap in the numbering.
    Dim i As Integer = 1
    For Each p As PlaylistItem In plo.PlayList
      ' Only the file name reaches the player, so media files must sit where the player looks for
      ' bare names. Stream and browser entries use channelData instead.
      Dim fname As String = Path.GetFileName(p.FileName)
      If p.Type = PlaylistItem.PlaylistItemType.pliImage Then
        newPlaylist += "ENTRY" & i & " = PICTURE, " & fname
        newPlaylist += ", xleft=" & leftX
        newPlaylist += ", yupper=" & topY
        newPlaylist += ", xsize=" & width
        newPlaylist += ", ysize=" & height
        ' A duration of zero or less leaves out the duration field. Video and audio entries never
        ' carry one.
        If p.Duration > 0 Then
          newPlaylist += ", duration=" & p.Duration & vbCrLf
        Else
          newPlaylist += vbCrLf
        End If
      ElseIf p.Type = PlaylistItem.PlaylistItemType.pliVideo Then
        newPlaylist += "ENTRY" & i & " = VIDEO, " & fname
        newPlaylist += ", xleft=" & leftX
        newPlaylist += ", yupper=" & topY
        newPlaylist += ", xsize=" & width
        newPlaylist += ", ysize=" & height & vbCrLf
      ElseIf p.Type = PlaylistItem.PlaylistItemType.pliMusic Then
        newPlaylist += "ENTRY" & i & " = AUDIO, " & fname
        newPlaylist += ", xleft=" & leftX
        newPlaylist += ", yupper=" & topY
        newPlaylist += ", xsize=" & width
        newPlaylist += ", ysize=" & height & vbCrLf
      ElseIf p.Type = PlaylistItem.PlaylistItemType.pliChannelTuner Then
        ' Format is tuner://<channelNumber>
        newPlaylist += "ENTRY" & i & " = STREAM, tuner://" & p.channelData
        newPlaylist += ", xleft=" & leftX
        newPlaylist += ", yupper=" & topY
        newPlaylist += ", xsize=" & width
        newPlaylist += ", ysize=" & height
        If p.Duration > 0 Then
          newPlaylist += ", duration=" & p.Duration & vbCrLf
        Else
          newPlaylist += vbCrLf
        End If

      ElseIf p.Type = PlaylistItem.PlaylistItemType.pliChannelStream Then
        ' Format is <url>
        newPlaylist += "ENTRY" & i & " = STREAM, " & p.channelData
        newPlaylist += ", xleft=" & leftX
        newPlaylist += ", yupper=" & topY
        newPlaylist += ", xsize=" & width
        newPlaylist += ", ysize=" & height

        If p.Duration > 0 Then
          newPlaylist += ", duration=" & p.Duration & vbCrLf
        Else
          newPlaylist += vbCrLf
        End If

      ElseIf p.Type = PlaylistItem.PlaylistItemType.pliChannelBrowser Then
        ' Format is <url>, name=<name>, duration=<seconds>
        newPlaylist += "ENTRY" & i & " = BROWSER, " & p.channelData

        ' And position information
        newPlaylist += ", xleft=" & leftX
        newPlaylist += ", yupper=" & topY
        newPlaylist += ", xsize=" & width
        newPlaylist += ", ysize=" & height

        ' Display Name
        newPlaylist += ", name=" & p.FileName

        If p.Duration > 0 Then
          newPlaylist += ", duration=" & p.Duration & vbCrLf
        Else
          newPlaylist += vbCrLf
        End If


      End If
      i += 1
    Next
    ' The LOOP marker takes the next entry number after the items, for example ENTRY3 after two
    ' items.
    If bDoNotLoop = False Then
      newPlaylist += "ENTRY" & i & " = LOOP" & vbCrLf
    End If

    Return (newPlaylist)
  End Function
  ''' <summary>
  ''' Deletes matching files in the top directory only, not in subfolders. A bad or missing
  ''' directory returns silently, and a file that cannot be deleted is skipped while the rest are
  ''' still tried.
  ''' </summary>
  Private Sub DirectoryDelete(DestPath As String, wildcard As String)
    Dim F As String()
    Try
      F = Directory.GetFiles(DestPath, wildcard)
    Catch ex As Exception
      Return
    End Try
    For Each fileName As String In F
      Try
        File.Delete(fileName)
      Catch ex As Exception
      End Try
    Next
  End Sub

  Private Sub run_get_time(args As args_get_time)
  End Sub

  Private Sub run_show_identify_screen(obj As args_show_identify_screen)
  End Sub
  ''' <summary>
  ''' Matches any manifest resource whose name contains FileName, using a case-sensitive substring
  ''' test. For example, a.txt matches both Proj.a.txt and Proj.data.a.txt, and the first one
  ''' enumerated wins. The result is "" when nothing matches, and ErrInfo is set only when reading
  ''' fails, so a caller cannot tell a missing resource from an empty one.
  ''' </summary>
  Private Function GetEmbeddedFile(FileName As String, Optional ByRef ErrInfo As String = "") As String
    Dim assembly As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
    'load the text file from embedded resources
    Dim str As String = ""
    For Each strs As String In assembly.GetManifestResourceNames
      If strs.IndexOf(FileName) > -1 Then
        Try
          Dim sr As System.IO.StreamReader = New System.IO.StreamReader(assembly.GetManifestResourceStream(strs))
          str = sr.ReadToEnd
          sr.Close()
          Return (str)
        Catch ex As Exception
          ErrInfo = ex.Message
          Return ("")
        End Try

      End If
    Next
    Return ("")
  End Function

  ''' <summary>
  ''' Maps codes 0 to 68 to fixed pixel sizes, and many codes share the same size. Any other code,
  ''' including negatives, falls back to the initial 1920x1080. For example, 5 gives 800x600 and 99
  ''' gives 1920x1080.
  ''' </summary>
  Private Function ConvertResToXY(res As Integer) As Size
    Dim retSize As New Size(1920, 1080)
    Select Case res
      Case 0
        retSize.Width = 1600
        retSize.Height = 1200
      Case 1
        retSize.Width = 1360
        retSize.Height = 768
      Case 2
        retSize.Width = 1280
        retSize.Height = 1024
      Case 3
        retSize.Width = 1280
        retSize.Height = 768
      Case 4
        retSize.Width = 1024
        retSize.Height = 768
      Case 5
        retSize.Width = 800
        retSize.Height = 600
      Case 6
        retSize.Width = 1920
        retSize.Height = 1080
      Case 7
        retSize.Width = 1920
        retSize.Height = 1080
      Case 8
        retSize.Width = 1920
        retSize.Height = 1080
      Case 9
        retSize.Width = 1920
        retSize.Height = 1080
      Case 10
        retSize.Width = 1280
        retSize.Height = 720
      Case 11
        retSize.Width = 854
        retSize.Height = 480
      Case 12
        retSize.Width = 854
        retSize.Height = 480
      Case 13
        retSize.Width = 1280
        retSize.Height = 720
      Case 14
        retSize.Width = 720
        retSize.Height = 576
      Case 15
        retSize.Width = 640
        retSize.Height = 480
      Case 16
        retSize.Width = 640
        retSize.Height = 480
      Case 17
        retSize.Width = 854
        retSize.Height = 480
      Case 18
        retSize.Width = 1280
        retSize.Height = 720
      Case 19
        retSize.Width = 1920
        retSize.Height = 1080
      Case 20
        retSize.Width = 800
        retSize.Height = 600
      Case 21
        retSize.Width = 1024
        retSize.Height = 768
      Case 22
        retSize.Width = 1280
        retSize.Height = 768
      Case 23
        retSize.Width = 1280
        retSize.Height = 1024
      Case 24
        retSize.Width = 1360
        retSize.Height = 768
      Case 25
        retSize.Width = 1600
        retSize.Height = 1200
      Case 26
        retSize.Width = 2880
        retSize.Height = 240
      Case 27
        retSize.Width = 1440
        retSize.Height = 480
      Case 28
        retSize.Width = 1440
        retSize.Height = 480
      Case 29
        retSize.Width = 1920
        retSize.Height = 1080
      Case 30
        retSize.Width = 720
        retSize.Height = 288
      Case 31
        retSize.Width = 2880
        retSize.Height = 576
      Case 32
        retSize.Width = 2880
        retSize.Height = 288
      Case 33
        retSize.Width = 1440
        retSize.Height = 576
      Case 34
        retSize.Width = 1920
        retSize.Height = 1080
      Case 35
        retSize.Width = 1920
        retSize.Height = 1080
      Case 36
        retSize.Width = 1920
        retSize.Height = 1080
      Case 37
        retSize.Width = 1920
        retSize.Height = 1080
      Case 38
        retSize.Width = 1920
        retSize.Height = 1080
      Case 39
        retSize.Width = 1920
        retSize.Height = 1080
      Case 40
        retSize.Width = 2880
        retSize.Height = 480
      Case 41
        retSize.Width = 2880
        retSize.Height = 480
      Case 42
        retSize.Width = 2880
        retSize.Height = 576
      Case 43
        retSize.Width = 1920
        retSize.Height = 1080
      Case 44
        retSize.Width = 1920
        retSize.Height = 1080
      Case 45
        retSize.Width = 1280
        retSize.Height = 720
      Case 46
        retSize.Width = 720
        retSize.Height = 576
      Case 47
        retSize.Width = 720
        retSize.Height = 576
      Case 48
        retSize.Width = 1920
        retSize.Height = 1080
      Case 49
        retSize.Width = 1920
        retSize.Height = 1080
      Case 50
        retSize.Width = 1920
        retSize.Height = 1080
      Case 51
        retSize.Width = 1920
        retSize.Height = 1080
      Case 52
        retSize.Width = 1280
        retSize.Height = 720
      Case 53
        retSize.Width = 854
        retSize.Height = 480
      Case 54
        retSize.Width = 854
        retSize.Height = 480
      Case 55
        retSize.Width = 1280
        retSize.Height = 720
      Case 56
        retSize.Width = 1280
        retSize.Height = 720
      Case 57
        retSize.Width = 854
        retSize.Height = 480
      Case 58
        retSize.Width = 854
        retSize.Height = 480
      Case 59
        retSize.Width = 854
        retSize.Height = 480
      Case 60
        retSize.Width = 1920
        retSize.Height = 1080
      Case 61
        retSize.Width = 1920
        retSize.Height = 1080
      Case 62
        retSize.Width = 1280
        retSize.Height = 720
      Case 63
        retSize.Width = 720
        retSize.Height = 576
      Case 64
        retSize.Width = 720
        retSize.Height = 288
      Case 65
        retSize.Width = 2880
        retSize.Height = 576
      Case 66
        retSize.Width = 2880
        retSize.Height = 288
      Case 67
        retSize.Width = 1440
        retSize.Height = 576
      Case 68
        retSize.Width = 640
        retSize.Height = 480
    End Select
    Return (retSize)
  End Function
  Private Sub TimerHandler(sender As Object,
                           e As ElapsedEventArgs)
    ' Runs on the timer's thread and only sets the flag. Clearing ProgressTimerElapsed is left to
    ' whoever reads it.
    System.Threading.Interlocked.Exchange(ProgressTimerElapsed, True)
  End Sub

  Private Sub run_load_play_700(obj As args_load_play)
    Dim qsp_players As List(Of PlayerObj) = obj.players
    run_load_play_Android(obj)
  End Sub
  Private Sub run_set_time(args As args_set_time)
  End Sub

  Private Sub run_smart_get_files_700(obj As args_smart_get_files)
    run_smart_get_files_Android(obj)
  End Sub
  ''' <summary>
  ''' Reports progress only at multiples of 10 that differ from the last report. For example, 512 of
  ''' 1024 bytes gives 50. A percentage skipped between two reads, such as going from 8 to 13, is
  ''' never reported.
  ''' </summary>
  Public Sub pStream_BytesRead(sender As Object, Args As TALNENIX.ProgressStreamReportEventArgs)
    ' The Static value persists across calls on this instance, so it carries over from one
    ' download to the next. A new download is still reported at 0 unless the previous report was
    ' also 0.
    Static percentage As Integer
    Dim cCurrent As Integer = Convert.ToInt16((CDbl(Args.StreamPosition) / CDbl(Args.StreamLength)) * 100)
    If cCurrent Mod 10 = 0 Then
      If cCurrent <> percentage Then
        Dim labelText As String = "download in progress"
        Dim ProgressData As New ProgressCounterData(Args.StreamPosition, cCurrent)
        RaiseTLEvent(TLEventType.ETProgressCounter, Nothing, labelText, ProgressData)
        percentage = cCurrent
      End If
    End If
  End Sub
  ''' <summary>
  ''' Expects exactly four non-empty star-separated fields and ignores the first. For example,
  ''' Main*Week*PL1*L1 gives schedule Week, playlist PL1 and layout L1. Because empty fields are
  ''' dropped, Main**PL1*L1 has only three fields and all outputs are cleared.
  ''' </summary>
  Private Sub ParseSchedulerName(plNameField As String, ByRef sched As String, ByRef pl As String, ByRef layout As String)
    Dim retFields As String() = plNameField.Split(New Char() {"*"c}, StringSplitOptions.RemoveEmptyEntries)
    If retFields.Count <> 4 Then
      sched = ""
      pl = ""
      layout = ""
      Exit Sub
    End If
    ' Format is <name>*<schedule>*<playlist>*<layout>
    sched = retFields(1)
    pl = retFields(2)
    layout = retFields(3)
  End Sub
  ''' <summary>
  ''' Succeeds only when the send works and the reply is exactly OK, compared case-sensitively with
  ''' no trimming. On any failure the generic message replaces whatever SendCommand put into ErrMsg.
  ''' </summary>
  Private Function StopAll(p As PlayerObj, ByRef ErrMsg As String) As Boolean
    Dim replyStr As String = ""
    Dim cmdStr As String
    cmdStr = MP80Command.Format(p, "STOP_ALL")
    If XAPPManagerComm.SendCommand(p.IPAddress, cmdStr, replyStr, ErrMsg, MP700DEF.XMPORT) = False Then
      ErrMsg = "error stopping playback"
      Return (False)
    Else
      If replyStr <> "OK" Then
        ErrMsg = "error stopping playback"
        Return (False)
      End If
    End If
    Return (True)
  End Function
End Class
