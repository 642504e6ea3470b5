Option Strict On
Option Explicit On

Imports System.IO

Namespace Designer
	Partial Friend Class DesignerOptions

        ''' <summary>
        ''' Points the options at the appSettings of Designer.config in the designer folder and loads
        ''' the stored values into the shared instance; a missing file or key keeps the default.
        ''' </summary>
        Private Shared Sub InitializeAppSettings()
            SettingsFilePath = SharedUtils.GetDesignerPath("", "Designer.config")
            If Not File.Exists(SettingsFilePath) Then Return
            SettingsEditor = New AppSettingsEditor(SettingsFilePath)
            Dim o As DesignerOptions = SharedInstance
            o.GenerateSampleCodeValue = GetAppSetting(DesignerSettings.ConfigurationKey.EnsurePreviousVersionsOfColumnsThatAreBeingOverride, o.GenerateSampleCodeValue)
            o.IncludeCommentsValue = GetAppSetting(DesignerSettings.ConfigurationKey.RenderThemeInViewMode, o.IncludeCommentsValue)
            o.UseTransactionsValue = GetAppSetting(DesignerSettings.ConfigurationKey.MarkLinkColumnsAsReadOnly, o.UseTransactionsValue)
            o.GenerateViewsValue = GetAppSetting(DesignerSettings.ConfigurationKey.AllowsEditingInGrid, o.GenerateViewsValue)
            o.UseAsyncAccessValue = GetAppSetting(DesignerSettings.ConfigurationKey.AddSummaryRowToGrids, o.UseAsyncAccessValue)
            o.EmitDebugInfoValue = GetAppSetting(DesignerSettings.ConfigurationKey.MarkFieldsOnAspxAsRequired, o.EmitDebugInfoValue)
            o.OverwriteFilesValue = GetAppSetting(DesignerSettings.ConfigurationKey.IncludePkeyFieldsInSearchForeignKeySelectionList, o.OverwriteFilesValue)
            Integer.TryParse(GetAppSetting(DesignerSettings.ConfigurationKey.NumberOfMostRecentProjectsToRemember), o.RetryCountValue)
            o.DatabaseNameValue = GetAppSetting(DesignerSettings.ConfigurationKey.ListOfMostRecentProjectsToRemember)
            o.ServerNameValue = GetAppSetting(DesignerSettings.ConfigurationKey.LocationOfBRToGalvaVikHelperDll)
            o.TableNameValue = GetAppSetting(DesignerSettings.ConfigurationKey.DefaultPrimaryKeyName)
            o.LastGeneratedValue = GetAppSetting(DesignerSettings.ConfigurationKey.RegenerateFilesOlderThan.ToString(), o.LastGeneratedValue)
            o.OutputNamespaceValue = GetAppSetting(DesignerSettings.ConfigurationKey.OutputNamespace)
            o.OutputDirectoryValue = GetAppSetting(DesignerSettings.ConfigurationKey.OutputDirectory)
            o.ApplicationNameValue = GetAppSetting(DesignerSettings.ConfigurationKey.ApplicationName)
            o.ConnectionNameValue = If(GetAppSetting(DesignerSettings.ConfigurationKey.NamespaceGroupForSubNamespace), o.ConnectionNameValue)
            o.RootNamespaceValue = If(GetAppSetting(DesignerSettings.ConfigurationKey.RootNamespace), o.RootNamespaceValue)
            Dim text As String = GetAppSetting(DesignerSettings.ConfigurationKey.CodeLanguage)
            If text IsNot Nothing Then o.LanguageValue = DesignerSettings.GetCodeLanguageFromString(text)
            text = GetAppSetting(DesignerSettings.ConfigurationKey.WhichDatabaseType)
            If text IsNot Nothing AndAlso [Enum].IsDefined(GetType(DesignerSettings.WhichDatabaseTypeValue), text) Then o.DatabaseTypeValue = CType([Enum].Parse(GetType(DesignerSettings.WhichDatabaseTypeValue), text), DesignerSettings.WhichDatabaseTypeValue)
            Dim framework As DesignerSettings.WhichFrameworkVersion = DesignerSettings.GetFrameworkFromString(GetAppSetting(DesignerSettings.ConfigurationKey.FrameworkVersion))
            If framework <> DesignerSettings.WhichFrameworkVersion.Unknown Then o.FrameworkVersionValue = framework
            text = GetAppSetting(DesignerSettings.ConfigurationKey.WhichCompiler)
            If text IsNot Nothing Then o.CompilerTypeValue = DesignerSettings.GetCompilerFromString(text)
        End Sub

	End Class
End Namespace
