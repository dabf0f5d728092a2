Namespace My

    Partial Friend NotInheritable Class MySettings

        ' Mono's settings provider writes every setting not assigned in this run as empty, so each
        ' one is given its own value before it is saved.
        Private Sub MySettings_SettingsSaving(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.SettingsSaving
            For Each prop As System.Configuration.SettingsProperty In Me.Properties
                Me(prop.Name) = Me(prop.Name)
            Next
        End Sub
    End Class
End Namespace
