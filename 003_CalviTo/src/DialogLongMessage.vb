''' <summary>
''' A long message (an error list) in a scrolling box, with a title and an OK button.
''' </summary>
Public Class DialogLongMessage

    Public Sub SetTitleAndMessage(ByVal title As String, ByVal message As String)
        Me.Text = title
        tbMessage.Text = message
    End Sub

End Class
