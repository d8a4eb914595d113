''' <summary>
''' Holds one button configuration: a name, a list of per-button entries and one idle-loop entry,
''' and round-trips the whole object through XML with XmlSerializer. Entries keep their source type
''' as a string, and the class maps it to an enum on request; anything unrecognised maps to unknown.
''' Shared helpers split display strings into their parts and build them back. Tuner strings look
''' like "channel, N seconds" or "channel, play always", and playlist-layout strings look like
''' "playlist+layout, Ns timeout".
''' </summary>
Public Class MP500ButtonConfiguration
    Private m_Name As String = ""
    ''' <summary>
    ''' Starts as an empty list rather than Nothing, so Count checks work on a freshly built
    ''' configuration.
    ''' </summary>
    Private m_ButtonList As New List(Of MP500SingleButtonConfig)

    ''' <summary>
    ''' Created up front so IdleLoopSourceType can read SourceType on a new object without a null
    ''' check.
    ''' </summary>
    Private m_IdleLoop As New MP500IdleLoopConfig

    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            m_Name = value
        End Set
    End Property

    ''' <summary>
    ''' The getter hands out the live list, so callers who add or edit entries change this
    ''' configuration directly.
    ''' </summary>
    Public Property ButtonConfigurationList() As List(Of MP500SingleButtonConfig)
        Get
            Return m_ButtonList
        End Get
        Set(ByVal value As List(Of MP500SingleButtonConfig))
            m_ButtonList = value
        End Set
    End Property

    Public Property IdleLoopConfiguration() As MP500IdleLoopConfig
        Get
            Return m_IdleLoop
        End Get
        Set(ByVal value As MP500IdleLoopConfig)
            m_IdleLoop = value
        End Set
    End Property

    ''' <summary>
    ''' playlist_layout stands for the stored string "playlist+layout", because "+" cannot appear in
    ''' an identifier.
    ''' </summary>
    Public Enum MP500SourceTypes
        video
        playlist
        tuner
        unknown
        playlist_layout
    End Enum

    ''' <summary>
    ''' Only exact strings match. An index at or beyond Count returns unknown, for example index 3
    ''' when there are 3 buttons.
    ''' </summary>
    Public Function ButtonSourceType(ByVal ButtonIndex As Integer) As MP500SourceTypes
        If m_ButtonList.Count > ButtonIndex Then
            If (m_ButtonList(ButtonIndex).SourceType = "playlist") Then
                Return MP500SourceTypes.playlist
            ElseIf (m_ButtonList(ButtonIndex).SourceType = "video") Then
                Return MP500SourceTypes.video
            ElseIf (m_ButtonList(ButtonIndex).SourceType = "tuner") Then
                Return MP500SourceTypes.tuner
            ElseIf (m_ButtonList(ButtonIndex).SourceType = "playlist+layout") Then
                Return MP500SourceTypes.playlist_layout
            End If
        End If

        Return MP500SourceTypes.unknown
    End Function

    ''' <summary>
    ''' Applies the same string-to-enum mapping as ButtonSourceType, but to the single idle-loop
    ''' entry.
    ''' </summary>
    Public Function IdleLoopSourceType() As MP500SourceTypes
        If (m_IdleLoop.SourceType = "playlist") Then
            Return MP500SourceTypes.playlist
        ElseIf (m_IdleLoop.SourceType = "video") Then
            Return MP500SourceTypes.video
        ElseIf (m_IdleLoop.SourceType = "tuner") Then
            Return MP500SourceTypes.tuner
        ElseIf (m_IdleLoop.SourceType = "playlist+layout") Then
            Return MP500SourceTypes.playlist_layout
        End If

        Return MP500SourceTypes.unknown
    End Function


    ''' <summary>
    ''' Writes the name, every button entry and the idle loop as one XML document, building a new
    ''' serializer on each call.
    ''' </summary>
    Public Function Serialize() As String
        Dim s As New System.Xml.Serialization.XmlSerializer(GetType(MP500ButtonConfiguration))
        Dim sw As New System.IO.StringWriter

        s.Serialize(sw, Me)

        Return sw.ToString()
    End Function
    ''' <summary>
    ''' Any deserialization failure, such as malformed XML, is swallowed and a default configuration
    ''' is returned, so bad input looks like an empty configuration.
    ''' </summary>
    Public Shared Function DeSerialize(ByVal xmlString As String) As MP500ButtonConfiguration
        Dim s As New System.Xml.Serialization.XmlSerializer(GetType(MP500ButtonConfiguration))
        Dim sr As New System.IO.StringReader(xmlString)
        Dim b As MP500ButtonConfiguration
        Try
            b = s.Deserialize(sr)
        Catch ex As Exception
            b = New MP500ButtonConfiguration
        End Try

        sr.Close()
        Return b
    End Function

    ''' <summary>
    ''' "5, 30 seconds" gives Channel "5", duration "30", playAlways False and returns True. "7,
    ''' play always" gives duration "0". Any comma count other than one returns False and leaves the
    ''' ByRef outputs untouched.
    ''' </summary>
    Public Shared Function ParseTunerString(ByVal tunerStr As String, ByRef Channel As String, ByRef duration As String, ByRef playAlways As Boolean) As Boolean
        Dim props() As String = tunerStr.Split(",")

        If props.Length = 2 Then
            Channel = props(0).Trim()
            If (props(1).Contains("play always")) Then
                playAlways = True
                duration = "0"

            Else
                Dim prop1Str As String = props(1).Trim()
                ' Only the " seconds" suffix is stripped, and duration stays an unchecked string.
                duration = prop1Str.Replace(" seconds", "")
                playAlways = False

            End If

            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Function MakeFriendlyTunerString(ByVal Channel As String, ByVal duration As String, ByVal playAlways As Boolean) As String
        If (playAlways = False) Then
            Return String.Format("{0}, {1} seconds", Channel, duration)
        Else
            Return String.Format("{0}, play always", Channel)
        End If
    End Function


    ''' <summary>
    ''' The outputs are reset first, so every path leaves them defined. "Main+Wide, 15s timeout"
    ''' gives "Main", "Wide", 15 and True.
    ''' </summary>
    Public Shared Function ParsePlaylistLayoutString(ByVal inputString As String, ByRef plName As String, ByRef layoutName As String, ByRef timeout As Integer) As Boolean
        layoutName = ""
        plName = ""
        timeout = 0
        Dim props() = inputString.Split(",")
        If (props.Length = 2) Then
            If (props(0).Length) Then
                ' Parts after the second "+" are ignored, so "A+B+C" gives "A" and "B".
                Dim plstrs = props(0).Split("+")
                If plstrs.Length > 0 Then
                    plName = plstrs(0)
                End If

                If plstrs.Length > 1 Then
                    layoutName = plstrs(1)
                End If
            End If


            Dim prop1Str As String = props(1).Trim()
            ' The timeout is cut at the first "s" after position 0, so "15s timeout" becomes "15".
            ' With no such "s", or if parsing fails, timeout stays 0, yet the function still
            ' returns True.
            Dim secondsIndex = prop1Str.IndexOf("s"c)
            If (secondsIndex > 0) Then
                prop1Str = prop1Str.Remove(secondsIndex)
                Integer.TryParse(prop1Str, timeout)
            End If

            Return True
        Else
            ' A string without a comma, such as "Main+Wide", still fills in the names but returns
            ' False.
            If props.Length = 1 Then
                If Not props(0).Length = 0 Then
                    Dim plstrs = props(0).Split("+")
                    If plstrs.Length > 0 Then
                        plName = plstrs(0)
                    End If

                    If plstrs.Length > 1 Then
                        layoutName = plstrs(1)
                    End If
                End If
            End If

            Return False
        End If
    End Function

    ''' <summary>
    ''' A zero timeout drops the suffix, producing a comma-free string that
    ''' ParsePlaylistLayoutString parses into names while returning False.
    ''' </summary>
    Public Shared Function MakeFriendlyPlaylistLayoutString(ByVal playlistName As String, ByVal layoutName As String, ByVal timeout As Integer) As String
        If timeout <> 0 Then
            Return String.Format("{0}+{1}, {2}s timeout", playlistName, layoutName, timeout.ToString())
        Else
            Return String.Format("{0}+{1}", playlistName, layoutName)
        End If
    End Function


End Class

''' <summary>
''' XmlSerializer writes these public fields. SourceType is expected to hold one of the strings
''' mapped by IdleLoopSourceType.
''' </summary>
Public Class MP500IdleLoopConfig
    Public Enabled As Boolean = False
    Public SourceType As String = ""
    Public SourceValue As String = ""
    Public PlayMode As String = ""
    Public LedMode As String = ""
End Class

''' <summary>
''' Has the same fields as the idle-loop entry plus TransitionDef and LayoutDuration.
''' ButtonSourceType maps its SourceType.
''' </summary>
Public Class MP500SingleButtonConfig
    Public Enabled As Boolean = False
    Public SourceType As String = ""
    Public SourceValue As String = ""
    Public PlayMode As String = ""
    Public LedMode As String = ""
    Public TransitionDef As String = ""
    Public LayoutDuration As String = ""
End Class
