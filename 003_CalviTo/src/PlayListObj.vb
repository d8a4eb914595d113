''' <summary>
''' A named list of playlist items. It is stored as XML in the playlist columns of the database.
''' </summary>
Public Class PlayListObj
    Public PlayListName As String = ""
    Public PlayList As New List(Of PlaylistItem)

    ''' <summary>
    ''' A deep copy: the items are copied too, so changing them leaves this list unchanged.
    ''' </summary>
    Public Function Copy() As PlayListObj
        Dim plo As New PlayListObj
        plo.PlayListName = PlayListName
        For Each item As PlaylistItem In PlayList
            plo.PlayList.Add(item.Copy)
        Next
        Return plo
    End Function

    Public Function Serialize() As String
        Dim s As New System.Xml.Serialization.XmlSerializer(GetType(PlayListObj))
        Dim sw As New System.IO.StringWriter
        s.Serialize(sw, Me)
        Return sw.ToString()
    End Function

    Public Shared Function DeSerialize(ByVal xmlString As String) As PlayListObj
        Dim s As New System.Xml.Serialization.XmlSerializer(GetType(PlayListObj))
        Return CType(s.Deserialize(New System.IO.StringReader(xmlString)), PlayListObj)
    End Function

End Class
