Namespace My
    Partial Friend NotInheritable Class MySettings
        ''' <summary>
        ''' Mono's settings provider keeps on Save only the values read so far and reads the others
        ''' back as empty; reading each once here keeps their defaults.
        ''' </summary>
        Public Sub New()
            For Each p As System.Configuration.SettingsProperty In Me.Properties
                Dim value As Object = Me(p.Name)
            Next
        End Sub
    End Class
End Namespace
