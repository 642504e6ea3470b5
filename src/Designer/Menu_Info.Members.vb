Namespace Designer

Partial Public Class MenuInfo

    ''' <summary>
    ''' "Vertical" when the application's MenuStyle is Vertical, or DefaultToTheme with a theme whose
    ''' menu is vertical (the rule ApplyMenuStyle follows); else "Horizontal".
    ''' </summary>
    Private Function GetOrientation() As String
        Dim menuStyle As String = CStr(AppInfoSettings.Current.GetOptionValue("MenuStyle", "NewAppOptions/MenuControls"))
        If menuStyle = "Vertical" OrElse (menuStyle = "DefaultToTheme" AndAlso DesignerContext.IsThemeMenuVertical(SharedUtils.GetApplicationDirectory())) Then
            Return "Vertical"
        End If
        Return "Horizontal"
    End Function

End Class
End Namespace
