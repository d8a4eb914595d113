Imports System.Text
''' <summary>
''' Container zone that wraps every child zone's output in one div with the zone's web-safe name as
''' its id.
''' </summary>
Public Class LZChangeArea
    Inherits LayoutLib.LayoutZone
    Implements IExternalReferences, LayoutLib.IWebsiteCreator

    Public ChangeAreas As List(Of LZMultiZone) = New List(Of LZMultiZone)


#Region "Website components"

    ''' <summary>
    ''' Has no styles or files of its own; all of them come from the child zones.
    ''' </summary>
    Private Function GeneratedStyles(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As String
        'For PPT and VIDEO Website Type we will not generate images
        Return ""
    End Function
    Private Function GetAdditionalFileList(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As List(Of WebFile)
        'For PPT and VIDEO Website Type we will not generate images

        Return New List(Of WebFile)
    End Function

#Region "IExternalReferences Implementation"
    ''' <summary>
    ''' Child zones' external files are not reported through this zone.
    ''' </summary>
    Public Function GetExternalRefs() As List(Of LayoutLib.ExternalFileRef) Implements LayoutLib.IExternalReferences.GetExternalRefs
        Return New List(Of LayoutLib.ExternalFileRef) 'nothing todo
    End Function

    Public Sub SetExternalRef(ByVal efr As LayoutLib.ExternalFileRef) Implements LayoutLib.IExternalReferences.SetExternalRef
        'nothing todo
    End Sub
#End Region

    Public Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents
        Dim rv As New WebsiteComponents()
        rv.styles = GeneratedStyles(websiteType, boptsMask, cc, outputFilePrefix, EditMode)
        rv.JSComponents = New List(Of JSComponent)
        rv.AdditionalFiles = GetAdditionalFileList(websiteType, boptsMask, cc, outputFilePrefix, EditMode)

        'Create default DIV, it will be used in both cases - if we have change area components or not
        Dim html As New StringBuilder
        Dim changeAreaID As String = WebsiteUtil.WebSafeName(Me.Name)
        ' The div is written even when ChangeAreas is empty.
        html.AppendLine(String.Format("    <div id=""{0}"">", changeAreaID))
        For Each mz As LZMultiZone In ChangeAreas
            For Each lz As LayoutZone In mz.LayoutZones
                'this is needed if zone change area contains another change area (ex. message card)
                Dim rv1 As WebsiteComponents = CType(lz, IWebsiteCreator).CreateWebsiteComponents(websiteType, boptsMask, cc, String.Format("{0}_{1}", outputFilePrefix, changeAreaID), EditMode)
                html.Append(rv1.htmlText)
                ' Child styles are concatenated in ChangeAreas order, then zone order.
                rv.styles &= rv1.styles
                rv.JSComponents.AddRange(rv1.JSComponents)
                rv.AdditionalFiles.AddRange(rv1.AdditionalFiles)

            Next
        Next
        html.AppendLine("    </div>")
        rv.htmlText = html.ToString()
        Return rv
    End Function

#End Region


End Class
