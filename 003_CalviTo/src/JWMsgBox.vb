''' <summary>
''' Wraps the CodeProject DlgBox helper to show message and question dialogs over an owner window.
''' The untitled overloads pass an empty title, and ShowQuestionBox returns the dialog's result.
''' </summary>
Public Class JWMsgBox
    Public Shared Sub ShowMsgBox(Owner As IWin32Window, title As String, message As String)
        CodeProject.Dialog.DlgBox.ShowDialog(New DialogQuickMessage(title, message), Owner)
    End Sub
    Public Shared Sub ShowMsgBox(Owner As IWin32Window, message As String)
        CodeProject.Dialog.DlgBox.ShowDialog(New DialogQuickMessage("", message), Owner)
    End Sub
    Public Shared Function ShowQuestionBox(Owner As IWin32Window, question As String, OKString As String, CancelString As String) As DialogResult
        Return CodeProject.Dialog.DlgBox.ShowDialog(New DialogQuickQuestion("", question, OKString, CancelString), Owner)
    End Function
End Class
