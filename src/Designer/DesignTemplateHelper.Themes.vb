Namespace Designer

    Partial Friend Class DesignTemplateHelper

        ''' <summary>The picture shown for each page style (Thumbnail.gif in its folder).</summary>
        Friend Const ThemeThumbnailFileName As String = "Thumbnail.gif"

        ''' <summary>The installed page styles, the one named selectedTheme marked as chosen.</summary>
        Friend Shared Function GetAvailableThemes(ByVal selectedTheme As String) As ThemeProperties()
            Dim names As String() = SharedUtils.GetAvailableThemeNames()
            Dim themes(names.Length - 1) As ThemeProperties
            For i As Integer = 0 To names.Length - 1
                themes(i) = New ThemeProperties(names(i), SharedUtils.GetDesignThemesPath(names(i), ThemeThumbnailFileName), String.Equals(names(i), selectedTheme, StringComparison.OrdinalIgnoreCase))
            Next
            Return themes
        End Function

    End Class

End Namespace
