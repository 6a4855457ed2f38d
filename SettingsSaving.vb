Namespace My

    ''' <summary>
    ''' Compiled into both programs. Mono's settings provider writes a setting that was not assigned
    ''' in this run as an empty value, and reads that back at the next start with no fall-back to the
    ''' default. Each setting is assigned its own value before the save, so that defaults, values the
    ''' program set and values changed by hand in user.config are all kept.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Private Sub MySettings_SettingsSaving(sender As Object, e As ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            For Each tProperty As Configuration.SettingsProperty In Properties
                Me(tProperty.Name) = Me(tProperty.Name)
            Next
        End Sub
    End Class

End Namespace
