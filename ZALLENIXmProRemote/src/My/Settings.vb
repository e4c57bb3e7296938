Namespace My

    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' Mono writes a setting that still holds its default as an empty value, so the next start
        ''' reads "" (no language, no OPC keys). Assigning each value before the save writes it as it is.
        ''' </summary>
        Private Sub MySettings_SettingsSaving(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            For Each Value As System.Configuration.SettingsPropertyValue In PropertyValues
                Value.PropertyValue = Value.PropertyValue
            Next
        End Sub

    End Class

End Namespace
