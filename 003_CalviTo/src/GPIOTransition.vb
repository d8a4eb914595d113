''' <summary>
''' One transition's settings. Fields not supplied by the parser keep the defaults set below.
''' </summary>
Public Class GPIOTransition

    Public Const TRANSITION_TYPE_NONE As String = "none"
    Public Const TRANSITION_TYPE_FADE As String = "fade"
    Public Const TRANSITION_TYPE_SLIDE As String = "slide"

    Public Const MOTION_LEFT_TO_RIGHT As Integer = 0
    Public Const MOTION_RIGHT_TO_LEFT As Integer = 1
    Public Const MOTION_TOP_TO_BOTTOM As Integer = 2
    Public Const MOTION_BOTTOM_TO_TOP As Integer = 3

    ''' <summary>
    ''' Durations and pauses are in milliseconds. Only parseTransition clamps them to MIN..MAX; the
    ''' property setters and the seven-argument constructor store values as given.
    ''' </summary>
    Public Const DURATION_DEFAULT As Integer = 3500
    Public Const DURATION_MIN As Integer = 1500
    Public Const DURATION_MAX As Integer = 10000
    Public Const PAUSE_DEFAULT As Integer = 500
    Public Const PAUSE_MIN As Integer = 500
    Public Const PAUSE_MAX As Integer = 10000

    ''' <summary>
    ''' Stays False when the protected constructor is used, and when parsing fails.
    ''' </summary>
    Dim valid As Boolean = False

    Dim _TransitionType As String = GPIOTransition.TRANSITION_TYPE_NONE
    Dim _Duration As Integer = DURATION_DEFAULT
    Dim _BackColor As Integer = Color.Black.ToArgb
    Dim _Image As String = ""
    Dim _InMotion As Integer = GPIOTransition.MOTION_LEFT_TO_RIGHT
    Dim _OutMotion As Integer = GPIOTransition.MOTION_RIGHT_TO_LEFT
    Dim _PauseTime As Integer = PAUSE_DEFAULT

    ' create a transition object from a string format used in text files
    ' it is assumed the string format is correct. If any parameters are missing or invalid it will
    ' use a default value
    ' pass in a string in text file format:
    '  <transition type>,<duration (ms)>,<background color>,<image>,<entry Motion>,<exit Motion>,<pause time>
    '   for none <transition type>,<duration (ms)>,<background color>,<image>,<entry Motion>,<exit Motion>,<pause time>
    '   for fade <transition type>,<duration (ms)>,<background color>,<image>
    '   for slide  <transition type>,<duration (ms)>,<background color>,<image>,<entry Motion>,<exit Motion>
    Public Sub New(transitionString As String)

        ' On failure, fields already set during the parse keep those values and the rest keep
        ' their defaults.
        valid = parseTransition(transitionString)

    End Sub

    '
    '  <transition type>,<duration (ms)>,<background color>,<image>,<entry Motion>,<exit Motion>,<pause time>
    '  <transition type>,<duration (ms)>,<background color>,<image>, <motion>  (everything has a default)
    Public Sub New(ByVal transitionType As String, duration As Integer, ByVal color As Integer, ByVal image As String, inMotion As Integer, outMotion As Integer, pauseTime As Integer)
        valid = True
        Me.TransitionType = transitionType
        Me.Duration = duration
        Me.BackColor = color
        Me.Image = image
        Me.InMotion = inMotion
        Me.OutMotion = outMotion
        Me.PauseTime = pauseTime
    End Sub


    Protected Sub New()

    End Sub

    Public Function isValid() As Boolean
        Return valid
    End Function

    Property TransitionType As String
        Get
            Return _TransitionType
        End Get
        Set(value As String)
            _TransitionType = value
        End Set
    End Property

    Property Duration As Integer
        Get
            Return _Duration
        End Get
        Set(value As Integer)
            _Duration = value
        End Set
    End Property

    Property BackColor As Integer
        Get
            Return _BackColor
        End Get
        Set(value As Integer)
            _BackColor = value
        End Set
    End Property

    Property Image As String
        Get
            Return _Image
        End Get
        Set(value As String)
            _Image = value
        End Set
    End Property

    Property InMotion As Integer
        Get
            Return _InMotion
        End Get
        Set(value As Integer)
            _InMotion = value
        End Set
    End Property

    Property OutMotion As Integer
        Get
            Return _OutMotion
        End Get
        Set(value As Integer)
            _OutMotion = value
        End Set
    End Property

    Property PauseTime As Integer
        Get
            Return _PauseTime
        End Get
        Set(value As Integer)
            _PauseTime = value
        End Set
    End Property

    ' parse the transition string

    Private Function parseTransition(ByVal transitionString As String) As Boolean
        ' we will accept the following formats:
        '  <transition type>,<duration (ms)>,<background color>,<image>,<entry Motion>,<exit Motion>,<pause time>
        '   for none <transition type>,<duration (ms)>,<background color>,<image>,<entry Motion>,<exit Motion>,<pause time>
        '   for fade <transition type>,<duration (ms)>,<background color>,<image>
        '   for slide  <transition type>,<duration (ms)>,<background color>,<image>,<entry Motion>,<exit Motion>
        If transitionString.Length = 0 Then
            ' An empty string returns False. A Nothing argument throws at .Length.
            Return False
        End If

        ' Split on every comma, so a field cannot contain one: a comma in the image name shifts
        ' every later field by one.
        Dim part As String() = transitionString.Split(CChar(","))

        Dim validTypes As String() = {TRANSITION_TYPE_NONE, TRANSITION_TYPE_FADE, TRANSITION_TYPE_SLIDE}

        Dim validType = False

        ' first element is the type
        If part.Length > 0 Then
            Dim stringType As String = part(0).Trim()

            For index As Integer = 0 To validTypes.Length - 1 Step 1
                ' Case-insensitive match, stored lowercased: "FADE" becomes "fade".
                If (String.Compare(stringType, validTypes(index), True) = 0) Then
                    Me.TransitionType = validTypes(index).ToLower()
                    ' "none" succeeds at once, and all fields after the type are ignored.
                    If (Me.TransitionType = TRANSITION_TYPE_NONE) Then
                        Return True
                    End If
                    validType = True
                    Exit For
                End If
            Next

        Else
            Return False
        End If

        ' An unknown type returns False and TransitionType stays "none".
        If Not validType Then
            Return False
        End If

        ' remaining parameters depend on type

        For ctr As Integer = 1 To part.Length - 1 Step 1
            ' Each branch handles one field position. Fields after the seventh are ignored.
            Select Case (True)
                Case (ctr = 1)
                    Dim newDuration As Integer = Me.Duration
                    ' A failed TryParse sets newDuration to 0, not the old value. "abc" gives 0,
                    ' clamped to 1500, and "20000" clamps to 10000.
                    Integer.TryParse(part(ctr).Trim(), newDuration)
                    Me.Duration = newDuration
                    If Me.Duration < DURATION_MIN Then
                        Me.Duration = DURATION_MIN
                    ElseIf Me.Duration > DURATION_MAX Then
                        Me.Duration = DURATION_MAX
                    End If
                ' Text that is not a number keeps BackColor as it was.
                Case (ctr = 2)
                    ' color
                    Dim newBackColor As Integer
                    If Integer.TryParse(part(ctr).Trim(), newBackColor) Then
                        Me.BackColor = newBackColor
                    End If
                Case (ctr = 3)
                    Me.Image = part(ctr).Trim()
                Case (ctr = 4)
                    Dim newInMotion As Integer = Me.InMotion
                    ' A failed parse yields 0, which is in range, so bad text becomes
                    ' left-to-right instead of keeping the previous motion.
                    Integer.TryParse(part(ctr).Trim(), newInMotion)
                    If newInMotion >= MOTION_LEFT_TO_RIGHT AndAlso newInMotion <= MOTION_BOTTOM_TO_TOP Then
                        Me.InMotion = newInMotion
                    End If
                ' Same outcome as the entry motion: unparseable text becomes 0.
                Case (ctr = 5)
                    Dim nTest As String = CStr(Me.OutMotion)
                    Dim newOutMotion As Integer = CInt(nTest)
                    Integer.TryParse(part(ctr).Trim, newOutMotion)
                    nTest = CStr(newOutMotion)

                    If nTest >= MOTION_LEFT_TO_RIGHT AndAlso nTest <= MOTION_BOTTOM_TO_TOP Then
                        Me.OutMotion = CInt(nTest)
                    End If
                Case (ctr = 6)
                    Dim newPauseTime As Integer = Me.PauseTime
                    ' A failed parse gives 0, which is clamped up to PAUSE_MIN (500).
                    Integer.TryParse(part(ctr).Trim, newPauseTime)
                    Me.PauseTime = newPauseTime
                    If Me.PauseTime < PAUSE_MIN Then
                        Me.PauseTime = PAUSE_MIN
                    ElseIf Me.PauseTime > PAUSE_MAX Then
                        Me.PauseTime = PAUSE_MAX
                    End If
                Case Else
                    ' do nothing

            End Select
        Next

        ' Succeeds even with only the type field, e.g. "fade" alone keeps all defaults.
        Return True

    End Function


    ' return the transition as defined in the text file:
    '  <transition type>,<duration (ms)>,<background color>,<image>,<entry Motion>,<exit Motion>,<pause time>
    '   for none <transition type>,<duration (ms)>,<background color>,<image>,<entry Motion>,<exit Motion>,<pause time>
    '   for fade <transition type>,<duration (ms)>,<background color>,<image>
    '   for slide  <transition type>,<duration (ms)>,<background color>,<image>,<entry Motion>,<exit Motion>
    Public Function ToTransitionDefString() As String

        ' None gives an empty string. BackColor is written as a signed ARGB value (black is
        ' -16777216).
        Select Case (Me.TransitionType)
            Case GPIOTransition.TRANSITION_TYPE_NONE
                Return ""
            Case GPIOTransition.TRANSITION_TYPE_FADE
                Return [String].Format("fade,{0},{1},{2}", Me.Duration, Me.BackColor, Me.Image)
            Case GPIOTransition.TRANSITION_TYPE_SLIDE
                Return [String].Format("slide,{0},{1},{2},{3},{4},{5}", Me.Duration, Me.BackColor, Me.Image, Me.InMotion, Me.OutMotion, Me.PauseTime)
            Case Else
                Return ""
        End Select
    End Function
End Class
