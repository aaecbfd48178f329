Namespace My

    ''' <summary>
    ''' Mono's settings provider trims each stored value as it reads it back, and saves a setting
    ''' that still holds its default as "". The top-players lists may begin or end with vbNewLine
    ''' (the empty first name, say), so each value is saved between brackets, which come off
    ''' again when the settings load.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings

        Public Overrides Sub Save()
            For Each Value As Global.System.Configuration.SettingsPropertyValue In Me.PropertyValues
                Value.PropertyValue = "[" & Value.PropertyValue & "]"
            Next
            MyBase.Save()
            Unframe()
        End Sub

        Private Sub MySettings_SettingsLoaded(ByVal sender As Object, ByVal e As Global.System.Configuration.SettingsLoadedEventArgs) Handles Me.SettingsLoaded
            Unframe()
        End Sub

        Private Sub Unframe()
            For Each Value As Global.System.Configuration.SettingsPropertyValue In Me.PropertyValues
                Dim Text As String = Value.PropertyValue
                If Text.StartsWith("[") And Text.EndsWith("]") Then
                    Value.PropertyValue = Text.Substring(1, Text.Length - 2)
                End If
            Next
        End Sub
    End Class
End Namespace
