''' <summary>
''' Asks whether to overwrite and records which of four buttons closed the form in Result. Load
''' centers the form on its owner and resets the result to None, so closing without a button leaves
''' None.
''' </summary>
Public Class DialogAskOverwrite

    Enum CustomResult
        None
        Yes
        No
        YesToAll
        NoToall
    End Enum

    Dim mCustomResult As CustomResult

    Public ReadOnly Property Result() As CustomResult
        Get
            Return mCustomResult
        End Get
    End Property


    Private Sub btnYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYes.Click
        mCustomResult = DialogAskOverwrite.CustomResult.Yes
        Me.Close()
    End Sub

    Private Sub btnNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNo.Click
        mCustomResult = DialogAskOverwrite.CustomResult.No
        Me.Close()
    End Sub

    Private Sub btnYesToAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYesToAll.Click
        mCustomResult = DialogAskOverwrite.CustomResult.YesToAll
        Me.Close()
    End Sub

    Private Sub btnNotoAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNotoAll.Click
        mCustomResult = DialogAskOverwrite.CustomResult.NoToall
        Me.Close()
    End Sub

    Private Sub DialogAskOverwrite_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' The form is centered on its Owner, so it must be shown with an owner. For example, an
        ' owner at X=100 that is 800 wide and a dialog 400 wide give X = 100 + (800 - 400) / 2 =
        ' 300.
        Me.Location = New Point(CInt(Owner.Location.X + (Owner.Size.Width - Me.Size.Width) / 2), CInt(Owner.Location.Y + (Owner.Size.Height - Me.Size.Height) / 2))


        ' The reset on each load stops a reused instance from reporting the previous answer.
        mCustomResult = CustomResult.None

    End Sub
End Class
