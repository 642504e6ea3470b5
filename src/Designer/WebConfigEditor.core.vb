Imports System.Management
Imports System.Xml

Namespace Designer

Partial Friend Class WebConfigEditor

    ''' <summary>
    ''' Writes the application's code language into the compilation element of its Web.config
    ''' (defaultLanguage "c#" or "vb"), so the pages are compiled with it.
    ''' </summary>
    Friend Shared Sub ApplyCompilerSettings()
        Dim editor As New WebConfigEditor()
        Dim language As String = "vb"
        If AppInfoSettings.Current.GetCodeLanguageFromString() = CodeLanguage.CSharp Then
            language = "c#"
        End If
        If editor.SetSystemWebAttribute("compilation", "defaultLanguage", language) Then
            editor.Save()
        End If
    End Sub

    ''' <summary>
    ''' Writes the application's framework into the compilation element of its Web.config: a
    ''' 4.0 application gets targetFramework="4.0"; older frameworks do not know the attribute, so
    ''' it is removed for them.
    ''' </summary>
    Friend Shared Sub ApplyFrameworkSettings()
        Dim editor As New WebConfigEditor()
        If AppInfoSettings.Current.GetFrameworkFromString() = DesignerSettings.WhichFrameworkVersion.Framework40 Then
            If editor.SetSystemWebAttribute("compilation", "targetFramework", "4.0") Then
                editor.Save()
            End If
        Else
            Dim compilation As XmlElement = TryCast(editor.GetSystemWebElement("compilation"), XmlElement)
            If compilation IsNot Nothing AndAlso compilation.HasAttribute("targetFramework") Then
                compilation.RemoveAttribute("targetFramework")
                editor.Save()
            End If
        End If
    End Sub

End Class

End Namespace
