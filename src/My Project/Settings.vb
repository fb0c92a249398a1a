Namespace My
    Partial Friend NotInheritable Class MySettings
        ''' <summary>
        ''' Mono's settings provider reads a user setting given in the exe's config back as its
        ''' default; once loaded (also after Reload or Upgrade), a setting still at its default
        ''' takes the config's value.
        ''' </summary>
        Private Sub MySettings_SettingsLoaded(sender As Object, e As System.Configuration.SettingsLoadedEventArgs) Handles Me.SettingsLoaded
            Dim cfg = AppDomain.CurrentDomain.SetupInformation.ConfigurationFile
            If Not IO.File.Exists(cfg) Then Return
            For Each s In XDocument.Load(cfg).<configuration>.<userSettings>.<WelroVik.My.MySettings>.<setting>
                Dim p = Me.Properties(s.@name)
                If p IsNot Nothing AndAlso CStr(Me(p.Name)) = CStr(p.DefaultValue) Then
                    Me(p.Name) = Convert.ChangeType(s.<value>.Value, p.PropertyType)
                End If
            Next
        End Sub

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
