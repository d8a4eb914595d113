' Keeps a list of files, each with a name, size and numeric file type, and converts it to and from
' SmartFileList, whose items carry the type in their Tag. Files can be added, or removed singly by
' name and type. They can also be removed in bulk when they also appear in another SmartFileList,
' or cleared. The list can report its total size and be turned to XML and back through
' ObjectSerializer under the name ExistingListObj.
Imports LayoutLib

Public Class ExistingListObj
    Public Enum MP500FileTypes
        Video = 0
        Audio = 1
        Picture = 2
        Playlist = 3
        Browser = 4
        Config = 5
        Archive = 6
    End Enum

    Public Class FileItem
        Public Name As String
        Public Size As Long
        ''' <summary>
        ''' Stored as Integer rather than the enum. The removal methods compare it against CInt of
        ''' an MP500FileTypes value.
        ''' </summary>
        Public MP500Type As Integer
    End Class

    Private m_Files As New List(Of FileItem)

    Public Sub New()

    End Sub

    Public Sub New(ByVal PList As SmartFileList)
        For Each f In PList.List
            Dim NewFile As New FileItem
            NewFile.Name = f.Name
            NewFile.Size = f.Size

            ' An item with no Tag keeps the default 0, which equals the Video value.
            If Not IsNothing(f.Tag) Then
                NewFile.MP500Type = Convert.ToInt32(f.Tag)
            End If

            m_Files.Add(NewFile)
        Next
    End Sub 'New

    Public Property FileList() As List(Of FileItem)
        Get
            Return m_Files
        End Get
        Set(ByVal value As List(Of FileItem))
            m_Files = value
        End Set
    End Property

    Public Sub AddFile(ByVal fname As String, ByVal fsize As Long, ByVal type As MP500FileTypes)
        Dim NewFile As New FileItem
        NewFile.Name = fname
        NewFile.Size = fsize
        NewFile.MP500Type = type
        m_Files.Add(NewFile)
    End Sub 'AddFile

    ''' <summary>
    ''' Sizes are summed as Long. An empty list gives 0.
    ''' </summary>
    Public Function TotalFileSize() As Long
        Dim Total As Long = 0

        For Each f In m_Files
            Total += f.Size
        Next

        Return Total
    End Function

    Public Sub RemoveFile(ByVal name As String, ByVal FileType As MP500FileTypes)
        Dim RemoveList As New List(Of FileItem)

        For Each f In m_Files
            ' Name and type must both match, and Exit For stops at the first hit, so only one
            ' entry goes even when duplicates exist.
            If f.Name = name AndAlso CInt(FileType) = f.MP500Type Then
                RemoveList.Add(f)
                Exit For
            End If
        Next

        ' Removal happens after the scan because changing a List while a For Each runs over it
        ' throws.
        For Each f In RemoveList
            m_Files.Remove(f)
        Next
    End Sub 'RemoveFile

    Public Sub RemoveFiles(ByVal sfl As SmartFileList)
        ' Compare our files to the passed-in SmartFileList
        ' Remove the files if they are both on our List and the 
        ' passed-in one
        ' If they only exist in ours they are left alone

        Dim RemoveList As New List(Of FileItem)

        For Each f In m_Files
            For Each fl As SmartFileItem In sfl.List
                ' fl.Tag must unbox to the enum, as the Integer set by GetSmartFileList does. A
                ' boxed value of another type, such as Long, makes DirectCast throw.
                Dim SFIType As MP500FileTypes = DirectCast(fl.Tag, MP500FileTypes)
                If f.Name = fl.Name AndAlso CInt(SFIType) = f.MP500Type Then
                    RemoveList.Add(f)
                    Exit For
                End If
            Next
        Next

        ' Every entry of ours with a matching name and type in sfl goes. Entries found only in our
        ' list stay.
        For Each f In RemoveList
            m_Files.Remove(f)
        Next
    End Sub 'RemoveFiles

    Public Sub RemoveAll()
        m_Files.Clear()
    End Sub 'RemoveAll

    Public Function GetSmartFileList() As SmartFileList
        Dim SFL As New SmartFileList

        For Each f In m_Files
            Dim NewSFI As New SmartFileItem(f.Name, f.Size)
            ' Tag receives the Integer type code, which the SmartFileList constructor of this
            ' class reads back with Convert.ToInt32.
            NewSFI.Tag = f.MP500Type
            SFL.Add(NewSFI)
        Next

        Return SFL
    End Function

    Public Function Serialize() As String
        Return ObjectSerializer.Serialize(Me, "ExistingListObj")
    End Function 'Serialize

    Public Function Serialize(ByVal extraTypes As System.Collections.Generic.List(Of System.Type)) As String
        Return ObjectSerializer.Serialize(Me, "ExistingListObj", extraTypes.ToArray)
    End Function 'Serialize

    Public Shared Function DeSerialize(ByVal xmlString As String) As ExistingListObj
        Return CType(ObjectSerializer.DeSerialize(GetType(ExistingListObj), xmlString), ExistingListObj)
    End Function 'Deserialize

    Public Shared Function DeSerialize(ByVal xmlString As String, ByVal extraTypes As System.Collections.Generic.List(Of System.Type)) As ExistingListObj
        Return CType(ObjectSerializer.DeSerialize(GetType(ExistingListObj), xmlString, "ExistingListObj", extraTypes.ToArray), ExistingListObj)
    End Function 'Deserialize

End Class
