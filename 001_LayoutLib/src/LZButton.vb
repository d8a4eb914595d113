' Turns a button layout zone into web output. CreateWebsiteComponents gathers four parts from the
' same public fields: an HTML fragment filled from an embedded template, a CSS block, jQuery
' document-ready script, and the image files to export. The click script is first built as text
' with $ACTIONS$ and $EOFHANDLER$ placeholders, which are filled afterwards from ActionList,
' EOFActionList and ExternalEOFActionList. DownState feeds the pressed-look script as inline
' jQuery css objects, and it also feeds the file list, so its background image is exported next to
' the normal one. AdjustCoordinates rescales the stored sizes in place, which changes the values
' every later generation reads.
Imports System.Drawing
Imports System.IO
Imports System.Text

''' <summary>
''' The generators below read these public fields directly. By default the button has no border, no
''' radius, no gradient, full opacity and actions on release.
''' </summary>
Public Class LZButton
    Inherits LayoutZone
    Implements IExternalReferences, IWebsiteCreator, IInteractive


    ''' <summary>
    ''' Empty text is written as &amp;nbsp; so the paragraph still has content. Any other text is
    ''' escaped before it goes into the template.
    ''' </summary>
    Public Text As String = ""
    ''' <summary>
    ''' Used for the inner p element and, in edit mode, for the textarea. AdjustCoordinates scales
    ''' it in place, and cc converts it again whenever CSS is written.
    ''' </summary>
    Public TextPadding As LayoutPadding = New LayoutPadding(0, 0, 0, 0)
    Public TextProperties As New LayoutTextProperties
    Public BackgroundImage As New LayoutImage()
    Public BackgroundImageOptions As New LayoutImageOptions()
    ''' <summary>
    ''' Used only when EnablePerCornerBorderRadius is False and the value is non-zero. It is
    ''' converted with ConvertX, so it follows the horizontal scale.
    ''' </summary>
    Public BorderRadius As Integer = 0
    ''' <summary>
    ''' Written to the outer div only when below 1. It is formatted with the invariant culture so a
    ''' value such as 0.5 never becomes 0,5 on comma-decimal systems.
    ''' </summary>
    Public Opacity As Double = 1
    ''' <summary>
    ''' Zero means no border CSS at all. A non-zero value switches to border-box sizing and shrinks
    ''' both the inner text layer and the exported background image by twice this value.
    ''' </summary>
    Public BorderSize As Integer = 0
    Public BorderColor As LayoutColor = New LayoutColor(Color.Black)
    ''' <summary>
    ''' Takes effect only when IgnoreTextOpacity is False, where it is written on the inner div
    ''' rule.
    ''' </summary>
    Public TextOpacity As Double = 1
    ''' <summary>
    ''' When False, the outer rule targets the id with a 1 suffix and a second, absolutely
    ''' positioned rule carries the text. When True, one rule styles the whole button.
    ''' </summary>
    Public IgnoreTextOpacity As Boolean = True
    ''' <summary>
    ''' The gradient colours are used only when GradientEnable is True and BackgroundImage has no
    ''' file name, because the image branch is tested first.
    ''' </summary>
    Public GradientFirstColor As LayoutColor = New LayoutColor(Color.Black)
    Public GradientLastColor As LayoutColor = New LayoutColor(Color.White)
    Public GradientMode As LayoutGradient.LayoutGradientMode = LayoutGradient.LayoutGradientMode.Horizontal
    Public GradientEnable As Boolean = False
    ''' <summary>
    ''' When True, all four corner radii are written, zeros included, and BorderRadius is ignored.
    ''' </summary>
    Public EnablePerCornerBorderRadius As Boolean = False
    Public BorderRadiusTopLeft As Integer = 0
    Public BorderRadiusTopRight As Integer = 0
    Public BorderRadiusBottomLeft As Integer = 0
    Public BorderRadiusBottomRight As Integer = 0

    ''' <summary>
    ''' Each action puts its click code into the $ACTIONS$ slot and adds its own JS components to
    ''' the output. Its ClearEOFHandler flags can also reset the handler variables.
    ''' </summary>
    Public ActionList As List(Of LayoutClickAction) = New List(Of LayoutClickAction)
    ''' <summary>
    ''' When non-empty, this list assigns a new EOF handler function that runs these actions. A
    ''' non-empty list takes precedence over any clear flag raised by ActionList.
    ''' </summary>
    Public EOFActionList As List(Of LayoutClickAction) = New List(Of LayoutClickAction)
    ''' <summary>
    ''' Works like EOFActionList, but for the external EOF handler variable and the
    ''' ClearExternalEOFHandler flag.
    ''' </summary>
    Public ExternalEOFActionList As List(Of LayoutClickAction) = New List(Of LayoutClickAction)

    ''' <summary>
    ''' Appended verbatim inside the p rule just before its closing brace, so it has to hold
    ''' complete CSS declarations.
    ''' </summary>
    Public CustomStyles As String = ""

    Public Const ACTION_ON_UP As String = "simple_click" 'Execute actions on EC mode, onUp

    Public Const ACTION_ON_UP_WITH_DOWNSTATE As String = "downstate_click" 'Execute actions on EC mode, onUp

    Public Const ACTION_ON_DOWN As String = "simple_down" 'Execute actions on EC mode, onDown
    ''' <summary>
    ''' Compared against the three constants in GetJSComponents. Any value other than ACTION_ON_DOWN
    ''' uses the press/release handler, and any value other than the two named press modes runs
    ''' actions on release.
    ''' </summary>
    Public ButtonOperation As String = ACTION_ON_UP

    ''' <summary>
    ''' Its styles are used only when ButtonOperation is ACTION_ON_UP_WITH_DOWNSTATE. Its background
    ''' image is added to the exported files whenever ApplyBackgroundImage is set.
    ''' </summary>
    Public DownState As New LayoutButtonState()
    Public EnableHover As Boolean = False
    Public HoverState As New LayoutButtonState()

#Region "Create Website Components"

    ''' <summary>
    ''' Fills the button_html.txt template by plain string replacement of $WPC_NAME$, $TEXT$,
    ''' $TOPY$, $LEFTX$ and $ZONESETCLASS$. websiteType, boptsMask, outputFilePrefix and EditMode
    ''' are accepted but not read here.
    ''' </summary>
    Private Function GeneratedHTML(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As String
        Dim rv As String = ""
        Dim fn As String = "button_html.txt"

        Dim defaultFn As String = ""
        rv = EmbeddedResource.GetFile(fn, defaultFn)

        ' The web-safe name has to match the id selectors that GeneratedStyles and GetJSComponents
        ' build from the same Name.
        rv = rv.Replace("$WPC_NAME$", WebsiteUtil.WebSafeName(Me.Name))
        If (Text = String.Empty) Then
            rv = rv.Replace("$TEXT$", "&nbsp;")
        Else
            rv = rv.Replace("$TEXT$", ToolBox.MakeHTMLSafeText(Text)) 'modification in HTML code, form JS usage
        End If
        ' Coordinates are converted through cc at output time and written with a px suffix.
        rv = rv.Replace("$TOPY$", String.Format("{0}px", cc.ConvertY(TopY)))
        rv = rv.Replace("$LEFTX$", String.Format("{0}px", cc.ConvertX(LeftX)))

        Dim zoneSetClassText As String = ""
        ' Only a non-empty ZoneSetClass produces a class attribute, and that attribute text ends
        ' with a space. Otherwise the placeholder is replaced with nothing.
        If (ZoneSetClass <> String.Empty) Then
            zoneSetClassText = String.Format("class='{0}' ", ZoneSetClass)
        End If

        rv = rv.Replace("$ZONESETCLASS$", zoneSetClassText)

        Return rv
    End Function

    ''' <summary>
    ''' Returns one document-ready block for the button, plus every action's own components and one
    ''' EOF and one external EOF handler component. The script is built with placeholders first
    ''' because the action code and EOF assignments are only known after the action lists are
    ''' walked.
    ''' </summary>
    Private Function GetJSComponents(ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As List(Of JSComponent)
        Dim rv As New List(Of JSComponent)
        Dim buttonID As String = WebsiteUtil.WebSafeName(Name)

        Dim actionTextSb = New System.Text.StringBuilder()
        Dim thisDocReadyCode As New JSCJQueryDocReadyCode()
        ' ACTION_ON_DOWN binds only to press events. Every other mode also binds release and
        ' mouseout, then decides inside the handler by checking e.type.
        Select Case ButtonOperation
            Case ACTION_ON_DOWN
                actionTextSb.AppendLine(String.Format(" $('#{0}').on('touchstart mousedown', function(e){{", buttonID))
                ' Cancelling the default stops a touch from also producing the emulated mouse
                ' events, which would otherwise fire this handler a second time.
                actionTextSb.AppendLine("    e.preventDefault();")
                ' The typeof guard lets the script run on pages that do not define the inactivity
                ' reset function.
                actionTextSb.AppendLine("    if (typeof resetInactivityTimer == 'function') {resetInactivityTimer();}") 'Reset inactivity
                ' $EOFHANDLER$ is placed before $ACTIONS$ so the handler assignments execute
                ' before any action code.
                actionTextSb.AppendLine("$EOFHANDLER$") 'we have to register action for every action
                actionTextSb.AppendLine("$ACTIONS$")
            Case Else
                ' Per-button timer id, -1 until the first press. It is shared across events of
                ' this button so a new press can cancel a pending automatic release.
                actionTextSb.AppendLine(String.Format(" var {0}_tid = -1;", buttonID))
                actionTextSb.AppendLine(String.Format(" $('#{0}').on('touchstart touchend mousedown mouseup mouseout', function(e){{", buttonID))
                actionTextSb.AppendLine("    e.preventDefault();")
                If (Me.ButtonOperation = LZButton.ACTION_ON_UP_WITH_DOWNSTATE) Then
                    ' Both style objects come from DownState. An empty string means the state
                    ' changes nothing on that element.
                    Dim downStateStyleDIV As String = GenerateDIVStateCssJSObject(DownState, cc, outputFilePrefix)
                    Dim downStateStyleP As String = GeneratePStateCssJSObject(DownState, cc, outputFilePrefix)
                    ' When neither object has styles, the simpler press branch further down is
                    ' used, with no restyling and no release timer.
                    If (downStateStyleDIV.Length > 0 OrElse downStateStyleP.Length > 0) Then
                        actionTextSb.AppendLine(" if(e.type == 'touchstart' || e.type == 'mousedown') {")
                        If (downStateStyleDIV.Length > 0) Then
                            ' Applies the pressed styles to the button div as inline styles. The
                            ' text paragraph's id is the button id prefixed with p.
                            actionTextSb.AppendLine(String.Format(" $('#{0}').css({1});", buttonID, downStateStyleDIV))
                        End If
                        If (downStateStyleP.Length > 0) Then
                            actionTextSb.AppendLine(String.Format(" $('#p{0}').css({1});", buttonID, downStateStyleP))
                        End If
                        ' Actions are deferred by 100 ms in their own timer, so the press handler
                        ' finishes applying styles before they run.
                        actionTextSb.AppendLine("setTimeout(function() {")
                        actionTextSb.AppendLine("    if (typeof resetInactivityTimer == 'function') {resetInactivityTimer();}")
                        actionTextSb.AppendLine("$EOFHANDLER$") 'we have to register action for every action
                        actionTextSb.AppendLine("$ACTIONS$")
                        actionTextSb.AppendLine(" },100);") 'number bigger than repeat rate
                        'set timer for button release
                        actionTextSb.AppendLine(String.Format("clearTimeout({0}_tid);", buttonID)) 'Clear all other events
                        ' This 2000 ms timer removes the pressed inline styles if no release event
                        ' arrives. Its id is stored so the next press clears the pending timer
                        ' first.
                        actionTextSb.Append(String.Format("{0}_tid = ", buttonID))
                        actionTextSb.AppendLine("setTimeout(function() {")
                        If (downStateStyleDIV.Length > 0) Then
                            ' removeAttr('style') drops every inline style on the element, not
                            ' only the ones the pressed state added.
                            actionTextSb.AppendLine(String.Format(" $('#{0}').removeAttr('style');", buttonID))
                        End If
                        If (downStateStyleP.Length > 0) Then
                            actionTextSb.AppendLine(String.Format(" $('#p{0}').removeAttr('style');", buttonID))
                        End If
                        actionTextSb.AppendLine(" },2000);") 'if no onload for 2 seconds release button
                        actionTextSb.AppendLine(" }")
                        actionTextSb.AppendLine(" /*else if(e.type==touchmove) {*/")
                        actionTextSb.AppendLine(" /*}*/")
                        ' Any other bound event (touchend, mouseup or mouseout) restores the look
                        ' at once. Actions are not run again on release in this mode.
                        actionTextSb.AppendLine(" else {")
                        If (downStateStyleDIV.Length > 0) Then
                            actionTextSb.AppendLine(String.Format(" $('#{0}').removeAttr('style');", buttonID))
                        End If
                        If (downStateStyleP.Length > 0) Then
                            actionTextSb.AppendLine(String.Format(" $('#p{0}').removeAttr('style');", buttonID))
                        End If
                        actionTextSb.AppendLine(" }")
                    Else
                        ' Without pressed styles, actions still run 100 ms after the press, but
                        ' nothing is restyled or restored.
                        actionTextSb.AppendLine(" if(e.type == 'touchstart' || e.type == 'mousedown') {")
                        actionTextSb.AppendLine("setTimeout(function() {")
                        actionTextSb.AppendLine("    if (typeof resetInactivityTimer == 'function') {resetInactivityTimer();}")
                        actionTextSb.AppendLine("$EOFHANDLER$") 'we have to register action for every action
                        actionTextSb.AppendLine("$ACTIONS$")
                        actionTextSb.AppendLine(" },100);") 'number bigger than repeat rate
                        actionTextSb.AppendLine(" }")
                    End If
                Else
                    ' Plain click mode runs the actions on touchend or mouseup. Press and mouseout
                    ' events reach the handler but do nothing.
                    actionTextSb.AppendLine(" if(e.type == 'touchend' || e.type == 'mouseup') {")
                    actionTextSb.AppendLine("    if (typeof resetInactivityTimer == 'function') {resetInactivityTimer();}")
                    actionTextSb.AppendLine("$EOFHANDLER$") 'we have to register action for every action
                    actionTextSb.AppendLine("$ACTIONS$")
                    actionTextSb.AppendLine(" }")
                End If
        End Select
        ' Closes both the handler function and the on() call; every branch above relies on this
        ' shared closing.
        actionTextSb.AppendLine(" });")

        'get Javascript from every action
        'as well add JS code for every action
        Dim onClickTextSb As New System.Text.StringBuilder
        'every action have to have ClearEOFHandler set on false
        'if one of action needs ClearEOFHandler==true, we will set variable to true
        Dim bClearEOFHandler As Boolean = False
        ' A single action with a flag set is enough to turn that flag on. The flags matter only
        ' when the matching EOF list is empty.
        Dim bClearExternalEOFHandler As Boolean = False
        For Each cla As LayoutClickAction In ActionList
            ' Each action's code is indented and put on its own line, in list order, so actions
            ' run in the order they were added.
            onClickTextSb.AppendLine("    " + cla.CreateOnClickCode())
            rv.AddRange(cla.GetJSComponents())
            If cla.ClearEOFHandler = True Then bClearEOFHandler = True
            If cla.ClearExternalEOFHandler = True Then bClearExternalEOFHandler = True
        Next

        ' String.Replace substitutes every occurrence, and each branch above writes the
        ' placeholder exactly once.
        Dim thisScript As String = actionTextSb.ToString.Replace("$ACTIONS$", onClickTextSb.ToString())


        'add Everything else, different by operations type
        Dim EOFHandlerTString As New System.Text.StringBuilder
        ' A non-empty list defines a new handler function. Otherwise a set clear flag resets the
        ' variable to its global default. With neither, nothing is emitted and the previously
        ' assigned handler stays in effect.
        If EOFActionList.Count <> 0 Then
            EOFHandlerTString.AppendLine("    dorsatiaEOFHandler = function() {")
            For Each cla As LayoutClickAction In EOFActionList
                EOFHandlerTString.AppendLine("    " + cla.CreateOnClickCode())
                rv.AddRange(cla.GetJSComponents())
            Next
            EOFHandlerTString.AppendLine("    };")
        ElseIf (bClearEOFHandler) Then
            EOFHandlerTString.AppendLine("    dorsatiaEOFHandler = gDorsatiaEOFHandler;")
        End If

        If ExternalEOFActionList.Count <> 0 Then
            EOFHandlerTString.AppendLine("    dorsatiaExternalEOFHandler = function() {")
            For Each cla As LayoutClickAction In ExternalEOFActionList
                EOFHandlerTString.AppendLine("    " + cla.CreateOnClickCode())
                rv.AddRange(cla.GetJSComponents())
            Next
            EOFHandlerTString.AppendLine("    };")
        ElseIf (bClearExternalEOFHandler) Then
            EOFHandlerTString.AppendLine("    dorsatiaExternalEOFHandler = gDorsatiaExternalEOFHandler;")
        End If

        ' The EOF text is inserted after the action code, so a $EOFHANDLER$ sequence inside
        ' generated action code would also be replaced.
        thisScript = thisScript.Replace("$EOFHANDLER$", EOFHandlerTString.ToString())

        thisDocReadyCode.SetCode(thisScript)
        rv.Add(thisDocReadyCode)
        ' Both handler components are added for every button, whether or not the EOF lists or
        ' clear flags are used.
        rv.Add(New JSCEofHandler)
        rv.Add(New JSCExternalEofHandler)
        Return rv
    End Function

    ''' <summary>
    ''' Writes up to five CSS rules: the outer button div, an optional inner div for text opacity,
    ''' the text paragraph, its focus/active rule and, in edit mode, a textarea. Every size and
    ''' position is converted through cc as it is written.
    ''' </summary>
    Private Function GeneratedStyles(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As String
        Dim sb As New System.Text.StringBuilder("")

        sb.AppendLine()
        If (Not Me.IgnoreTextOpacity) Then
            'Wrap entire button and text into an extra layer of div to achieve the effect.
            sb.AppendLine(String.Format("div#{0}1 ", WebsiteUtil.WebSafeName(Me.Name)))
        Else
            sb.AppendLine(String.Format("div#{0} ", WebsiteUtil.WebSafeName(Me.Name)))
        End If
        sb.AppendLine("{")

        ' Background precedence is image, then gradient, then plain colour. The image URL is the
        ' output prefix plus the bare file name, which is the same destination name
        ' GetAdditionalFileList uses.
        If (Me.BackgroundImage.FileName.Length > 0) Then
            Dim imageUrl As String = outputFilePrefix + Path.GetFileName(Me.BackgroundImage.FileName)
            sb.Append(WebsiteUtil.MakeCSSBackgroundWithImageStyle(imageUrl, Me.BackgroundColor, New LayoutPadding(0), Me.BackgroundImageOptions))
        ElseIf (Me.GradientEnable = True) Then
            Dim thisButtonLayoutGradient As LayoutGradient = LayoutGradient.CreateLayoutGradient(Me.GradientFirstColor.ToSystemColor(), Me.GradientLastColor.ToSystemColor(), Me.GradientMode)
            sb.Append(WebsiteUtil.MakeCSSBackgroundStyle(thisButtonLayoutGradient))
        Else 'if no BackgroundImage specified, proces with background color 
            sb.Append(WebsiteUtil.MakeCSSBackgroundStyle(Me.BackgroundColor))
        End If
        sb.AppendLine(" padding: 0px;")
        sb.AppendLine(String.Format(" color: {0};", Me.ForegroundColor.ToHTMLHex()))
        sb.AppendLine(" position: relative;")

        ' display: table lets the p child use table-cell together with vertical-align to place the
        ' text vertically.
        sb.AppendLine(" display: table;")
        sb.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Me.Width)))
        sb.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Me.Height)))

        If (Me.BorderSize <> 0) Then
            'Add border
            sb.Append(WebsiteUtil.MakeCSSBorderBoxSizing())
            ' A uniform padding built from BorderSize is converted so that each side is scaled by
            ' cc.
            Dim lp As New LayoutPadding(Me.BorderSize)
            Dim bp As LayoutPadding = cc.ConvertPadding(lp)
            ' An All of -1 is treated as sides that differ after conversion, so each side gets its
            ' own width. Any other value writes one shorthand border.
            Select Case bp.All
                Case -1
                    sb.AppendLine(String.Format(" border-left: {0}px solid {1};", bp.Left, Me.BorderColor.ToHTMLHex()))
                    sb.AppendLine(String.Format(" border-right: {0}px solid {1};", bp.Right, Me.BorderColor.ToHTMLHex()))
                    sb.AppendLine(String.Format(" border-top: {0}px solid {1};", bp.Top, Me.BorderColor.ToHTMLHex()))
                    sb.AppendLine(String.Format(" border-bottom: {0}px solid {1};", bp.Bottom, Me.BorderColor.ToHTMLHex()))
                Case Else
                    sb.AppendLine(String.Format(" border: {0}px solid {1};", bp.All, Me.BorderColor.ToHTMLHex()))
            End Select
        End If

        If (EnablePerCornerBorderRadius) Then
            ' Every corner radius goes through ConvertX, so vertical and horizontal curvature both
            ' follow the horizontal scale.
            sb.AppendLine(String.Format(" border-top-left-radius: {0}px;", cc.ConvertX(BorderRadiusTopLeft)))
            sb.AppendLine(String.Format(" border-top-right-radius: {0}px;", cc.ConvertX(BorderRadiusTopRight)))
            sb.AppendLine(String.Format(" border-bottom-left-radius: {0}px;", cc.ConvertX(BorderRadiusBottomLeft)))
            sb.AppendLine(String.Format(" border-bottom-right-radius: {0}px;", cc.ConvertX(BorderRadiusBottomRight)))
        Else
            If (Me.BorderRadius <> 0) Then
                'Add Radius
                sb.AppendLine(String.Format(" border-radius: {0}px;", cc.ConvertX(Me.BorderRadius)))
            End If
        End If

        If (Me.Opacity < 1) Then
            sb.AppendLine(String.Format(Globalization.CultureInfo.InvariantCulture, " opacity: {0};", Me.Opacity))
        End If


        sb.AppendLine("}")
        sb.AppendLine()
        If (Not Me.IgnoreTextOpacity) Then
            'Wrap entire button and text into an extra layer of div to achieve the effect.
            sb.AppendLine(String.Format("div#{0} ", WebsiteUtil.WebSafeName(Me.Name)))
            sb.AppendLine("{")
            sb.AppendLine(" padding: 0px;")
            sb.AppendLine(String.Format(" color: {0};", Me.ForegroundColor.ToHTMLHex()))

            ' The inner div sits inside the border. With Width 200 and BorderSize 5 it is 190 wide
            ' before conversion, and it is offset by 5 from the zone's top and left.
            sb.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width - 2 * BorderSize)))
            sb.AppendLine(String.Format(" height: {0}px;", cc.ConvertHeight(Height - 2 * BorderSize)))
            sb.AppendLine(String.Format(" top: {0}px;", cc.ConvertY(TopY + BorderSize)))
            sb.AppendLine(String.Format(" left: {0}px;", cc.ConvertX(LeftX + BorderSize)))

            sb.AppendLine(String.Format(" position: absolute;"))
            sb.AppendLine(String.Format(" display: table;"))

            If (Me.TextOpacity < 1) Then
                sb.AppendLine(String.Format(Globalization.CultureInfo.InvariantCulture, " opacity: {0};", Me.TextOpacity))
            End If
            sb.AppendLine("}")
            sb.AppendLine()
        End If

        sb.AppendLine(String.Format("div#{0} p", WebsiteUtil.WebSafeName(Me.Name)))
        sb.AppendLine()
        sb.AppendLine("{")

        sb.Append(WebsiteUtil.MakeCSSPaddingStyle(cc.ConvertPadding(Me.TextPadding)))
        sb.AppendLine(" display: table-cell;")
        sb.AppendLine(String.Format(" text-align: {0};", Me.TextProperties.AlignHoriz.ToString()))
        ' When the removeVertAlign bit is set, manual spacing replaces vertical-align. Middle uses
        ' a line-height equal to the inner height; any other non-top alignment uses a top margin
        ' of inner height minus font size. With Height 100, BorderSize 0, FontSize 20 and an
        ' identity conversion, that margin is 80px.
        If (boptsMask And WebsiteUtil.BoptsEnum.removeVertAlign) <> 0 Then
            'skip whole bit
            If (Me.TextProperties.AlignVert <> LayoutTextProperties.VerticalAlignments.top) Then
                If Me.TextProperties.AlignVert = LayoutTextProperties.VerticalAlignments.middle Then
                    sb.AppendLine(String.Format(" line-height: {0}px;", cc.ConvertHeight(Height - 2 * BorderSize)))
                Else
                    sb.AppendLine(String.Format(" margin-top: {0}px;", cc.ConvertHeight(Height - 2 * BorderSize) - cc.ConvertHeight(TextProperties.FontSize)))
                End If
            End If
        Else
            sb.AppendLine(String.Format(" vertical-align: {0};", Me.TextProperties.AlignVert.ToString()))
        End If

        ' The font family goes through htmlSafeFontFamily rather than being written raw.
        sb.AppendLine(String.Format(" font-family: {0};", LayoutTextProperties.htmlSafeFontFamily(Me.TextProperties.FontFamily)))
        sb.AppendLine(String.Format(" font-size: {0}px;", cc.ConvertHeight(Me.TextProperties.FontSize)))
        sb.AppendLine(String.Format(" font-weight: {0};", Me.TextProperties.FontWeight))
        sb.AppendLine(String.Format(" font-style: {0};", Me.TextProperties.FontStyle))
        sb.AppendLine(String.Format(" white-space: pre-wrap;")) ' at the end. to keep text selectable
        sb.AppendLine(String.Format(" text-decoration: none;"))
        sb.AppendLine(String.Format(" cursor:default;")) 'We do not need active cursor 

        If CustomStyles <> String.Empty Then
            sb.Append(CustomStyles)
        End If

        sb.AppendLine("}")

        sb.AppendLine()
        sb.AppendLine(String.Format("div#{0} p:focus", WebsiteUtil.WebSafeName(Me.Name)))
        sb.AppendLine(String.Format("div#{0} p:active", WebsiteUtil.WebSafeName(Me.Name)))
        sb.AppendLine()
        sb.AppendLine("{")

        sb.AppendLine(String.Format(" text-decoration: none;"))
        sb.AppendLine("}")
        sb.AppendLine()

        ' Exists only in edit mode. It mirrors the paragraph's padding and font settings so edited
        ' text lines up with displayed text. Its width is the full zone width, without subtracting
        ' the border.
        If (EditMode) Then
            sb.AppendLine(String.Format("div#{0} textarea", WebsiteUtil.WebSafeName(Name)))
            sb.AppendLine()
            sb.AppendLine("{")

            sb.Append(WebsiteUtil.MakeCSSPaddingStyle(cc.ConvertPadding(TextPadding)))
            sb.AppendLine(" display: table-cell;")
            sb.AppendLine(String.Format(" text-align: {0};", TextProperties.AlignHoriz.ToString()))

            sb.AppendLine(String.Format(" font-family: {0};", LayoutTextProperties.htmlSafeFontFamily(TextProperties.FontFamily)))
            sb.AppendLine(String.Format(" font-size: {0}px;", cc.ConvertHeight(TextProperties.FontSize)))
            sb.AppendLine(String.Format(" font-weight: {0};", TextProperties.FontWeight))
            sb.AppendLine(String.Format(" font-style: {0};", TextProperties.FontStyle))

            sb.AppendLine(String.Format(" width: {0}px;", cc.ConvertWidth(Width)))
            sb.AppendLine(String.Format(" color: {0};", Me.ForegroundColor.ToHTMLHex())) ' replace with ForegroundColor, in other case, Color would not work correctly
            sb.AppendLine(String.Format(" background: {0};", "transparent"))
            sb.AppendLine(String.Format(" border-style: {0};", "none"))
            sb.AppendLine(String.Format(" border: 1px solid {0};", ForegroundColor.ToHTMLHex()))
            sb.AppendLine("}")
            sb.AppendLine()
        End If

        Return sb.ToString
    End Function

#Region "IExternalReferences Implementation"
    ''' <summary>
    ''' Reports only the normal background image, under the name BackgroundImage. DownState's image
    ''' is not listed here.
    ''' </summary>
    Public Function GetExternalRefs() As List(Of LayoutLib.ExternalFileRef) Implements LayoutLib.IExternalReferences.GetExternalRefs
        Dim rv As New List(Of LayoutLib.ExternalFileRef)

        If (Me.BackgroundImage.FileName.Length > 0) Then
            Dim efr As New ExternalFileRef("BackgroundImage", Me.BackgroundImage.FileName)
            rv.Add(efr)
        End If

        Return rv
    End Function

    ''' <summary>
    ''' Only the name that GetExternalRefs produces is handled; any other name is ignored.
    ''' </summary>
    Public Sub SetExternalRef(ByVal efr As LayoutLib.ExternalFileRef) Implements LayoutLib.IExternalReferences.SetExternalRef
        If (efr.Name = "BackgroundImage") Then
            Me.BackgroundImage.FileName = efr.FileName
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Each part is generated from the same arguments, and none of the four helpers writes to the
    ''' button's fields, so their order does not change the result.
    ''' </summary>
    Public Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        Dim rv As New WebsiteComponents
        rv.htmlText = GeneratedHTML(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        rv.styles = GeneratedStyles(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        rv.JSComponents = GetJSComponents(cc, outputFilePrefix)
        rv.AdditionalFiles = GetAdditionalFileList(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        Return rv
    End Function
    ''' <summary>
    ''' When the border is non-zero, the image target size is the zone size minus the border on both
    ''' sides. For example, Height 100 with BorderSize 4 gives 92 before conversion. The resizing
    ''' option comes from the matching image options.
    ''' </summary>
    Private Function GetAdditionalFileList(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As List(Of WebFile)
        Dim padding As LayoutPadding = New LayoutPadding(Me.BorderSize)
        Dim rv As New List(Of WebFile)

        If (Me.BackgroundImage.FileName.Length > 0) Then
            Dim h As Integer
            Dim w As Integer
            If (padding.All <> 0) Then
                h = cc.ConvertHeight(Me.Height - (padding.Top + padding.Bottom))
                w = cc.ConvertWidth(Me.Width - (padding.Left + padding.Right))
            Else
                h = cc.ConvertHeight(Me.Height)
                w = cc.ConvertWidth(Me.Width)
            End If

            ' This destination name repeats the URL built in GeneratedStyles, so the CSS reference
            ' and the exported file agree.
            Dim destFN As String = outputFilePrefix + Path.GetFileName(Me.BackgroundImage.FileName)
            Dim wfImage As WebFile = WebFile.CreateResizableImageWebFile(Me.BackgroundImage.FileName, destFN, h, w, Me.BackgroundImageOptions.ResizingOption)
            rv.Add(wfImage)
        End If

        'Load cache eventual Down State BackgroundImage required from cache
        If (DownState.ApplyBackgroundImage) Then
            Dim h As Integer
            Dim w As Integer
            If (padding.All <> 0) Then
                h = cc.ConvertHeight(Me.Height - (padding.Top + padding.Bottom))
                w = cc.ConvertWidth(Me.Width - (padding.Left + padding.Right))
            Else
                h = cc.ConvertHeight(Me.Height)
                w = cc.ConvertWidth(Me.Width)
            End If

            ' Uses DownState's file name with the same prefix that GenerateDIVStateCssJSObject
            ' uses for its pressed-state URL.
            Dim destFN As String = outputFilePrefix + Path.GetFileName(DownState.BackgroundImage.FileName)
            Dim wfImage As WebFile = WebFile.CreateResizableImageWebFile(DownState.BackgroundImage.FileName, destFN, h, w, DownState.BackgroundImageOptions.ResizingOption)
            rv.Add(wfImage)
        End If

        Return rv
    End Function

#End Region

    ''' <summary>
    ''' Rescales stored values in place after the base zone has been adjusted; radii and border size
    ''' go through ConvertMaintainRatio. Each call applies the conversion again to values that were
    ''' already converted.
    ''' </summary>
    Public Overrides Sub AdjustCoordinates(ByVal cc As CoordConvert)
        MyBase.AdjustCoordinates(cc)
        'update TextPadding
        Me.TextPadding = Me.TextPadding.ConvertCoordinates(cc)
        'update TextProperties
        Me.TextProperties = Me.TextProperties.ConvertCoordinates(cc)
        'convert BorderRadiues 
        Me.BorderRadius = cc.ConvertMaintainRatio(Me.BorderRadius)
        'convert BorderSize
        Me.BorderSize = cc.ConvertMaintainRatio(Me.BorderSize)
        'convert per-corner BorderRadiues 
        Me.BorderRadiusTopLeft = cc.ConvertMaintainRatio(Me.BorderRadiusTopLeft)
        Me.BorderRadiusTopRight = cc.ConvertMaintainRatio(Me.BorderRadiusTopRight)
        Me.BorderRadiusBottomLeft = cc.ConvertMaintainRatio(Me.BorderRadiusBottomLeft)
        Me.BorderRadiusBottomRight = cc.ConvertMaintainRatio(Me.BorderRadiusBottomRight)

    End Sub


#Region "GenerateDIVStateCssJSObject"
    ''' <summary>
    ''' Returns a JavaScript object literal of CSS properties for the button div in the given state,
    ''' or an empty string when no Apply flag adds anything. The background follows the same image,
    ''' then gradient, then colour precedence as the normal style.
    ''' </summary>
    Private Function GenerateDIVStateCssJSObject(ByVal state As LayoutButtonState, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As String
        Dim rv As String
        Dim downStateStyles As New List(Of KeyValuePair(Of String, String))

        'Set image background if specified, otherwise try gradient/background. BackgroundImage will server as the first layer of BackgroundImage+Gradient combination
        If (state.ApplyBackgroundImage AndAlso state.BackgroundImage.FileName.Length > 0) Then
            Dim imageUrl As String = outputFilePrefix + Path.GetFileName(state.BackgroundImage.FileName)
            'pass the BackgroundColor to this state, so its taking effect
            downStateStyles.AddRange(WebsiteUtil.MakeCSSBackgroundWithImageStyleKVPList(imageUrl, Me.BackgroundColor, New LayoutPadding(0), state.BackgroundImageOptions))
        ElseIf (state.ApplyGradient) Then
            Dim thisButtonLayoutGradient As LayoutGradient = LayoutGradient.CreateLayoutGradient(state.GradientFirstColor.ToSystemColor(), state.GradientLastColor.ToSystemColor(), state.GradientMode)
            downStateStyles.AddRange(WebsiteUtil.MakeCSSBackgroundStyleKVPList(thisButtonLayoutGradient))
        ElseIf (state.ApplyBackgroundColor) Then
            downStateStyles.AddRange(WebsiteUtil.MakeCSSBackgroundStyleKVPList(state.BackgroundColor))
        End If

        'Add DownState ForegroundColor change 
        If (state.ApplyForegroundColor) Then
            downStateStyles.Add(New KeyValuePair(Of String, String)("color", state.ForegroundColor.ToHTMLHex()))
        End If

        'Add DownState border color changes if present
        If (state.ApplyBorderColor AndAlso Me.BorderSize <> 0) Then
            Dim lp As New LayoutPadding(Me.BorderSize)
            Dim bp As LayoutPadding = cc.ConvertPadding(lp)
            Select Case bp.All
                Case -1
                    downStateStyles.Add(New KeyValuePair(Of String, String)("border-left", String.Format("{0}px solid {1}", bp.Left, state.BorderColor.ToHTMLHex())))
                    downStateStyles.Add(New KeyValuePair(Of String, String)("border-right", String.Format("{0}px solid {1}", bp.Right, state.BorderColor.ToHTMLHex())))
                    downStateStyles.Add(New KeyValuePair(Of String, String)("border-top", String.Format("{0}px solid {1}", bp.Top, state.BorderColor.ToHTMLHex())))
                    downStateStyles.Add(New KeyValuePair(Of String, String)("border-bottom", String.Format("{0}px solid {1}", bp.Bottom, state.BorderColor.ToHTMLHex())))
                Case Else
                    downStateStyles.Add(New KeyValuePair(Of String, String)("border", String.Format("{0}px solid {1}", bp.All, state.BorderColor.ToHTMLHex())))
            End Select
        End If

        'Add DownState opacity changes, if present for DIV
        If (state.ApplyOpacity) Then
            downStateStyles.Add(New KeyValuePair(Of String, String)("opacity", String.Format(Globalization.CultureInfo.InvariantCulture, "{0}", state.Opacity)))
        End If

        'Add DownState shift changes, if present for DIV
        If (state.ApplyShift) Then
            ' Shift values are written as given, without cc conversion, as the left and top of the
            ' relatively positioned div.
            downStateStyles.Add(New KeyValuePair(Of String, String)("left", String.Format("{0}px", state.RightShift)))
            downStateStyles.Add(New KeyValuePair(Of String, String)("top", String.Format("{0}px", state.DownShift)))
        End If

        ' The empty string is what GetJSComponents checks for to decide whether to emit any
        ' pressed styling.
        If (downStateStyles.Count = 0) Then
            rv = String.Empty
        Else
            rv = WebsiteUtil.KVPListToJavascriptObject(downStateStyles)
        End If

        Return rv
    End Function

    ''' <summary>
    ''' Builds the pressed-state object for the text paragraph. Only the overlay opacity and colour
    ''' are applied, and only when ApplyBackgroundOverlay is set.
    ''' </summary>
    Private Function GeneratePStateCssJSObject(ByVal state As LayoutButtonState, ByVal cc As CoordConvert, ByVal outputFilePrefix As String) As String
        Dim rv As String
        Dim downStateStyles As New List(Of KeyValuePair(Of String, String))

        'Add DownState overlay changes, if present. Must be 'p' element.
        If (state.ApplyBackgroundOverlay) Then
            downStateStyles.Add(New KeyValuePair(Of String, String)("opacity", String.Format(Globalization.CultureInfo.InvariantCulture, "{0}", state.OverlayOpacity)))
            downStateStyles.Add(New KeyValuePair(Of String, String)("background", String.Format("{0}", state.OverlayColor.ToHTMLHex())))
        End If

        If (downStateStyles.Count = 0) Then
            rv = String.Empty
        Else
            rv = WebsiteUtil.KVPListToJavascriptObject(downStateStyles)
        End If

        Return rv
    End Function
#End Region
#Region "IInteractive"
    ''' <summary>
    ''' Returns the list itself, not a copy, so a caller that changes it changes what
    ''' GetJSComponents will emit.
    ''' </summary>
    Public Function GetActionList() As System.Collections.Generic.List(Of LayoutClickAction) Implements IInteractive.GetActionList
        Return Me.ActionList
    End Function

    Public Function GetEOFActionList() As List(Of LayoutClickAction) Implements IInteractive.GetEOFActionList
        Return Me.EOFActionList
    End Function
    Public Function GetExternalEOFActionList() As List(Of LayoutClickAction) Implements IInteractive.GetExternalEOFActionList
        Return Me.ExternalEOFActionList
    End Function
#End Region
End Class
