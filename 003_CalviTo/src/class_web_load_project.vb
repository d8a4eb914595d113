' Defines two XML-serialized project records, each holding a URL, an output folder, default pl and
' layout strings, and a list of schedules. Both use ObjectSerializer, passing their class name.
' Their fields map to the same element names, and the second type can be built from the first.
Imports DorsatiaAPI
Imports LayoutLib

Public Class WebLoaderProject

    ''' <summary>
    ''' url to a list of webs in the QSPro XMl format, optionally using WebLoader.cs XML extensions
    ''' </summary>
    <System.Xml.Serialization.XmlElement("url")>
    Public url_to_web_folder As String = ""
    ''' <summary>
    ''' The field name differs from its element name, so XML written from either class uses
    ''' output_folder.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("output_folder")>
    Public ouput_folder As String = ""
    <System.Xml.Serialization.XmlElement("default_pl")>
    Public default_pl As String = ""
    <System.Xml.Serialization.XmlElement("default_layout")>
    Public default_layout As String = ""
    ''' <summary>
    ''' XmlElement on a list writes each schedule as a repeated sibling "schedule" element, with no
    ''' wrapping list element.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("schedule")>
    Public schedules As New List(Of WLPSchedule)

    Public Function Serialize() As String
        Return ObjectSerializer.Serialize(Me, "WebLoaderProject")
    End Function
    Public Shared Function DeSerialize(ByVal xmlString As String) As WebLoaderProject
        Return ObjectSerializer.DeSerialize(GetType(WebLoaderProject), xmlString)
    End Function

End Class
Public Class WebLoaderProject2

    ''' <summary>
    ''' url to a list of webs in the QSPro XMl format, optionally using WebLoader.cs XML extensions
    ''' </summary>
    <System.Xml.Serialization.XmlElement("url")>
    Public url_to_web_folder As String = ""
    <System.Xml.Serialization.XmlElement("output_folder")>
    Public output_folder As String = ""
    <System.Xml.Serialization.XmlElement("default_pl")>
    Public default_pl As String = ""
    <System.Xml.Serialization.XmlElement("default_layout")>
    Public default_layout As String = ""
    <System.Xml.Serialization.XmlElement("schedule")>
    Public schedules As New List(Of WLPSchedule2)

    Public Function Serialize() As String
        Return ObjectSerializer.Serialize(Me, "WebLoaderProject2")
    End Function

    Public Shared Function DeSerialize(ByVal xmlString As String) As WebLoaderProject2
        Return ObjectSerializer.DeSerialize(GetType(WebLoaderProject2), xmlString)
    End Function

    ''' <summary>
    ''' Copies every field across and converts each schedule in order through
    ''' WLPSchedule2.ConvertFromObsoleteWLPSchedule. The argument must not be Nothing, because its
    ''' fields are read directly.
    ''' </summary>
    Public Shared Function ConvertFromObsoleteWebLoaderProject(ByVal old As WebLoaderProject) As WebLoaderProject2
        Dim project2 As New WebLoaderProject2()
        project2.url_to_web_folder = old.url_to_web_folder
        ' The old field's name differs from the new one, but both map to the output_folder
        ' element.
        project2.output_folder = old.ouput_folder
        project2.default_pl = old.default_pl
        project2.default_layout = old.default_layout
        For Each sched As WLPSchedule In old.schedules
            project2.schedules.Add(WLPSchedule2.ConvertFromObsoleteWLPSchedule(sched))
        Next

        Return project2
    End Function


End Class
