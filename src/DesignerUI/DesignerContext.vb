' Builds one shared set of designer helpers around a single PageSettings instance and turns bare
' file names into paths under the CodeTelescope folders of the designer's install path. The
' constructor resolves both directories first. It then creates PageSettings and wraps it in a
' SettingsWrapper, and hands both to the four page and helper objects. TreeBuilder reads the Model
' of that wrapper, so it relies on the constructor having run.
Imports GalvaVik.Designer

Namespace DesignerUI
Friend Class CodeTelescopeContext

    Friend Const HtmlFolderPath As String = "\DesignerUI\CodeTelescope\Html\"
    Friend Const ImagesFolderPath As String = "\DesignerUI\CodeTelescope\Images\"
    Friend Const XmlFolderPath As String = "\DesignerUI\CodeTelescope\XML\"
    Friend Const TelescopeFolderPath As String = "\DesignerUI\CodeTelescope\"

    Friend SettingsPath As String
    Friend PathResolver As PageSettings
    Friend ApplicationDirectory As String = ""
    Friend DesignerPath As String = ""
    Friend ProjectHelper As SettingsWrapper
    Friend ImportHelper As ApplicationFileCollector
    Friend ValidationHelper As DataSourceTreeSelector
    Friend ExportHelper As TableFolderPage
    Friend CodeGenerator As StoredProcedurePage

    Friend Sub New()
        DesignerPath = SharedUtils.GetDesignerPath("", "")
        ApplicationDirectory = SharedUtils.GetApplicationDirectory()
        PathResolver = New PageSettings()
        ' ProjectHelper must exist before the four objects below, since each of them receives both
        ' it and PathResolver.
        ProjectHelper = New SettingsWrapper(PathResolver)
        ExportHelper = New TableFolderPage(PathResolver, ProjectHelper)
        ImportHelper = New ApplicationFileCollector(PathResolver, ProjectHelper)
        ValidationHelper = New DataSourceTreeSelector(PathResolver, ProjectHelper)
        CodeGenerator = New StoredProcedurePage(PathResolver, ProjectHelper)
    End Sub

    Friend ReadOnly Property ProjectInfo() As PageSettings
        Get
            Return PathResolver
        End Get
    End Property

    Friend Sub ClearState(ByVal name As String)
    End Sub

    Friend Function GetImagePath(ByVal fileName As String) As String
        ' The parts are joined with no separator check, so a DesignerPath of "C:\Tools" and
        ' "open.png" give "C:\Tools\DesignerUI\CodeTelescope\Images\open.png".
        Return DesignerPath & ImagesFolderPath & fileName
    End Function

    Friend Function GetHtmlPath(ByVal fileName As String) As String
        Return DesignerPath & HtmlFolderPath & fileName
    End Function

    Friend ReadOnly Property TreeBuilder() As CodeTelescopeTreeBuilder
        Get
            Return ProjectHelper.Model
        End Get
    End Property

End Class
End Namespace
