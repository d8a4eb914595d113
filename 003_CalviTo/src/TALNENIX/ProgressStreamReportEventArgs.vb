Namespace TALNENIX
''' <summary>
''' Position and length of a stream being read, sent with each progress report.
''' </summary>
Public Class ProgressStreamReportEventArgs
    Inherits EventArgs
    Public StreamPosition As Long
    Public StreamLength As Long
End Class
End Namespace
