' Stands in for CCMServerLib's database interface (IDBI) and its local-file form DBILocal, which
' hand the CCMDataTable wrappers a connection to the local VistaDB file (here the VistaDB stand-in).
Imports VistaDB.Provider

Namespace CCMServerLib
    Public Interface IDBI
        Function Connect() As VistaDBConnection
    End Interface

    Public Class DBILocal
        Implements IDBI
        Private mConnectionString As String

        ''' <param name="connectionString">"Data Source=&lt;database file&gt;"</param>
        Public Sub New(ByVal connectionString As String)
            mConnectionString = connectionString
        End Sub

        ''' <summary>An open connection to the database file; the caller closes it.</summary>
        Public Function Connect() As VistaDBConnection Implements IDBI.Connect
            Dim conn As New VistaDBConnection(mConnectionString)
            conn.Open()
            Return conn
        End Function
    End Class
End Namespace
