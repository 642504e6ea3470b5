Imports System.IO

Namespace Designer

    Partial Friend Class DesignerOptions

        ''' <summary>
        ''' Opens Designer.config in the designer folder (when it exists) and reads the saved
        ''' options into the fields; an option not saved keeps its default.
        ''' </summary>
        Private Shared Sub InitializeAppSettings()
            ' The path is assigned even when the file is missing. In that case SettingsEditor is
            ' not assigned and every field keeps its default.
            SettingsFilePath = SharedUtils.GetDesignerPath("", "Designer.config")
            If Not File.Exists(SettingsFilePath) Then Return
            SettingsEditor = New AppSettingsEditor(SettingsFilePath)

            With SharedInstance
                ' A key that is absent comes back as Nothing and becomes "", which
                ' GetCodeLanguageFromString reads as VB. Any text other than the C# forms also
                ' reads as VB.
                .LanguageValue = DesignerSettings.GetCodeLanguageFromString(If(GetAppSetting(DesignerSettings.ConfigurationKey.CodeLanguage), ""))
                ' The two-argument GetAppSetting calls pass the field's current value as the
                ' second argument, so the field's own default is what they fall back on.
                .GenerateSampleCodeValue = GetAppSetting(DesignerSettings.ConfigurationKey.EnsurePreviousVersionsOfColumnsThatAreBeingOverride, .GenerateSampleCodeValue)
                .IncludeCommentsValue = GetAppSetting(DesignerSettings.ConfigurationKey.RenderThemeInViewMode, .IncludeCommentsValue)
                .UseTransactionsValue = GetAppSetting(DesignerSettings.ConfigurationKey.MarkLinkColumnsAsReadOnly, .UseTransactionsValue)
                .GenerateViewsValue = GetAppSetting(DesignerSettings.ConfigurationKey.AllowsEditingInGrid, .GenerateViewsValue)
                .UseAsyncAccessValue = GetAppSetting(DesignerSettings.ConfigurationKey.AddSummaryRowToGrids, .UseAsyncAccessValue)
                .EmitDebugInfoValue = GetAppSetting(DesignerSettings.ConfigurationKey.MarkFieldsOnAspxAsRequired, .EmitDebugInfoValue)
                .OverwriteFilesValue = GetAppSetting(DesignerSettings.ConfigurationKey.IncludePkeyFieldsInSearchForeignKeySelectionList, .OverwriteFilesValue)
                .LastGeneratedValue = GetAppSetting(DesignerSettings.ConfigurationKey.RegenerateFilesOlderThan.ToString(), .LastGeneratedValue)

                Dim retries As Integer
                ' A key that is missing or not a whole number leaves RetryCountValue unchanged;
                ' "5" sets it to 5.
                If Integer.TryParse(GetAppSetting(DesignerSettings.ConfigurationKey.NumberOfMostRecentProjectsToRemember), retries) Then .RetryCountValue = retries
                ' Unlike the two assignments further down, these assign the text as returned, with
                ' no fallback to the current value.
                .DatabaseNameValue = GetAppSetting(DesignerSettings.ConfigurationKey.ListOfMostRecentProjectsToRemember)
                .ServerNameValue = GetAppSetting(DesignerSettings.ConfigurationKey.LocationOfBRToGalvaVikHelperDll)
                .TableNameValue = GetAppSetting(DesignerSettings.ConfigurationKey.DefaultPrimaryKeyName)
                .OutputNamespaceValue = GetAppSetting(DesignerSettings.ConfigurationKey.OutputNamespace)
                .OutputDirectoryValue = GetAppSetting(DesignerSettings.ConfigurationKey.OutputDirectory)
                .ApplicationNameValue = GetAppSetting(DesignerSettings.ConfigurationKey.ApplicationName)
                ' If(...) keeps the current value when GetAppSetting gives Nothing.
                .ConnectionNameValue = If(GetAppSetting(DesignerSettings.ConfigurationKey.NamespaceGroupForSubNamespace), .ConnectionNameValue)
                .RootNamespaceValue = If(GetAppSetting(DesignerSettings.ConfigurationKey.RootNamespace), .RootNamespaceValue)

                ' Only text that GetFrameworkFromString recognises replaces the default. "3.5"
                ' sets V3_5, while "3" or a misspelled name gives Unknown and leaves
                ' FrameworkVersionValue alone.
                Dim framework As String = GetAppSetting(DesignerSettings.ConfigurationKey.FrameworkVersion)
                If framework IsNot Nothing AndAlso DesignerSettings.GetFrameworkFromString(framework) <> DesignerSettings.WhichFrameworkVersion.Unknown Then
                    .FrameworkVersionValue = DesignerSettings.GetFrameworkFromString(framework)
                End If
                Dim compiler As String = GetAppSetting(DesignerSettings.ConfigurationKey.WhichCompiler)
                ' Any text that is present is taken, and anything but DEVENV, in any case, becomes
                ' Framework.
                If compiler IsNot Nothing Then .CompilerTypeValue = DesignerSettings.GetCompilerFromString(compiler)
                Dim databaseType As DesignerSettings.WhichDatabaseTypeValue
                ' Enum.TryParse accepts a member name such as "Oracle"; text it rejects leaves
                ' DatabaseTypeValue unchanged.
                If [Enum].TryParse(GetAppSetting(DesignerSettings.ConfigurationKey.WhichDatabaseType), databaseType) Then .DatabaseTypeValue = databaseType
            End With
        End Sub

    End Class

End Namespace
