Imports System.Management
Imports BaseClasses.Utils

Namespace Designer

Partial Friend Class WizardHelpers

    ''' <summary>
    ''' True when a node of the namespace (the parts between dots and underscores) is a reserved
    ''' word of the designer's list, whatever its case: "MyCompany.Class.Orders" contains one.
    ''' </summary>
    Friend Shared Function ContainsReservedWord(ByVal appNameSpace As String) As Boolean
        For Each node As String In appNameSpace.Split("."c, "_"c)
            If node <> "" AndAlso ReservedWords.Instance.IsReserved(node) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' True when the column's value is entered on a page that adds a record: the database does
    ''' not fill it (identity or computed) and it is not read-only.
    ''' </summary>
    Friend Shared Function IsAddRecordNode(ByVal column As Schema.ColumnDefinition) As Boolean
        Return Not IsColumnFlagSet(column, Definition.columnTags.IDENTITY) AndAlso _
               Not IsColumnFlagSet(column, Definition.columnTags.COMPUTED_IN_DB) AndAlso _
               Not IsColumnFlagSet(column, Definition.columnTags.READ_ONLY)
    End Function

    Private Shared Function IsColumnFlagSet(ByVal column As Schema.ColumnDefinition, ByVal tag As Definition.columnTags) As Boolean
        Return StringUtils.InvariantUCase(Definition.ReadColumnTag(column.Element, tag)) = "Y"
    End Function

    ''' <summary>
    ''' The field list of a table for a page's panel: one entry per column of the table, in its
    ''' order, with the pages its record buttons lead to. With addDefaults each field and its
    ''' label are shown, and a field is editable when its value is entered on an add page (only
    ''' for an editing page, forEditPage). columnInfo is the foreign key linking the table to its
    ''' parent record, for a table shown below one.
    ''' </summary>
    Friend Shared Function GetTablePropertiesList(ByVal tableDefinition As Schema.TableDefinition2, ByVal buttonActions As ButtonActionCatalog, ByVal columnInfo As Schema.ColumnInfo, ByVal forEditPage As Boolean, ByVal addDefaults As Boolean, ByVal dataCache As Schema.ApplicationDataCache) As TablePropertiesList
        Dim list As New TablePropertiesList()
        list.TableDef = tableDefinition
        list.TableName = tableDefinition.GetTableName()
        list.SchemaMgr = dataCache
        list.OneToManyForeignKey = columnInfo
        list.EditPageURL = PanelBuilder.GetEditPageRedirectURL(list.TableName, "Edit", "Record")
        list.NewPageURL = PanelBuilder.GetNewPageRedirectURL(list.TableName, "Add", "Record")
        list.ViewPageURL = PanelBuilder.GetViewPageRedirectURL(list.TableName, "Show", "Record")
        For Each column As Schema.ColumnDefinition In tableDefinition.ColumnDefinitions
            Dim field As New TableProperties()
            field.FieldName = column.FieldName
            field.DisplayName = column.DisplayName
            If addDefaults Then
                field.ShowField = True
                field.ShowLabel = True
                field.Editable = forEditPage AndAlso IsAddRecordNode(column)
            End If
            list.AddTableProperties(field)
        Next
        Return list
    End Function

    ''' <summary>
    ''' Creates the application (or, in edit mode, updates it): its folder, its settings (name,
    ''' namespace, folder, virtual directory and theme, then code language, framework, compiler,
    ''' SQL generation, the formatting and message cultures, the text direction and the
    ''' languages), the project from the language's template for a new application, and the
    ''' theme's files. aiSettings, when given, are the settings to write.
    ''' </summary>
    Friend Shared Sub ProcessApplication(ByVal isEditMode As Boolean, ByVal appShortName As String, ByVal appNameSpace As String, ByVal appDir As String, ByVal appVirtualDir As String, ByVal appCodeLang As CodeLanguage, ByVal appTheme As String, ByVal formatting As String, ByVal messages As String, ByVal isRightToLeftLanguage As Boolean, ByVal frameworkVersion As DesignerSettings.WhichFrameworkVersion, ByVal compiler As DesignerSettings.WhichCompilerValue, ByVal generateStoredProcedures As Boolean, ByVal multiLingual As Boolean, ByVal selectedLanguages As ArrayList, Optional ByVal aiSettings As AppInfoSettings = Nothing)
        If Not isEditMode Then
            CreateAppDirectory(appDir, appShortName)
        End If
        Dim settings As AppInfoSettings = aiSettings
        If settings Is Nothing Then
            settings = AppInfoSettings.GetApplicationSettings(appDir)
        End If
        settings.SetOptionValue("CodeLanguage", DesignerSettings.GetCodeLanguageString(appCodeLang), Nothing)
        settings.SetOptionValue("FrameworkVersion", DesignerSettings.GetFrameworkString(frameworkVersion), Nothing)
        settings.SetOptionValue("CompilerValue", DesignerSettings.GetCompilerString(compiler), Nothing)
        settings.SetOptionValue("GenerateStoredProcedures", generateStoredProcedures.ToString(), Nothing)
        settings.SetOptionValue("Culture", formatting, Nothing)
        settings.SetOptionValue("UICulture", messages, Nothing)
        settings.SetOptionValue("RightToLeft", isRightToLeftLanguage.ToString(), Nothing)
        settings.SetOptionValue("MultiLingual", multiLingual.ToString(), Nothing)
        ' SaveNewApplication writes the settings with the name, folder and theme entries.
        SaveNewApplication(isEditMode, appShortName, appNameSpace, appDir, appVirtualDir, appTheme, settings)
        If multiLingual AndAlso selectedLanguages IsNot Nothing Then
            ResxManager.Instance.SelectedLanguages = selectedLanguages
        End If
        If Not isEditMode Then
            Dim format As ApplicationProjectBuilder.ProjectFileFormatValue = ApplicationProjectBuilder.MapFrameworkToFormat(frameworkVersion)
            ApplicationProjectBuilder.CreateProject(appShortName, appNameSpace, appCodeLang, format, appDir, DesignerUtilities.GetProjectTemplatePath(appCodeLang, format))
            MessageHub.PostMessage(MessageHub.MessageLevel.Information, "Created the project of " & appShortName & ".", MessageHub.MessagePriority.Trace, True)
        End If
        CopyThemeFiles(appDir, appTheme, False, True, Not isEditMode, False, Nothing, isRightToLeftLanguage, False)
        ' The pages link the page style's sheet in the application's Styles folder (../Styles/Style.css).
        AppWizardUtils.CopyThemeFiles(appDir, appTheme, True)
        AppWizardUtils.SetupAppThemeDirection(appDir, isRightToLeftLanguage)
        ' The theme buttons are those of the open application; a new one is not open yet and has
        ' its Shared files from CopyThemeFiles.
        If isEditMode Then UpdateThemeButtons()
    End Sub

    ''' <summary>
    ''' Writes the pages of each table, one of each kind the page definitions list (PageKinds) and
    ''' Application Generation Options tick, into the folder chosen there (PlanPage); overwrite
    ''' also rewrites definitions that exist. onGenerated is called with each page's definition
    ''' file as it is written.
    ''' </summary>
    Private Shared Sub GeneratePages(ByVal tables As Schema.TableDefinition2(), ByVal dataCache As Schema.ApplicationDataCache, ByVal fileChecksums As Checksums, ByVal onGenerated As Schema.PageGenerator.GenerateCallback, ByVal overwrite As Boolean)
        Dim appDirectory As String = SharedUtils.GetApplicationDirectory()
        For Each table As Schema.TableDefinition2 In tables
            Dim folder As String = Checksums.GetTableDirectoryName(table)
            For Each kind As String In PreDefinedPageScanner.GetPageKinds()
                Dim page As PreDefinedPageProperties = PredefinedPageManger.PlanPage(appDirectory, folder, table.GetTableName(), kind)
                If page Is Nothing Then Continue For
                page.PanelProps.TablePropsList = AppWizardUtils.GetDefaultTableProps(CType(table, SchemaManagement.XmlTableDefinition), page.PanelProps.PanelTemplateObj, Nothing, True, Not kind.StartsWith("Show", StringComparison.OrdinalIgnoreCase), Nothing)
                Dim builder As New PreDefinedPageBuilder(page, overwrite, Nothing)
                builder.Process()
                If onGenerated IsNot Nothing Then
                    onGenerated.Invoke(page.DestinationCDFFullPath)
                End If
            Next
        Next
    End Sub

    Private Shared Sub OnPageGenerated(ByVal pagePath As String)
        MessageHub.PostMessage(MessageHub.MessageLevel.Information, "Generated " & pagePath & ".", MessageHub.MessagePriority.Trace, True)
    End Sub

End Class

End Namespace
