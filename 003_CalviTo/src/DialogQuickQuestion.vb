''' <summary>
''' A question with two buttons, shown through JWMsgBox.ShowQuestionBox: the first button returns
''' Yes and the second No, which is what the callers compare with.
''' </summary>
Public Class DialogQuickQuestion

    Public Sub New(ByVal title As String, ByVal question As String, ByVal okText As String, ByVal cancelText As String)
        InitializeComponent()
        Me.Text = title
        tbMessage.Text = question
        btnOK.Text = okText
        btnCancel.Text = cancelText
    End Sub

End Class
