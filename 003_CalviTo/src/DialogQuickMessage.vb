''' <summary>
''' A message with a title and an OK button, shown through JWMsgBox.ShowMsgBox.
''' </summary>
Public Class DialogQuickMessage

    Public Sub New(ByVal title As String, ByVal message As String)
        InitializeComponent()
        Me.Text = title
        tbMessage.Text = message
    End Sub

End Class
