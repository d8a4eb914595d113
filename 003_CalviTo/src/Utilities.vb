''' <summary>
''' Small shared helpers for display and input checks.
''' </summary>
Public Class Utilities

    ''' <summary>
    ''' A byte count as text in the largest fitting unit, for example 1536 gives "1.50 KB".
    ''' </summary>
    Public Shared Function FormatBigNumber(ByVal bytes As Long) As String
        Dim units As String() = {"bytes", "KB", "MB", "GB", "TB"}
        Dim value As Double = bytes
        Dim u As Integer = 0
        While Math.Abs(value) >= 1024 AndAlso u < units.Length - 1
            value /= 1024
            u += 1
        End While
        If u = 0 Then
            Return String.Format("{0} {1}", bytes, units(0))
        End If
        Return String.Format("{0:0.00} {1}", value, units(u))
    End Function

    ''' <summary>
    ''' True for an IPv4 address written as four numbers 0 to 255 separated by dots.
    ''' </summary>
    Public Shared Function ValidateIPAddress(ByVal ip As String) As Boolean
        Dim parts As String() = ip.Trim().Split("."c)
        If parts.Length <> 4 Then
            Return False
        End If
        For Each part As String In parts
            Dim n As Integer
            If part.Length = 0 OrElse part.Length > 3 OrElse Not part.All(AddressOf Char.IsDigit) OrElse Not Integer.TryParse(part, n) OrElse n > 255 Then
                Return False
            End If
        Next
        Return True
    End Function

End Class
