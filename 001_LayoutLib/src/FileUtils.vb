''' <summary>
''' Whole-file text read and write; failures come back as False / "" with the reason in err.
''' </summary>
Public Class FileUtils
    Public Shared Function StringToFile(ByVal data As String, ByVal path As String, ByRef err As String) As Boolean
        Try
            IO.File.WriteAllText(path, data)
            Return True
        Catch ex As Exception
            err = ex.Message
            Return False
        End Try
    End Function

    Public Shared Function FileToString(ByVal path As String, ByRef err As String) As String
        Try
            Return IO.File.ReadAllText(path)
        Catch ex As Exception
            err = ex.Message
            Return ""
        End Try
    End Function
End Class

''' <summary>
''' Reads the templates and scripts embedded in this library, by their file name.
''' </summary>
Public Class EmbeddedResource
    Public Shared Function GetByteArray(ByVal name As String, ByRef err As String) As Byte()
        Using s As IO.Stream = GetType(EmbeddedResource).Assembly.GetManifestResourceStream(name)
            If s Is Nothing Then
                err = "Resource not found: " & name
                Return New Byte() {}
            End If
            Dim ms As New IO.MemoryStream()
            s.CopyTo(ms)
            Return ms.ToArray()
        End Using
    End Function

    Public Shared Function GetFile(ByVal name As String, ByRef err As String) As String
        Return Text.Encoding.UTF8.GetString(GetByteArray(name, err))
    End Function
End Class

''' <summary>
''' Serializes objects to and from XML with a given root element name and extra known types.
''' DeSerialize returns Nothing when the text does not hold such an object.
''' </summary>
Public Class ObjectSerializer
    Public Shared Function Serialize(ByVal obj As Object, ByVal rootName As String, Optional ByVal extraTypes As Type() = Nothing) As String
        Dim xs As New Xml.Serialization.XmlSerializer(obj.GetType(), Nothing, extraTypes, New Xml.Serialization.XmlRootAttribute(rootName), Nothing)
        Using sw As New IO.StringWriter()
            xs.Serialize(sw, obj)
            Return sw.ToString()
        End Using
    End Function

    Public Shared Function DeSerialize(ByVal type As Type, ByVal xmlString As String, Optional ByVal rootName As String = Nothing, Optional ByVal extraTypes As Type() = Nothing) As Object
        Try
            Dim xs As New Xml.Serialization.XmlSerializer(type, Nothing, extraTypes, New Xml.Serialization.XmlRootAttribute(If(rootName, type.Name)), Nothing)
            Using sr As New IO.StringReader(xmlString)
                Return xs.Deserialize(sr)
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Class
