' Stands in for the VistaDB database engine (ADO provider VistaDB.Provider and the DDA pack in
' VistaDB.DDA). The database file is a SQLite file at the path given, run through Mono.Data.Sqlite.
' The program's own SQL runs as written, apart from what SQLite cannot parse: CREATE DATABASE
' '<path>' creates and opens the file, and an IDENTITY(1,1) key becomes an INTEGER rowid key.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace VistaDB.Provider
    Public Class VistaDBConnection
        Implements IDisposable
        Friend SQLite As SqliteConnection
        Public Property ConnectionString As String

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        ' The program joins paths with "\"; the file system here takes the local separator.
        Public Sub Open()
            SQLite = New SqliteConnection(ConnectionString.Replace("\"c, IO.Path.DirectorySeparatorChar))
            SQLite.Open()
        End Sub

        Public Sub Close()
            If SQLite IsNot Nothing Then SQLite.Dispose()
            SQLite = Nothing
        End Sub

        Public Function GetSchema(ByVal collectionName As String) As DataTable
            Return SQLite.GetSchema(collectionName)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public Class VistaDBCommand
        Implements IDisposable
        Private mConn As VistaDBConnection
        Private mCmd As New SqliteCommand()
        Public Property CommandText As String

        Public Sub New(ByVal commandText As String, ByVal connection As VistaDBConnection)
            Me.CommandText = commandText
            mConn = connection
        End Sub

        Public ReadOnly Property Parameters() As SqliteParameterCollection
            Get
                Return mCmd.Parameters
            End Get
        End Property

        Public Function ExecuteNonQuery() As Integer
            Dim m As Match = Regex.Match(CommandText, "^\s*CREATE DATABASE '(.*)'\s*;?\s*$", RegexOptions.IgnoreCase)
            If m.Success Then
                mConn.ConnectionString = "Data Source=" & m.Groups(1).Value.Replace("''", "'")
                mConn.Open()
                Return 0
            End If
            Return Prepare().ExecuteNonQuery()
        End Function

        Public Function ExecuteReader() As SqliteDataReader
            Return Prepare().ExecuteReader()
        End Function

        Private Function Prepare() As SqliteCommand
            mCmd.Connection = mConn.SQLite
            mCmd.CommandText = Regex.Replace(CommandText, "\bint NOT NULL IDENTITY\(1,1\)", "INTEGER NOT NULL", RegexOptions.IgnoreCase)
            Return mCmd
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            mCmd.Dispose()
        End Sub
    End Class
End Namespace

Namespace VistaDB.DDA
    Public Interface IVistaDBDDA
        Sub PackDatabase(ByVal fileName As String, ByVal encryptionPhrase As String, ByVal backup As Boolean, ByVal callback As Object)
    End Interface

    ''' <summary>The engine; OpenDDA hands back the engine itself as the direct data access object.</summary>
    Public Class VistaDBEngine
        Implements IVistaDBDDA
        Public Shared ReadOnly Connections As New VistaDBEngine

        Public Function OpenDDA() As IVistaDBDDA
            Return Me
        End Function

        ''' <summary>Compacts the file (VACUUM); with backup, a copy of the file as it was is kept beside it as .bak.</summary>
        Public Sub PackDatabase(ByVal fileName As String, ByVal encryptionPhrase As String, ByVal backup As Boolean, ByVal callback As Object) Implements IVistaDBDDA.PackDatabase
            Dim path As String = fileName.Replace("\"c, IO.Path.DirectorySeparatorChar)
            If backup Then IO.File.Copy(path, path & ".bak", True)
            Using conn As New Provider.VistaDBConnection("Data Source=" & path), cmd As New Provider.VistaDBCommand("VACUUM", conn)
                conn.Open()
                cmd.ExecuteNonQuery()
            End Using
        End Sub
    End Class
End Namespace
