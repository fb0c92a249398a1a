Namespace My
    Partial Friend NotInheritable Class MySettings
        ''' <summary>
        ''' Mono's settings provider writes a value still at its default as empty, also after
        ''' Upgrade or Reload; setting each to its own value just before a Save keeps it.
        ''' </summary>
        Private Sub MySettings_SettingsSaving(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            For Each p As System.Configuration.SettingsProperty In Me.Properties
                Me(p.Name) = Me(p.Name)
            Next
        End Sub
    End Class
End Namespace
