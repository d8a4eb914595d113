''' <summary>
''' One piece of page script. WebsiteCreator.CreateJSCode sorts the pieces by ComponentType (and,
''' for jsc_other, by their class) into the sections of the page script.
''' </summary>
Public Class JSComponent
    Public Enum jscType
        jsc_variable
        jsc_xml_request_chain
        jsc_function
        jsc_timer
        jsc_init_code
        jsc_unload_code
        jsc_other
    End Enum

    Public ComponentType As jscType = jscType.jsc_other
    Protected Code As String = ""

    Public Sub SetCode(ByVal code As String)
        Me.Code = code
    End Sub

    Public Overridable Function MakeJSCode() As String
        Return Code
    End Function
End Class

''' <summary>Functions and globals, written before loadPage.</summary>
Public Class JSCFunctions
    Inherits JSComponent
    Public Sub New()
        ComponentType = jscType.jsc_function
    End Sub

    Public Sub AppendCode(ByVal code As String)
        Me.Code &= code
    End Sub
End Class

''' <summary>Code run by loadPage (body onload).</summary>
Public Class JSCInitCode
    Inherits JSComponent
    Public Sub New()
        ComponentType = jscType.jsc_init_code
    End Sub
End Class

''' <summary>Code run inside $(document).ready.</summary>
Public Class JSCJQueryDocReadyCode
    Inherits JSComponent
End Class

''' <summary>Marks a page that needs the end-of-file handler globals and script.</summary>
Public Class JSCEofHandler
    Inherits JSComponent
End Class

''' <summary>Marks a page that needs the external end-of-file handler globals and script.</summary>
Public Class JSCExternalEofHandler
    Inherits JSComponent
End Class

''' <summary>Code run inside processDynamicData(data).</summary>
Public Class JSCDynamicData
    Inherits JSComponent
End Class

''' <summary>Marks a page that needs jQuery.</summary>
Public Class JSCJQuery
    Inherits JSComponent
End Class

''' <summary>Marks a page with zone sets: they are hidden at start.</summary>
Public Class JSCZoneSetCommands
    Inherits JSComponent
End Class

''' <summary>A jQuery plug-in: its script, CSS and images come from embedded resources.</summary>
Public Class JSCJQueryPlugin
    Inherits JSComponent
    Public ExternalScript As String = ""
    Public ExternalCSS As String = ""
    Public ExternalImages As New List(Of String)
End Class

''' <summary>A function called with the player's time data on every clock sync.</summary>
Public Class JSCDateTimeSync
    Inherits JSComponent
    Public FunctionName As String = ""
End Class
