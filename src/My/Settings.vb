Namespace My

    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' Mono's settings provider writes a setting that still holds its default as an empty
        ''' value, which the next start then reads instead of the default. Assigning each setting
        ''' its own value before the save has it written as it is.
        ''' </summary>
        Private Sub MySettings_SettingsSaving(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            For Each wProperty As System.Configuration.SettingsProperty In Me.Properties
                Me(wProperty.Name) = Me(wProperty.Name)
            Next
        End Sub

    End Class

End Namespace
