' Upgrades a project whose ProjectVersion is below 3.0.0. UpgradeFromOldVersion backs up or
' deletes generated code files by suffix, then copies a fixed set of shared template files into
' the project and replaces template tokens in the copies. It then patches menu and default page
' markup, and finally backs up and saves the project file. UpdateButtonAttributes works on one
' component definition at a time: it sorts the button groups and, through CollectSelfConsumers,
' moves event bindings that a button produces into that button's Consumers attribute. Both methods
' change the definition in place, so a binding moved once is gone from its original list. The copy
' helpers choose .cs or .vb files from the configured code language and skip any template file
' that does not exist.
Imports System.IO
Imports System.Management
Imports System.Text
Imports BaseClasses.Utils

Namespace Designer

    Partial Friend Class ProjectUpgrader

        ''' <summary>
        ''' Sorts every attribute group of the definition in one pass, then runs three passes in a
        ''' fixed order: save buttons, plain buttons, redirect buttons. A group typed Button,
        ''' LinkButton, ImageButton or PushButton goes into exactly one of plainButtons or
        ''' redirectButtons. It also goes into saveButtons when its name is savebutton in any letter
        ''' case. Because the save pass runs first, the later pass reads the Consumers value it
        ''' already rewrote. Returns True when at least one button-typed group was found, whether or
        ''' not any value changed.
        ''' </summary>
        Private Function UpdateButtonAttributes(ByVal definition As ComponentDefinitions.ComponentDefinition) As Boolean
            ' Groups holding any event bindings, of any type; CollectSelfConsumers later strips
            ' button-produced bindings out of these lists.
            Dim boundGroups As New ArrayList(10)
            Dim plainButtons As New ArrayList(10)
            Dim redirectButtons As New ArrayList(10)
            Dim saveButtons As New ArrayList(1)
            Dim group As ComponentDefinitions.ComponentAttributeGroup
            For Each group In definition.GetAttributeGroups().Values
                If Not group.eventBindings Is Nothing AndAlso group.eventBindings.Count > 0 Then
                    boundGroups.Add(group)
                End If
                ' A group without a Type attribute is only considered as a binding holder, never
                ' as a button.
                If (group.IsAttributePresent("Type")) Then
                    Dim groupType As String = group.GetAttribute("Type")
                    If Not ((groupType = "Button") OrElse (groupType = "LinkButton") OrElse (groupType = "ImageButton") OrElse (groupType = "PushButton")) Then
                        Continue For
                    End If
                    ' Only the plain Button type stores its properties under the P_Button- prefix;
                    ' the other three button types use the bare key, and the same rule picks every
                    ' key below.
                    Dim redirectUrlKey As String = "RedirectURL"
                    If groupType = "Button" Then
                        redirectUrlKey = "P_Button-RedirectURL"
                    End If
                    ' The list is chosen by whether the redirect URL property exists; its value is
                    ' only checked later, in the redirect pass.
                    If group.IsPropertyExists(redirectUrlKey, False) Then
                        redirectButtons.Add(group)
                    Else
                        plainButtons.Add(group)
                    End If
                    If group.IsAttributePresent("Name") Then
                        Dim buttonName As String = group.GetAttribute("Name")
                        ' Names are compared after invariant upper-casing, so SaveButton,
                        ' saveButton and SAVEBUTTON all qualify; a blank or whitespace name never
                        ' does.
                        If Not buttonName Is Nothing AndAlso buttonName.Trim() <> "" AndAlso StringUtils.InvariantUCase(buttonName).Equals(StringUtils.InvariantUCase("savebutton")) Then
                            saveButtons.Add(group)
                        End If
                    End If
                End If
            Next

            Dim consumersKey As String
            Dim saveType As String
            Dim existingValue As String
            Dim updatedValue As String
            ' Rewrites the parent:record consumer of save buttons. If the list already names page,
            ' parent:record is dropped, so "parent:record,page" becomes "page". Otherwise it is
            ' renamed, so "x,parent:record" becomes "x,page".
            For Each group In saveButtons
                saveType = group.GetAttribute("Type")
                consumersKey = "Consumers"
                If saveType = "Button" Then
                    consumersKey = "P_Button-Consumers"
                End If
                If group.IsPropertyExists(consumersKey, False) Then
                    existingValue = group.GetPropertyString(consumersKey, False)
                    If Not existingValue Is Nothing AndAlso existingValue.Trim() <> "" AndAlso existingValue.IndexOf("parent:record", StringComparison.InvariantCulture) >= 0 Then
                        updatedValue = existingValue
                        ' The page test is a substring match on the whole list, so any consumer
                        ' name that contains page also counts.
                        If updatedValue.IndexOf("page", StringComparison.InvariantCulture) >= 0 Then
                            updatedValue = updatedValue.Replace("parent:record,", "")
                            updatedValue = updatedValue.Replace(",parent:record", "")
                        Else
                            updatedValue = updatedValue.Replace("parent:record", "page")
                        End If
                        ' Written back under the same key it was read from, so the plain or
                        ' redirect pass that follows sees the new value.
                        group.CreateOrUpdatePassthroughAttribute(consumersKey, updatedValue)
                    End If
                End If
            Next

            Dim consumer As String
            Dim selfConsumers As ArrayList
            Dim buttonType As String
            Dim formattedConsumer As String
            ' For each plain button, the event bindings it produces are removed from the
            ' definition, and their consumers are appended to its Consumers attribute after the
            ' existing entries.
            For Each group In plainButtons
                ' Called before the existing value is read; it changes the definition's binding
                ' lists as a side effect, even when nothing ends up written.
                selfConsumers = CollectSelfConsumers(group, boundGroups, definition)
                buttonType = group.GetAttribute("Type")
                consumersKey = "Consumers"
                If buttonType = "Button" Then
                    consumersKey = "P_Button-Consumers"
                End If
                Dim existingConsumers As String() = Nothing
                If group.IsPropertyExists(consumersKey, False) Then
                    existingValue = group.GetPropertyString(consumersKey, False)
                    If Not existingValue Is Nothing AndAlso existingValue.Trim() <> "" Then
                        ' Regex.Split on a comma keeps empty entries, so "a,,b" gives three items;
                        ' the merge below drops the empty one.
                        existingConsumers = System.Text.RegularExpressions.Regex.Split(existingValue, ",")
                    End If
                End If
                Dim consumerList As String = ""
                If Not existingConsumers Is Nothing Then
                    For Each consumer In existingConsumers
                        ' Duplicates are found by IndexOf on the joined text rather than by
                        ' whole-entry comparison. "A,B,A" becomes "A,B". An empty entry is dropped
                        ' because IndexOf of an empty string is 0. An entry that already appears
                        ' inside a longer one, such as B after BC, is dropped as well.
                        If consumerList.IndexOf(consumer, StringComparison.InvariantCulture) < 0 Then
                            If consumerList.Length > 0 Then
                                consumerList += ","
                            End If
                            consumerList += consumer
                        End If
                    Next
                End If
                ' Consumers from bindings are passed through NameFormatter.ToConsumerName before
                ' the same containment test, so a binding whose formatted name already occurs in
                ' the attribute adds nothing.
                For Each consumer In selfConsumers
                    formattedConsumer = NameFormatter.ToConsumerName(consumer)
                    If consumerList.IndexOf(formattedConsumer, StringComparison.InvariantCulture) < 0 Then
                        If consumerList.Length > 0 Then
                            consumerList += ","
                        End If
                        consumerList += formattedConsumer
                    End If
                Next
                ' An empty merged list is not written, so the stored value is left as it was.
                If consumerList.Length > 0 Then
                    group.CreateOrUpdatePassthroughAttribute(consumersKey, consumerList)
                End If
            Next

            Dim buttonName2 As String
            Dim redirectArgumentKey As String
            Dim redirectUrlKey2 As String
            Dim commandNameKey As String
            Dim redirectArgument As String
            Dim redirectUrl As String
            Dim argumentIndex As Integer
            Dim argument As String
            Dim namedToken As String
            Dim indexToken As String
            ' Redirect buttons get the same consumer merge, but the merged list is kept only when
            ' the button also has a command name. Numbered placeholders in the redirect URL are
            ' then renamed after the redirect arguments.
            For Each group In redirectButtons
                buttonName2 = group.GetAttribute("Name")
                buttonType = group.GetAttribute("Type")
                consumersKey = "Consumers"
                redirectArgumentKey = "RedirectArgument"
                redirectUrlKey2 = "RedirectURL"
                commandNameKey = "CommandName"
                If buttonType = "Button" Then
                    consumersKey = "P_Button-Consumers"
                    redirectArgumentKey = "P_Button-RedirectArgument"
                    redirectUrlKey2 = "P_Button-RedirectURL"
                    commandNameKey = "P_Button-CommandName"
                End If
                ' Bindings produced by this button are removed here even when the merged list is
                ' discarded later because there is no command name.
                selfConsumers = CollectSelfConsumers(group, boundGroups, definition)
                Dim existingConsumers As String() = Nothing
                If group.IsPropertyExists(consumersKey, False) Then
                    existingValue = group.GetPropertyString(consumersKey, False)
                    If Not existingValue Is Nothing AndAlso existingValue.Trim() <> "" Then
                        existingConsumers = System.Text.RegularExpressions.Regex.Split(existingValue, ",")
                    End If
                End If
                Dim consumerList As String = ""
                If Not existingConsumers Is Nothing Then
                    For Each consumer In existingConsumers
                        If consumerList.IndexOf(consumer, StringComparison.InvariantCulture) < 0 Then
                            If consumerList.Length > 0 Then
                                consumerList += ","
                            End If
                            consumerList += consumer
                        End If
                    Next
                End If
                For Each consumer In selfConsumers
                    formattedConsumer = NameFormatter.ToConsumerName(consumer)
                    If consumerList.IndexOf(formattedConsumer, StringComparison.InvariantCulture) < 0 Then
                        If consumerList.Length > 0 Then
                            consumerList += ","
                        End If
                        consumerList += formattedConsumer
                    End If
                Next
                ' With a command name present, the merged list is written when it is not empty.
                ' Without one, any existing Consumers attribute is removed through the definition
                ' by the button's name, rather than through the group.
                If group.IsPropertyExists(commandNameKey, False) Then
                    If consumerList.Length > 0 Then
                        group.CreateOrUpdatePassthroughAttribute(consumersKey, consumerList)
                    End If
                ElseIf group.IsPropertyExists(consumersKey, False) Then
                    definition.RemoveCompositorPassthroughAttribute(buttonName2, consumersKey, False)
                End If
                If group.IsPropertyExists(redirectArgumentKey, False) Then
                    redirectArgument = group.GetPropertyString(redirectArgumentKey, False)
                    If Not redirectArgument Is Nothing AndAlso redirectArgument.Trim() <> "" AndAlso group.IsPropertyExists(redirectUrlKey2, False) Then
                        redirectUrl = group.GetPropertyString(redirectUrlKey2, False)
                        If Not redirectUrl Is Nothing AndAlso redirectUrl.Trim() <> "" Then
                            ' Each argument position maps to a numbered placeholder. For arguments
                            ' "ID,Name" and URL "Edit.aspx?k={0}&n={1}", {0} becomes {PK} and {1}
                            ' becomes {Name}, giving "Edit.aspx?k={PK}&n={Name}".
                            Dim arguments As String() = System.Text.RegularExpressions.Regex.Split(redirectArgument, ",")
                            argumentIndex = 0
                            For Each argument In arguments
                                ' ID is renamed to PK only for the placeholder text; the stored
                                ' argument string still holds ID.
                                If argument = "ID" Then
                                    argument = "PK"
                                End If
                                namedToken = "{" + argument + "}"
                                indexToken = "{" + argumentIndex.ToString() + "}"
                                ' A position without a matching placeholder is skipped but still
                                ' advances the index, so each later argument maps to its own
                                ' position.
                                If redirectUrl.IndexOf(indexToken, StringComparison.InvariantCulture) >= 0 Then
                                    redirectUrl = redirectUrl.Replace(indexToken, namedToken)
                                End If
                                argumentIndex += 1
                            Next
                            ' The URL is written back whenever both values are non-blank, even if
                            ' no placeholder was replaced.
                            group.CreateOrUpdatePassthroughAttribute(redirectUrlKey2, redirectUrl)
                        End If
                    End If
                    ' After the URL rewrite, the argument attribute is removed unless it is
                    ' UpdateData in any letter case; a blank value is removed too.
                    If redirectArgument Is Nothing OrElse redirectArgument.Trim() = "" OrElse Not StringUtils.InvariantUCase(redirectArgument).Equals(StringUtils.InvariantUCase("UpdateData")) Then
                        definition.RemoveCompositorPassthroughAttribute(buttonName2, redirectArgumentKey, False)
                    End If
                End If
            Next

            ' saveButtons is not tested, since every save button is also in one of these two
            ' lists.
            If plainButtons.Count > 0 OrElse redirectButtons.Count > 0 Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Returns the distinct consumers of every event binding whose producer belongs to the
        ''' given group. It removes those bindings both from the definition's own binding list and
        ''' from each group in boundGroups. A producer belongs to the group when it starts with the
        ''' group name and a dot, compared case-sensitively: for group Save, "Save.Click" matches,
        ''' but "SaveAll.Click" and "save.Click" do not. Consumers keep the order they are first
        ''' met, self bindings before group bindings.
        ''' </summary>
        Private Function CollectSelfConsumers(ByVal group As ComponentDefinitions.ComponentAttributeGroup, _
                                              ByVal boundGroups As ArrayList, ByVal definition As ComponentDefinitions.ComponentDefinition) As ArrayList
            Dim consumers As New ArrayList(25)
            ' Shared by both passes below, so a consumer met in the self bindings is not added
            ' again from a group's bindings; those bindings are still removed.
            Dim seenConsumers As New Hashtable(25)
            Dim groupName As String = group.GetAttribute("Name")
            Dim boundGroup As ComponentDefinitions.ComponentAttributeGroup
            If Not definition.GetEventBindingsForSelf() Is Nothing Then
                Dim pair As ComponentDefinitions.ComponentDefinitionTypes.ProducerConsumerPair
                Dim remainingBindings As New ArrayList(10)
                ' Only bindings from other producers are kept, and the kept list is stored back
                ' through setEventBindingsInSelf, so a matching binding disappears even when its
                ' consumer was a duplicate.
                For Each pair In definition.GetEventBindingsForSelf()
                    If Not pair.Producer.StartsWith(groupName + ".", StringComparison.InvariantCulture) Then
                        remainingBindings.Add(pair)
                    ElseIf Not seenConsumers.Contains(pair.Consumer) Then
                        seenConsumers.Add(pair.Consumer, "")
                        consumers.Add(pair.Consumer)
                    End If
                Next
                definition.setEventBindingsInSelf(remainingBindings)
            End If

            Dim binding As ComponentDefinitions.ComponentDefinitionTypes.ProducerConsumerPair
            For Each boundGroup In boundGroups
                ' A group whose binding list is Nothing is left untouched; otherwise its list is
                ' replaced by a new ArrayList holding only the kept bindings.
                If Not boundGroup.eventBindings Is Nothing Then
                    Dim keptBindings As New ArrayList(10)
                    For Each binding In boundGroup.eventBindings
                        If Not binding.Producer.StartsWith(groupName + ".", StringComparison.InvariantCulture) Then
                            keptBindings.Add(binding)
                        ElseIf Not seenConsumers.Contains(binding.Consumer) Then
                            seenConsumers.Add(binding.Consumer, "")
                            consumers.Add(binding.Consumer)
                        End If
                    Next
                    boundGroup.eventBindings = keptBindings
                End If
            Next
            Return consumers
        End Function

        ''' <summary>
        ''' Each collected file goes first to ProcessTemplateFile, which may back it up or delete it
        ''' by suffix, and then to UpgradeSourceFile. The shared-file steps follow in a fixed order,
        ''' and UpdateProjectFile runs last, after every copy step.
        ''' </summary>
        Private Sub UpgradeFromOldVersion()
            Dim minimumVersion As New Version(3, 0, 0)
            ' A project at 2.5.0 runs the upgrade; one at 3.0.0 or later returns at once.
            If Not (ProjectVersion < minimumVersion) Then
                Return
            End If
            Dim migrationFiles As New ArrayList(100)
            ' The whole list is built before any file is touched, so the renames and deletes below
            ' do not change which files are visited.
            CollectMigrationFiles(migrationFiles)
            For Each migrationFile As String In migrationFiles
                ProcessTemplateFile(migrationFile)
                UpgradeSourceFile(migrationFile)
            Next
            UpdateValidationScripts()
            CopyBaseApplicationPages2()
            ApplyPaginationTemplate()
            CopyLargeListSelector()
            CopyDateSelectorFiles2()
            CopySignInControl()
            CopyExportFieldValuePages()
            CopyGlobalAsax()
            HighlightMenuItems()
            RewriteDefaultPage()
            UpdateProjectFile()
        End Sub

        ''' <summary>
        ''' Decides a file's fate by its suffix, compared after invariant upper-casing. With C#,
        ''' "Order.safe.aspx.cs" is backed up to "Order.safe.aspx.cs.back" and "Order.gen.aspx.cs"
        ''' is deleted. A .vb file is then ignored, since only the project language's extension is
        ''' checked.
        ''' </summary>
        Private Sub ProcessTemplateFile(ByVal filePath As String)
            ' A path with no extension cannot match any suffix, so it is skipped early.
            If Not Path.HasExtension(filePath) Then
                Return
            End If

            ' Any language other than VB is treated as C#.
            Dim extension As String = "cs"
            Dim language As CodeLanguage = AppInfoSettings.Current.GetCodeLanguageFromString()
            If (language = CodeLanguage.VB) Then
                extension = "vb"
            End If
            Dim safeAspxSuffix As String = ".safe.aspx." + extension
            Dim safeAscxSuffix As String = ".safe.ascx." + extension
            Dim safeSuffix As String = ".safe." + extension
            ' All three suffixes are listed because ".safe.aspx.cs" does not end with ".safe.cs";
            ' a file can match at most one of the safe or gen groups.
            If (StringUtils.InvariantUCase(filePath).EndsWith(StringUtils.InvariantUCase(safeAspxSuffix)) OrElse _
                StringUtils.InvariantUCase(filePath).EndsWith(StringUtils.InvariantUCase(safeAscxSuffix)) OrElse _
                StringUtils.InvariantUCase(filePath).EndsWith(StringUtils.InvariantUCase(safeSuffix))) Then
                Dim backupPath As String = filePath + ".back"
                BackupAndReplaceFile(filePath, backupPath)
                LogRename(filePath, backupPath)
            End If

            Dim genAspxSuffix As String = ".gen.aspx." + extension
            Dim genAscxSuffix As String = ".gen.ascx." + extension
            Dim genSuffix As String = ".gen." + extension
            If (StringUtils.InvariantUCase(filePath).EndsWith(StringUtils.InvariantUCase(genAspxSuffix)) OrElse _
                StringUtils.InvariantUCase(filePath).EndsWith(StringUtils.InvariantUCase(genAscxSuffix)) OrElse _
                StringUtils.InvariantUCase(filePath).EndsWith(StringUtils.InvariantUCase(genSuffix))) Then
                DeleteFileIfExists(filePath, True)
                LogDelete(filePath)
            End If
        End Sub

        ''' <summary>
        ''' Backs up the two older client script files in the project root with a .back suffix. It
        ''' then copies the two replacement scripts from the folder built on
        ''' DesignerContext.GetProjectFileName(). Each step runs only when its own source file
        ''' exists, so a missing old script does not stop the new one from being copied.
        ''' </summary>
        Private Sub UpdateValidationScripts()
            Dim validationScript As String = ProjectPath + "\GalvaVikWebUIValidation.js"
            If File.Exists(validationScript) Then
                BackupAndReplaceFile(validationScript, validationScript + ".back")
                LogRename(validationScript, validationScript + ".back")
            End If
            Dim webFormScript As String = ProjectPath + "\GalvaVikWebForm.js"
            If File.Exists(webFormScript) Then
                BackupAndReplaceFile(webFormScript, webFormScript + ".back")
                LogRename(webFormScript, webFormScript + ".back")
            End If
            Dim templateValidationScript As String = DesignerContext.GetProjectFileName() + "\ApplicationWebUIValidation.js"
            If File.Exists(templateValidationScript) Then
                CopyFileForce(templateValidationScript, ProjectPath + "\ApplicationWebUIValidation.js", True)
                LogCopy(templateValidationScript, ProjectPath + "\ApplicationWebUIValidation.js")
            End If
            Dim templateWebFormScript As String = DesignerContext.GetProjectFileName() + "\ApplicationWebForm.js"
            If File.Exists(templateWebFormScript) Then
                CopyFileForce(templateWebFormScript, ProjectPath + "\ApplicationWebForm.js", True)
                LogCopy(templateWebFormScript, ProjectPath + "\ApplicationWebForm.js")
            End If
        End Sub

        ''' <summary>
        ''' Copies the four base page and control classes into the project's Shared folder from the
        ''' template path for the VS2003 project file format, then runs token replacement on each
        ''' target. ReplaceTemplateTokens acts on a target whenever it exists, so a base file
        ''' already in the project is rewritten even if its template was missing.
        ''' </summary>
        Private Sub CopyBaseApplicationPages2()
            Dim templatePath As String = DesignerUtilities.GetProjectTemplatePath(DesignerContext.GetCodeLanguage(), ApplicationProjectBuilder.ProjectFileFormatValue.VS2003)
            Dim sourcePage As String = templatePath + "\Shared\BaseApplicationPage."
            Dim targetPage As String = ProjectPath + "\Shared\BaseApplicationPage."
            Dim sourceRecordControl As String = templatePath + "\Shared\BaseApplicationRecordControl."
            Dim targetRecordControl As String = ProjectPath + "\Shared\BaseApplicationRecordControl."
            Dim sourceTableControl As String = templatePath + "\Shared\BaseApplicationTableControl."
            Dim targetTableControl As String = ProjectPath + "\Shared\BaseApplicationTableControl."
            Dim sourceUserControl As String = templatePath + "\Shared\BaseApplicationUserControl."
            Dim targetUserControl As String = ProjectPath + "\Shared\BaseApplicationUserControl."
            Dim language As CodeLanguage = AppInfoSettings.Current.GetCodeLanguageFromString()
            ' For any other language, no base class files are copied, nor those the template lacks.
            If (language = CodeLanguage.CSharp) Then
                CopyFileIfExists(sourcePage + "cs", targetPage + "cs")
                ReplaceTemplateTokens(targetPage + "cs")
                CopyFileIfExists(sourceRecordControl + "cs", targetRecordControl + "cs")
                ReplaceTemplateTokens(targetRecordControl + "cs")
                CopyFileIfExists(sourceTableControl + "cs", targetTableControl + "cs")
                ReplaceTemplateTokens(targetTableControl + "cs")
                CopyFileIfExists(sourceUserControl + "cs", targetUserControl + "cs")
                ReplaceTemplateTokens(targetUserControl + "cs")
            ElseIf (language = CodeLanguage.VB) Then
                CopyFileIfExists(sourcePage + "vb", targetPage + "vb")
                ReplaceTemplateTokens(targetPage + "vb")
                CopyFileIfExists(sourceRecordControl + "vb", targetRecordControl + "vb")
                ReplaceTemplateTokens(targetRecordControl + "vb")
                CopyFileIfExists(sourceTableControl + "vb", targetTableControl + "vb")
                ReplaceTemplateTokens(targetTableControl + "vb")
                CopyFileIfExists(sourceUserControl + "vb", targetUserControl + "vb")
                ReplaceTemplateTokens(targetUserControl + "vb")
            End If
        End Sub

        ''' <summary>
        ''' Replaces every ProjectNamespace with the application namespace and every ProjectTemplate
        ''' with the application short name, case-sensitively. It works on the text obtained from
        ''' DesignerUtilities.ToDisplayPath for the path and writes the result over the file. A
        ''' missing file is skipped, which lets callers run this after a conditional copy.
        ''' </summary>
        Private Sub ReplaceTemplateTokens(ByVal filePath As String)
            If Not File.Exists(filePath) Then
                Return
            End If

            Dim content As String = DesignerUtilities.ToDisplayPath(filePath)
            Dim builder As New StringBuilder(content)
            Dim projectNamespace As String = DesignerContext.GetAppNamespace()
            ' The namespace is replaced first, so if its value itself contains ProjectTemplate,
            ' the second Replace rewrites that text as well.
            builder.Replace("ProjectNamespace", projectNamespace)
            Dim projectName As String = DesignerContext.GetApplicationShortName()
            builder.Replace("ProjectTemplate", projectName)
            WriteFileText(filePath, builder.ToString(), False)
        End Sub

        ''' <summary>
        ''' If the current theme has no Pagination.html, nothing is done, not even the
        ''' Pagination.xml changes.
        ''' </summary>
        Private Sub ApplyPaginationTemplate()
            Dim theme As String = CStr(AppInfoSettings.Current.GetOptionValue("Theme", Nothing))
            Dim themePagination As String = SharedUtils.GetDesignThemesPath(theme, "\Shared\Pagination.html")
            If (Not File.Exists(themePagination)) Then
                Return
            End If

            Dim targetPagination As String = ProjectPath + "\Shared\Pagination.html"
            ' The theme's pagination markup replaces the project's copy outright.
            CopyFileForce(themePagination, targetPagination, True)
            LogCopy(themePagination, targetPagination)

            ' When the project's Pagination.xml exists, this ensures a TotalItems paging
            ' compositor with PaginationType TotalItems. It also ensures a TotalItemsText text
            ' compositor whose Text is the expression Txt:TotalItems.
            Dim paginationXml As String = ProjectPath + "\Shared\Pagination.xml"
            If File.Exists(paginationXml) Then
                Dim definition As New ComponentDefinitions.ComponentDefinition(paginationXml)
                CompositorHelper.EnsureCompositor("TotalItems", "PagingControl", definition)
                CompositorHelper.SetCompositorAttribute("TotalItems", "PaginationType", "TotalItems", definition)
                CompositorHelper.EnsureCompositor("TotalItemsText", "Text", definition)
                CompositorHelper.SetPassThroughAttributeWithType("TotalItemsText", "Text", "Txt:TotalItems", ComponentDefinitions.Generated.PassThroughValueType.Expression, definition)
            End If
        End Sub

        ''' <summary>
        ''' Copies the large list selector markup and definition, then the hyperlink class in the
        ''' project language, each only when its template exists; only the code file gets token
        ''' replacement, done before the copy is logged.
        ''' </summary>
        Private Sub CopyLargeListSelector()
            Dim sourceHtml As String = DesignerContext.GetProjectFileName() + "\Shared\LargeListSelector.html"
            If File.Exists(sourceHtml) Then
                Dim targetHtml As String = ProjectPath + "\Shared\LargeListSelector.html"
                CopyFileForce(sourceHtml, targetHtml, True)
                LogCopy(sourceHtml, targetHtml)
            End If

            Dim sourceXml As String = DesignerContext.GetProjectFileName() + "\Shared\LargeListSelector.xml"
            If File.Exists(sourceXml) Then
                Dim targetXml As String = ProjectPath + "\Shared\LargeListSelector.xml"
                CopyFileForce(sourceXml, targetXml, True)
                LogCopy(sourceXml, targetXml)
            End If

            Dim extension As String = "cs"
            Dim language As CodeLanguage = AppInfoSettings.Current.GetCodeLanguageFromString()
            If (language = CodeLanguage.VB) Then
                extension = "vb"
            End If
            Dim sourceHyperlink As String = DesignerContext.GetProjectFileName() + "\Shared\FvLlsHyperlink." + extension
            If File.Exists(sourceHyperlink) Then
                Dim targetHyperlink As String = ProjectPath + "\Shared\FvLlsHyperlink." + extension
                CopyFileForce(sourceHyperlink, targetHyperlink, True)
                ReplaceTemplateTokens(targetHyperlink)
                LogCopy(sourceHyperlink, targetHyperlink)
            End If
        End Sub

        ''' <summary>
        ''' Copies the date selector image from the template Images folder into the project's Images
        ''' folder when the template image exists.
        ''' </summary>
        Private Sub CopyDateSelectorImage()
            Dim sourceImage As String = DesignerContext.GetProjectFileName() + "\Images\DateSelector.gif"
            If File.Exists(sourceImage) Then
                Dim targetImage As String = ProjectPath + "\Images\DateSelector.gif"
                CopyFileForce(sourceImage, targetImage, True)
                LogCopy(sourceImage, targetImage)
            End If
        End Sub

        ''' <summary>
        ''' Creates the project's Language folder if needed, so the copies below have a target. It
        ''' then copies the set-language page markup and definition when their templates exist.
        ''' </summary>
        Private Sub CopyLanguageFiles()
            Dim languageDirectory As String = ProjectPath + "\Language"
            If Not Directory.Exists(languageDirectory) Then
                Directory.CreateDirectory(languageDirectory)
                LogCreate(languageDirectory)
            End If

            Dim sourceHtml As String = DesignerContext.GetProjectFileName() + "\Language\SetLanguagePage.html"
            If File.Exists(sourceHtml) Then
                Dim targetHtml As String = ProjectPath + "\Language\SetLanguagePage.html"
                CopyFileForce(sourceHtml, targetHtml, True)
                LogCopy(sourceHtml, targetHtml)
            End If

            Dim sourceXml As String = DesignerContext.GetProjectFileName() + "\Language\SetLanguagePage.xml"
            Dim targetXml As String = ProjectPath + "\Language\SetLanguagePage.xml"
            If File.Exists(sourceXml) Then
                CopyFileForce(sourceXml, targetXml, True)
                LogCopy(sourceXml, targetXml)
            End If
        End Sub

        ''' <summary>
        ''' Copies the date selector markup and definition into the project's Shared folder, then
        ''' the hyperlink class. The class goes to Shared, or to App_Code\Shared when
        ''' DesignerContext.IsFrameworkVersionTwo() is true, and its target is rooted at
        ''' SharedUtils.GetApplicationDirectory() rather than ProjectPath.
        ''' </summary>
        Private Sub CopyDateSelectorFiles2()
            Dim sourceHtml As String = DesignerContext.GetProjectFileName() + "\Shared\DateSelector.html"
            If File.Exists(sourceHtml) Then
                Dim targetHtml As String = ProjectPath + "\Shared\DateSelector.html"
                CopyFileForce(sourceHtml, targetHtml, True)
                LogCopy(sourceHtml, targetHtml)
            End If

            Dim sourceXml As String = DesignerContext.GetProjectFileName() + "\Shared\DateSelector.xml"
            If File.Exists(sourceXml) Then
                Dim targetXml As String = ProjectPath + "\Shared\DateSelector.xml"
                CopyFileForce(sourceXml, targetXml, True)
                LogCopy(sourceXml, targetXml)
            End If

            Dim extension As String = "cs"
            Dim language As CodeLanguage = AppInfoSettings.Current.GetCodeLanguageFromString()
            If (language = CodeLanguage.VB) Then
                extension = "vb"
            End If

            Dim templateRoot As String = DesignerContext.GetProjectFileName() + "\"

            ' This default is vb and switches only for C#, the reverse of the default above; the
            ' two agree for VB and C#.
            Dim codeExtension As String = "vb"
            If (language = CodeLanguage.CSharp) Then
                codeExtension = "cs"
            End If
            Dim templateShared As String = templateRoot + "Shared\"
            Dim templateAppCodeShared As String = templateRoot + "App_Code\Shared\"
            Dim targetShared As String = SharedUtils.GetApplicationDirectory() + "\Shared\"
            Dim targetAppCodeShared As String = SharedUtils.GetApplicationDirectory() + "\App_Code\Shared\"

            If Not DesignerContext.IsFrameworkVersionTwo() Then
                Dim sourceHyperlink As String = templateShared + "FvDsHyperlink." + codeExtension
                Dim targetHyperlink As String = targetShared + "FvDsHyperlink." + codeExtension
                ' Checking the source first keeps token replacement from running when there is no
                ' template to copy.
                If File.Exists(sourceHyperlink) Then
                    CopyFileIfExists(sourceHyperlink, targetHyperlink)
                    ReplaceTemplateTokens(targetHyperlink)
                End If
            Else
                Dim sourceHyperlink As String = templateAppCodeShared + "FvDsHyperlink." + codeExtension
                Dim targetHyperlink As String = targetAppCodeShared + "FvDsHyperlink." + codeExtension
                If File.Exists(sourceHyperlink) Then
                    CopyFileIfExists(sourceHyperlink, targetHyperlink)
                    ReplaceTemplateTokens(targetHyperlink)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Copies the sign-in user control markup and code-behind into Shared with token
        ''' replacement. It then copies the control's Controls class into Shared or App_Code\Shared,
        ''' depending on the framework version.
        ''' </summary>
        Private Sub CopySignInControl()

            Dim templateRoot As String = DesignerContext.GetProjectFileName() + "\"

            Dim extension As String = "vb"
            Dim language As CodeLanguage = AppInfoSettings.Current.GetCodeLanguageFromString()
            If (language = CodeLanguage.CSharp) Then
                extension = "cs"
            End If
            Dim templateShared As String = templateRoot + "Shared\"
            Dim templateAppCodeShared As String = templateRoot + "App_Code\Shared\"
            Dim targetShared As String = SharedUtils.GetApplicationDirectory() + "\Shared\"
            Dim targetAppCodeShared As String = SharedUtils.GetApplicationDirectory() + "\App_Code\Shared\"

            Dim sourceControl As String = DesignerContext.GetProjectFileName() + "\Shared\SignIn_Control.ascx"
            If File.Exists(sourceControl) Then
                Dim targetControl As String = ProjectPath + "\Shared\SignIn_Control.ascx"
                CopyFileForce(sourceControl, targetControl, True)
                ReplaceTemplateTokens(targetControl)
                LogCopy(sourceControl, targetControl)
            End If

            Dim sourceCode As String = DesignerContext.GetProjectFileName() + "\Shared\SignIn_Control.ascx." + extension
            If File.Exists(sourceCode) Then
                Dim targetCode As String = ProjectPath + "\Shared\SignIn_Control.ascx." + extension
                CopyFileForce(sourceCode, targetCode, True)
                ReplaceTemplateTokens(targetCode)
                LogCopy(sourceCode, targetCode)
            End If

            ' This branch has no existence check of its own, so ReplaceTemplateTokens runs on the
            ' target even when there was no template, and an existing target file is still
            ' rewritten.
            If Not DesignerContext.IsFrameworkVersionTwo() Then
                Dim sourceControls As String = templateShared + "SignIn_Control.Controls." + extension
                Dim targetControls As String = targetShared + "SignIn_Control.Controls." + extension
                CopyFileIfExists(sourceControls, targetControls)
                ReplaceTemplateTokens(targetControls)
            Else
                Dim sourceControls As String = templateAppCodeShared + "SignIn_Control.Controls." + extension
                Dim targetControls As String = targetAppCodeShared + "SignIn_Control.Controls." + extension
                CopyFileIfExists(sourceControls, targetControls)
                ReplaceTemplateTokens(targetControls)
            End If
        End Sub

        ''' <summary>
        ''' Copies the field value export page and its code-behind into Shared, replacing template
        ''' tokens in both, each only when its template exists.
        ''' </summary>
        Private Sub CopyExportFieldValuePages()
            Dim extension As String = "cs"
            Dim language As CodeLanguage = AppInfoSettings.Current.GetCodeLanguageFromString()
            If (language = CodeLanguage.VB) Then
                extension = "vb"
            End If

            Dim sourceCode As String = DesignerContext.GetProjectFileName() + "\Shared\ExportFieldValue.aspx." + extension
            If File.Exists(sourceCode) Then
                Dim targetCode As String = ProjectPath + "\Shared\ExportFieldValue.aspx." + extension
                CopyFileForce(sourceCode, targetCode, True)
                ReplaceTemplateTokens(targetCode)
                LogCopy(sourceCode, targetCode)
            End If

            Dim sourcePage As String = DesignerContext.GetProjectFileName() + "\Shared\ExportFieldValue.aspx"
            If File.Exists(sourcePage) Then
                Dim targetPage As String = ProjectPath + "\Shared\ExportFieldValue.aspx"
                CopyFileForce(sourcePage, targetPage, True)
                ReplaceTemplateTokens(targetPage)
                LogCopy(sourcePage, targetPage)
            End If
        End Sub

        ''' <summary>
        ''' Copies the Global.asax code-behind in the project language and replaces its template
        ''' tokens, only when the template exists.
        ''' </summary>
        Private Sub CopyGlobalAsax()
            Dim extension As String = "cs"
            Dim language As CodeLanguage = AppInfoSettings.Current.GetCodeLanguageFromString()
            If (language = CodeLanguage.VB) Then
                extension = "vb"
            End If

            Dim sourceGlobal As String = DesignerContext.GetProjectFileName() + "\Global.asax." + extension
            If File.Exists(sourceGlobal) Then
                Dim targetGlobal As String = ProjectPath + "\Global.asax." + extension
                CopyFileForce(sourceGlobal, targetGlobal, True)
                ReplaceTemplateTokens(targetGlobal)
                LogCopy(sourceGlobal, targetGlobal)
            End If
        End Sub

        ''' <summary>
        ''' Applies only to the three themes named in the bracketed list, matched case-insensitively
        ''' as a bracketed name. The brackets stop a partial theme name from matching. A Nothing
        ''' theme concatenates to [], which is never found.
        ''' </summary>
        Private Sub HighlightMenuItems()
            Dim theme As String = CStr(AppInfoSettings.Current.GetOptionValue("Theme", Nothing))
            If StringUtils.InvariantUCase("[McKinley][Kilimanjaro][Sinai]").IndexOf(StringUtils.InvariantUCase("[" + theme + "]"), StringComparison.InvariantCulture) < 0 Then
                Return
            End If

            Dim highlightedMenu As String = ProjectPath + "\Shared\Menu_Item_Highlighted.xml"
            If File.Exists(highlightedMenu) Then
                Dim content As String = SharedUtils.GetFileContent(highlightedMenu)
                ' Every >menu< element text becomes >menu_on<; since the result no longer contains
                ' >menu<, a repeat run leaves the file unchanged.
                WriteFileText(highlightedMenu, content.Replace(">menu<", ">menu_on<"), False)
            End If
            Dim highlightedVerticalMenu As String = ProjectPath + "\Shared\Menu_Item_HighlightedVertical.xml"
            If File.Exists(highlightedVerticalMenu) Then
                Dim verticalContent As String = SharedUtils.GetFileContent(highlightedVerticalMenu)
                WriteFileText(highlightedVerticalMenu, verticalContent.Replace(">menu<", ">menu_on<"), False)
            End If
        End Sub

        ''' <summary>
        ''' Rewrites the old base class namespace prefix in Default.aspx to BaseClasses., only when
        ''' the page exists.
        ''' </summary>
        Private Sub RewriteDefaultPage()
            Dim defaultPage As String = ProjectPath + "\Default.aspx"
            If File.Exists(defaultPage) Then
                Dim content As String = SharedUtils.GetFileContent(defaultPage)
                ' A second run finds no "GalvaVik.Base." left, so the content is unchanged.
                WriteFileText(defaultPage, content.Replace("GalvaVik.Base.", "BaseClasses."), False)
            End If
        End Sub

        ''' <summary>
        ''' The project file is ProjectPath plus the application short name and .vbproj, or .csproj
        ''' for C#, so short name Shop with C# gives ProjectPath\Shop.csproj. A missing file ends
        ''' the step before any backup is made.
        ''' </summary>
        Private Sub UpdateProjectFile()
            Dim extension As String = ".vbproj"
            Dim language As CodeLanguage = AppInfoSettings.Current.GetCodeLanguageFromString()
            If (language = CodeLanguage.CSharp) Then
                extension = ".csproj"
            End If
            Dim projectFile As String = ProjectPath + "\" + DesignerContext.GetApplicationShortName() + extension
            If Not File.Exists(projectFile) Then
                Return
            End If

            ' The backup is a copy, not a rename, so the project file stays in place for the save
            ' that follows.
            CopyFileForce(projectFile, projectFile + ".back", True)
            LogCopy(projectFile, projectFile + ".back")
            Dim project As New VsProjectFile()
            project.EnsureFilesExist()
            project.Save(True, False)
        End Sub

    End Class

End Namespace
