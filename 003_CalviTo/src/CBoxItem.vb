''' <summary>
''' A combo box entry that shows a friendly text and keeps the item's name (its key) and a tag.
''' Two items with the same name are equal.
''' </summary>
Public Class CBoxItem
    Public Name As String
    Public Text As String
    Public Tag As Object

    Public Sub New(ByVal name As String, ByVal text As String, ByVal tag As Object)
        Me.Name = name
        Me.Text = text
        Me.Tag = tag
    End Sub

    ''' <summary>
    ''' "name - description", or the bare name when the description is empty.
    ''' </summary>
    Public Shared Function MakeFriendlyName(ByVal name As String, ByVal desc As String) As String
        If desc.Length > 0 Then Return name & " - " & desc
        Return name
    End Function

    Public Overrides Function ToString() As String
        Return Text
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim other As CBoxItem = TryCast(obj, CBoxItem)
        Return other IsNot Nothing AndAlso other.Name = Name
    End Function

    ' Sorts by display text.
    Public Class CBoxItemComparer
        Implements IComparer(Of CBoxItem)

        Public Function Compare(ByVal x As CBoxItem, ByVal y As CBoxItem) As Integer Implements IComparer(Of CBoxItem).Compare
            Return String.Compare(x.Text, y.Text)
        End Function
    End Class

End Class
