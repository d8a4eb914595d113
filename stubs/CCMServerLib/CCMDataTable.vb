' Stands in for CCMServerLib.CCMDataTable, the base of the program's DT* table wrappers: an ADO.NET
' DataTable (mDT) that Fill reads from the database table named mDT.TableName and ApplyChangesToDB
' writes back (added, changed and deleted rows, as parameterized SQL). Database columns are matched
' to mDT's columns by position, since some wrappers name their columns after their callers' enums.
Imports VistaDB.Provider

Namespace CCMServerLib
    Public Class CCMDataTable
        Protected mDT As New DataTable
        Private mDBI As IDBI

        Public Sub New()
        End Sub

        Public Sub New(ByVal DBI As IDBI)
            mDBI = DBI
        End Sub

        Public ReadOnly Property Table() As DataTable
            Get
                Return mDT
            End Get
        End Property

        ''' <summary>The value in column col of row, or defaultValue when it is null.</summary>
        Public Function GetData(ByVal row As DataRow, ByVal col As Integer, ByVal defaultValue As Object) As Object
            If row.IsNull(col) Then Return defaultValue
            Return row(col)
        End Function

        Public Sub SetData(ByVal row As DataRow, ByVal col As Integer, ByVal value As Object)
            row(col) = If(value, DBNull.Value)
        End Sub

        ''' <summary>Replaces the rows with those of the database table.</summary>
        Public Function Fill(ByRef err As String) As Boolean
            Try
                Using conn As VistaDBConnection = mDBI.Connect(), cmd As New VistaDBCommand("SELECT * FROM " & mDT.TableName, conn), rd As IDataReader = cmd.ExecuteReader()
                    mDT.Clear()
                    mDT.BeginLoadData()
                    While rd.Read()
                        Dim values(mDT.Columns.Count - 1) As Object
                        For i As Integer = 0 To Math.Min(rd.FieldCount, values.Length) - 1
                            values(i) = rd.GetValue(i)
                        Next
                        mDT.LoadDataRow(values, True)
                    End While
                    mDT.EndLoadData()
                End Using
                Return True
            Catch ex As Exception
                err = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>Writes every pending change to the database in one transaction, then accepts the changes.
        ''' Rows are found by the primary key (by every column where there is none).</summary>
        Public Function ApplyChangesToDB(ByRef err As String) As Boolean
            Dim changes As DataTable = mDT.GetChanges()
            If changes Is Nothing Then Return True
            Try
                Using conn As VistaDBConnection = mDBI.Connect()
                    Dim names As New List(Of String)
                    Using cmd As New VistaDBCommand("SELECT * FROM " & mDT.TableName & " LIMIT 0", conn), rd As IDataReader = cmd.ExecuteReader()
                        For i As Integer = 0 To Math.Min(rd.FieldCount, mDT.Columns.Count) - 1
                            names.Add(rd.GetName(i))
                        Next
                    End Using
                    Dim keys As IEnumerable(Of Integer) = If(mDT.PrimaryKey.Length > 0, mDT.PrimaryKey, mDT.Columns.Cast(Of DataColumn)).Select(Function(c) c.Ordinal)
                    Dim cols As IEnumerable(Of Integer) = Enumerable.Range(0, names.Count)
                    Dim keyWhere As String = " WHERE " & String.Join(" AND ", keys.Select(Function(k) names(k) & "=@k" & k))
                    Execute(conn, "BEGIN", Nothing)
                    For Each r As DataRow In changes.Rows
                        Select Case r.RowState
                            Case DataRowState.Added
                                Execute(conn, "INSERT INTO " & mDT.TableName & " (" & String.Join(",", names) & ") VALUES (" &
                                        String.Join(",", cols.Select(Function(i) "@p" & i)) & ")", r)
                            Case DataRowState.Modified
                                Execute(conn, "UPDATE " & mDT.TableName & " SET " & String.Join(",", cols.Select(Function(i) names(i) & "=@p" & i)) & keyWhere, r)
                            Case DataRowState.Deleted
                                Execute(conn, "DELETE FROM " & mDT.TableName & keyWhere, r)
                        End Select
                    Next
                    Execute(conn, "COMMIT", Nothing)
                End Using
                mDT.AcceptChanges()
                Return True
            Catch ex As Exception
                err = ex.Message
                Return False
            End Try
        End Function

        ' @p<i> is the row's current value of column i, @k<i> its original value (the row as read).
        Private Shared Sub Execute(ByVal conn As VistaDBConnection, ByVal sql As String, ByVal r As DataRow)
            Using cmd As New VistaDBCommand(sql, conn)
                If r IsNot Nothing Then
                    For i As Integer = 0 To r.Table.Columns.Count - 1
                        If r.RowState <> DataRowState.Deleted Then cmd.Parameters.AddWithValue("@p" & i, r(i))
                        If r.RowState <> DataRowState.Added Then cmd.Parameters.AddWithValue("@k" & i, r(i, DataRowVersion.Original))
                    Next
                End If
                cmd.ExecuteNonQuery()
            End Using
        End Sub
    End Class
End Namespace
