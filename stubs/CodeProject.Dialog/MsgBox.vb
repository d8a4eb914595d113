' Stand-in for the CodeProject.Dialog library (MsgBox and DlgBox, message boxes and dialogs
' centred on their owner): shows the plain Windows Forms message box and dialogs.
Namespace CodeProject.Dialog

    Public Class MsgBox

        Public Shared Function Show(text As String) As DialogResult
            Return MessageBox.Show(text)
        End Function

        Public Shared Function Show(text As String, caption As String) As DialogResult
            Return MessageBox.Show(text, caption)
        End Function

        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons) As DialogResult
            Return MessageBox.Show(text, caption, buttons)
        End Function

        Public Shared Function Show(owner As IWin32Window, text As String) As DialogResult
            Return MessageBox.Show(owner, text)
        End Function

        Public Shared Function Show(owner As IWin32Window, text As String, caption As String) As DialogResult
            Return MessageBox.Show(owner, text, caption)
        End Function

        Public Shared Function Show(owner As IWin32Window, text As String, caption As String, buttons As MessageBoxButtons) As DialogResult
            Return MessageBox.Show(owner, text, caption, buttons)
        End Function

    End Class

    Public Class DlgBox

        Public Shared Function ShowDialog(dlg As Form, owner As IWin32Window) As DialogResult
            Return dlg.ShowDialog(owner)
        End Function

        Public Shared Function ShowDialog(dlg As CommonDialog) As DialogResult
            Return dlg.ShowDialog()
        End Function

    End Class

End Namespace
