Namespace My

    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' Mono writes every setting that the program never assigned as an empty value, and reads
        ''' that back as empty instead of its default; each value is therefore assigned before saving.
        ''' </summary>
        Public Overrides Sub Save()
            For Each Value As Global.System.Configuration.SettingsPropertyValue In Me.PropertyValues
                Value.PropertyValue = Value.PropertyValue
            Next
            MyBase.Save()
        End Sub

    End Class
End Namespace
