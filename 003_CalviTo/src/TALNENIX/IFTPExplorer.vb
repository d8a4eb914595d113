' Declares the delegate for handlers of ProgressStreamReportEventArgs progress reports from a
' sender.
Namespace TALNENIX
Public Delegate Sub ProgressStreamReportDelegate(ByVal sender As Object, ByVal args As ProgressStreamReportEventArgs)
End Namespace
