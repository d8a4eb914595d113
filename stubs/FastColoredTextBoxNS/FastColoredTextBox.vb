' Stand-in for the FastColoredTextBox editor control (FastColoredTextBoxNS): a RichTextBox with the
' properties the script tool's designer sets, and TextChanged handing a Range whose SetStyle
' colours the text matching a pattern.
Imports System.ComponentModel
Imports System.Text.RegularExpressions

Namespace FastColoredTextBoxNS

    Public Enum Language
        JS
    End Enum

    Public Enum BracketsHighlightStrategy
        Strategy2
    End Enum

    Public Class ServiceColors
    End Class

    Public Class TextStyle
        Public ReadOnly ForeBrush, BackgroundBrush As Brush
        Public ReadOnly FontStyle As FontStyle

        Public Sub New(foreBrush As Brush, backgroundBrush As Brush, fontStyle As FontStyle)
            Me.ForeBrush = foreBrush
            Me.BackgroundBrush = backgroundBrush
            Me.FontStyle = fontStyle
        End Sub
    End Class

    Public Class Range
        Private ReadOnly tb As FastColoredTextBox

        Friend Sub New(tb As FastColoredTextBox)
            Me.tb = tb
        End Sub

        Public Sub SetStyle(style As TextStyle, regexPattern As String, options As RegexOptions)
            For Each m As Match In Regex.Matches(tb.Text, regexPattern, options)
                tb.Colour(m.Index, m.Length, style)
            Next
        End Sub
    End Class

    Public Class TextChangedEventArgs
        Inherits EventArgs
        ''' <summary>
        ''' In this stub the range is always the whole text, whereas FastColoredTextBox passes only
        ''' the changed lines.
        ''' </summary>
        Public ReadOnly Property ChangedRange As Range

        Friend Sub New(r As Range)
            ChangedRange = r
        End Sub
    End Class

    Public Class FastColoredTextBox
        Inherits RichTextBox
        Implements ISupportInitialize

        ''' <summary>
        ''' These properties are only stored here. In FastColoredTextBox, Language = JS turns on its
        ''' built-in highlighting, Zoom rescales the text and SelectionColor tints the selection.
        ''' </summary>
        Public Property AutoCompleteBracketsList As Char()
        Public Property AutoIndentCharsPatterns As String
        Public Property AutoScrollMinSize As Size
        Public Property BackBrush As Brush
        Public Property BracketsHighlightStrategy As BracketsHighlightStrategy
        Public Property CharHeight As Integer
        Public Property CharWidth As Integer
        Public Property DisabledColor As Color
        Public Property IsReplaceMode As Boolean
        Public Property Language As Language
        Public Property LeftBracket As Char
        Public Property LeftBracket2 As Char
        Public Property RightBracket As Char
        Public Property RightBracket2 As Char
        Public Property Paddings As Padding
        Public Shadows Property SelectionColor As Color
        Public Property ServiceColors As ServiceColors
        Public Property Zoom As Integer

        Public Shadows Event TextChanged As EventHandler(Of TextChangedEventArgs)

        Private colouring As Boolean

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            Recolour()
        End Sub

        ' Text set before the window exists loses its colours when the window is made.
        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            Recolour()
        End Sub

        Private Sub Recolour()
            If colouring Then Return
            colouring = True
            Dim s As Integer = SelectionStart, l As Integer = SelectionLength
            SelectAll()
            MyBase.SelectionColor = ForeColor
            SelectionBackColor = BackColor
            SelectionFont = Font
            RaiseEvent TextChanged(Me, New TextChangedEventArgs(New Range(Me)))
            [Select](s, l)
            colouring = False
        End Sub

        Friend Sub Colour(start As Integer, length As Integer, style As TextStyle)
            [Select](start, length)
            If TypeOf style.ForeBrush Is SolidBrush Then MyBase.SelectionColor = CType(style.ForeBrush, SolidBrush).Color
            If TypeOf style.BackgroundBrush Is SolidBrush Then SelectionBackColor = CType(style.BackgroundBrush, SolidBrush).Color
            SelectionFont = New Font(Font, style.FontStyle)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
