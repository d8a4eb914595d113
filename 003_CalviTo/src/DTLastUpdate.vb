''' <summary>
''' Constructed and exposed by DataManagerQS only; no table is created or filled for it.
''' </summary>
Public Class DTLastUpdate
    Inherits CCMServerLib.CCMDataTable
    Public Sub New(ByVal DBI As CCMServerLib.IDBI)
        MyBase.New(DBI)
    End Sub
End Class
