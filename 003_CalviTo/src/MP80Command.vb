''' <summary>
''' Builds command strings behind the qsCommand: prefix. The player's secure group is added in
''' brackets only when group use is enabled in settings and the group matches the configured one
''' exactly, so group A gives [A]qsCommand: followed by the command.
''' </summary>
Public Class MP80Command
    Private Shared basePrefix = "qsCommand:"

    Public Shared Function GetPrefix(p As PlayerObj) As String
        If p.SecureGroup = String.Empty Then
            Return basePrefix
        ElseIf My.Settings.PlayerGroupEnable AndAlso
            String.Compare(p.SecureGroup, My.Settings.PlayerGroup) = 0 Then
            Return $"[{p.SecureGroup}]{basePrefix}"
        Else
            Return basePrefix
        End If
    End Function

    Public Shared Function Format(p As PlayerObj, Command As String) As String
        Return $"{GetPrefix(p)}{Command}"
    End Function

End Class
