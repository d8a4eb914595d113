' Stand-in for the JWTools utility library (JWTools.Util): escapes a value for a DataTable.Select filter.
Namespace JWTools

    Public Class Util

        ''' <summary>
        ''' quoted: the value goes between single quotes in the filter, so its quotes are doubled.
        ''' </summary>
        Public Shared Function EscapeFilterValue(value As String, quoted As Boolean) As String
            Return If(quoted, value.Replace("'", "''"), value)
        End Function

    End Class

End Namespace
