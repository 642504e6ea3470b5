Namespace Designer

    ''' <summary>
    ''' The appSettings of the open application's Web.config, reached by key name.
    ''' </summary>
    Friend Class WebConfigSettings
        Inherits WebConfigEditor

        Friend Function GetAppSetting(ByVal key As String) As AppSettingsItem
            Return GetSetting(key)
        End Function

        Friend Sub SetAppSetting(ByVal key As String, ByVal value As String)
            SetSettingByName(key, value)
        End Sub

        Friend Sub DeleteAppSetting(ByVal key As String)
            RemoveSetting(key)
        End Sub
    End Class

End Namespace
