''' <summary>
''' Modeless progress bar shown while a batch of files is added; the caller drives ProgressBar1.
''' </summary>
Public Class DialogSimpleProgress

End Class
