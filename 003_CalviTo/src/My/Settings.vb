Namespace My

    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' Mono's settings provider writes a setting that was never assigned as an empty value, and the
        ''' next start reads it so: before each save, every setting is assigned its own value.
        ''' </summary>
        Private Sub MySettings_SettingsSaving(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            For Each p As Global.System.Configuration.SettingsProperty In Me.Properties
                Me(p.Name) = Me(p.Name)
            Next
        End Sub

    End Class

End Namespace
