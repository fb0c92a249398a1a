Namespace My
    Partial Friend NotInheritable Class MySettings
        ''' <summary>
        ''' Mono's settings provider reads a user setting given in the exe's config back as its
        ''' default; once loaded (also after Reload or Upgrade), a setting still at its default
        ''' takes the config's value.
        ''' </summary>
        Private Sub MySettings_SettingsLoaded(sender As Object, e As System.Configuration.SettingsLoadedEventArgs) Handles Me.SettingsLoaded
            Dim sConfig As String = AppDomain.CurrentDomain.SetupInformation.ConfigurationFile
            If Not IO.File.Exists(sConfig) Then
                Return
            End If
            For Each xmlSetting In XDocument.Load(sConfig).<configuration>.<userSettings>.<WelroVik.My.MySettings>.<setting>
                Dim objProp = Me.Properties(xmlSetting.@name)
                If objProp IsNot Nothing AndAlso CStr(Me(objProp.Name)) = CStr(objProp.DefaultValue) Then
                    Me(objProp.Name) = Convert.ChangeType(xmlSetting.<value>.Value, objProp.PropertyType)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Mono's settings provider writes a value still at its default as empty, also after
        ''' Upgrade or Reload; setting each to its own value just before a Save keeps it.
        ''' </summary>
        Private Sub MySettings_SettingsSaving(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            For Each objProp As System.Configuration.SettingsProperty In Me.Properties
                Me(objProp.Name) = Me(objProp.Name)
            Next
        End Sub
    End Class
End Namespace
