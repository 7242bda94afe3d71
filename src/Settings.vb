Namespace My

    ''' <summary>
    ''' Mono's settings provider saves an empty value for every setting that was never assigned, and
    ''' its Reset keeps the saved values; both are done here through assignments instead.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings

        Public Overrides Sub Save()
            For Each setting As System.Configuration.SettingsProperty In Properties
                Me(setting.Name) = Me(setting.Name)
            Next
            MyBase.Save()
        End Sub

        Public Shadows Sub Reset()
            For Each setting As System.Configuration.SettingsProperty In Properties
                Me(setting.Name) = System.ComponentModel.TypeDescriptor.GetConverter(setting.PropertyType).ConvertFromInvariantString(CStr(setting.DefaultValue))
            Next
            Save()
        End Sub
    End Class
End Namespace
