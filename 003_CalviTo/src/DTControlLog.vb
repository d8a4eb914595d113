''' <summary>
''' Constructed and exposed by DataManagerQS only; no table is created or filled for it.
''' </summary>
Public Class DTControlLog
    Inherits CCMServerLib.CCMDataTable
    Public Sub New()
        MyBase.New()
    End Sub
End Class
