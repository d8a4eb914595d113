Imports System.Reflection
Imports System.Windows.Forms
Imports CalviTo
Imports CCMServerLib

Public Class DialogsTests
    Implements IDisposable

    Private ReadOnly mDir As String = Path.Combine(Path.GetTempPath(), "dialogstests_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(mDir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(mDir, True)
    End Sub

    ''' <summary>
    ''' Runs onShown once, on the UI thread, the next time form becomes visible (a modal dialog is
    ''' shown by the code under test).
    ''' </summary>
    Private Shared Sub WhenShown(ByVal form As Form, ByVal onShown As Action)
        Dim h As EventHandler = Nothing
        h = Sub(s, e)
                If Not form.Visible Then Return
                RemoveHandler form.VisibleChanged, h
                form.BeginInvoke(onShown)
            End Sub
        AddHandler form.VisibleChanged, h
    End Sub

    <Fact>
    Public Sub GPIOTransition_FadeComesBackAsFade()
        Dim tr As New GPIOTransition(GPIOTransition.TRANSITION_TYPE_FADE, 2500, System.Drawing.Color.Black.ToArgb, "bg.png", 0, 1, 500)
        Dim back As New GPIOTransition(tr.ToTransitionDefString)
        Assert.True(back.isValid())
        Assert.Equal(GPIOTransition.TRANSITION_TYPE_FADE, back.TransitionType)
        Assert.Equal(2500, back.Duration)
        Assert.Equal("bg.png", back.Image)
    End Sub

    <Fact>
    Public Sub DialogStatus_StartsItsRequestWhenShown_AndTakesTheLoaderEventsFromItsThread()
        Dim loader As New TNETLoader()
        Dim dlg As New DialogStatus
        loader.SetTLEventHandler(Sub(eo As TNETLoader.TLEventObj)
                                     dlg.AddMessage(eo.Message, False)
                                     If eo.EventType = TNETLoader.TLEventType.ETOperationComplete Then dlg.EnableOKButton(True)
                                 End Sub)
        dlg.SetTitle("Stop Player")
        dlg.SetInitialMessage("")
        dlg.EnableOKButton(False)
        dlg.SetLoaderRequest(loader, TNETLoader.Commands.stop_play, New TNETLoader.StatusData With {.players = New List(Of PlayerObj)})

        Dim t As New Timer With {.Interval = 50}
        Dim waited As Integer = 0
        AddHandler t.Tick, Sub()
                               waited += 1
                               If dlg.OK_Button.Enabled OrElse waited > 200 Then
                                   t.Stop()
                                   dlg.Close()
                               End If
                           End Sub
        t.Start()
        dlg.ShowDialog()

        Assert.True(dlg.OK_Button.Enabled)
        Assert.False(dlg.Cancel_Button.Enabled)
        Assert.Contains("Stop operation complete", dlg.tbMessages.Text)
        loader.Close(Nothing)
    End Sub

End Class
