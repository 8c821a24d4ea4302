Namespace My
    Partial Friend NotInheritable Class MySettings

        ' Mono writes a setting not read since the start, and never saved before, as an empty value
        ' that reads back blank at the next start (keypad keys lost): each one is set before a save.
        Private Sub MySettings_SettingsSaving(sender As Object, e As Global.System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            For Each valeur As Global.System.Configuration.SettingsPropertyValue In PropertyValues
                Me(valeur.Name) = valeur.PropertyValue
            Next
        End Sub

    End Class
End Namespace
