''' <summary>
''' A zone that writes its own part of the web page.
''' </summary>
Public Interface IWebsiteCreator
    Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As WebsiteComponents
End Interface

''' <summary>
''' A zone that names files outside the layout (images), so they can be packaged and re-pointed.
''' </summary>
Public Interface IExternalReferences
    Function GetExternalRefs() As List(Of ExternalFileRef)
    Sub SetExternalRef(ByVal efr As ExternalFileRef)
End Interface

''' <summary>
''' A zone that carries click and end-of-file action lists.
''' </summary>
Public Interface IInteractive
    Function GetActionList() As List(Of LayoutClickAction)
    Function GetEOFActionList() As List(Of LayoutClickAction)
    Function GetExternalEOFActionList() As List(Of LayoutClickAction)
End Interface

Public Class ExternalFileRef
    Public Name As String = ""
    Public FileName As String = ""

    Public Sub New(ByVal name As String, ByVal fileName As String)
        Me.Name = name
        Me.FileName = fileName
    End Sub
End Class

''' <summary>
''' What one zone adds to the page: CSS rules, body HTML, script components and files to write.
''' </summary>
Public Class WebsiteComponents
    Public styles As String = ""
    Public htmlText As String = ""
    Public JSComponents As New List(Of JSComponent)
    Public AdditionalFiles As New List(Of WebFile)
End Class
