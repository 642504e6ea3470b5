' Upgrades a designer project in place for releases 5.1.0 through 6.0.0, rewriting layout XML,
' HTML pages, stylesheets, theme assets and connection settings. Each UpgradeToVersion method
' returns at once unless ProjectVersion is below its target, then runs its helpers in a fixed
' order. The members share ProjectPath, the current AppInfoSettings and the DeferWrites and
' PendingFiles pair. When DeferWrites is True, the steps that would save a layout file or
' Web.config only check it with MigrationHelpers.CheckIfSaveSuccess and add its path to
' PendingFiles when that check fails; paths returned by theme copies are queued there too. A
' layout file is found as the .xml file beside an .html page with the same base name, loaded as a
' ComponentDefinition, edited through its attribute groups and written back with PrintToFile.
Imports System.Management
Imports System.Text
Imports System.Xml
Imports System.IO
Imports BaseClasses.Utils
Imports GalvaVik.DesignerUI.Editing
Imports GalvaVik.Designer.ButtonActionCatalog

Namespace Designer

#Region "Application Migration"


    Friend Partial Class ProjectUpgrader
        Inherits Object

#Region "Migration for 5.1.0"

        ''' <summary>
        ''' Picks the command, tooltip resource, images and consumers from which ButtonActionTypes
        ''' name appears inside inputCommandName, and hands them to ApplyButtonAttributes. The first
        ''' matching branch wins, and nothing changes when no name matches. Matching uses
        ''' case-sensitive String.Contains, so branch order matters: "RowDeleteButton" contains
        ''' "DeleteButton", which is why the row delete test comes before the toolbar delete test.
        ''' </summary>
        Private Sub ApplyButtonActions(ByRef compGroup As ComponentDefinitions.ComponentAttributeGroup, ByVal consumerIDs As String, ByVal redirectIDs As String, _
        ByVal pageType As String, ByVal inputCommandName As String)

            ' Stays empty unless the command is a copy, so only the copy branches pass a redirect
            ' string on.
            Dim convertExtraInfo As String = ""

            ' Or evaluates both sides. Either kind of copy gets its redirect IDs quoted and turned
            ' into a Copy-page redirect string before the branch choice below.
            If inputCommandName.Contains(ButtonActionTypes.CopyButton.ToString()) Or inputCommandName.Contains(ButtonActionTypes.RowCopyButton.ToString()) Then
                redirectIDs = NameFormatter.QuoteIDs(redirectIDs)
                convertExtraInfo = ButtonLabelBuilder.GetRedirectString(redirectIDs, "Copy", "Page")
            End If

            ' "RowCopyButton" itself contains "CopyButton", so the second test keeps row copy
            ' commands out of this toolbar branch. For example, "RowCopyButton1" fails here and
            ' lands in the row copy branch further down.
            If inputCommandName.Contains(ButtonActionTypes.CopyButton.ToString()) And Not inputCommandName.Contains(ButtonActionTypes.RowCopyButton.ToString) Then
                ApplyButtonAttributes(compGroup, "False", consumerIDs, "Redirect", "Btn:Copy", "../Images/ButtonBarCopy.gif", "../Images/ButtonBarCopyOver.gif", False, convertExtraInfo)
            ElseIf inputCommandName.Contains(ButtonActionTypes.ExportExcelButton.ToString) Then
                ' Toolbar buttons in this group get CausesValidation False and are wired to
                ' consumerIDs; each image pair gives the normal and the mouse-over picture.
                ApplyButtonAttributes(compGroup, "False", consumerIDs, "ExportDataExcel", "Btn:ExportExcel", "../Images/ButtonBarExcelExport.gif", "../Images/ButtonBarExcelExportOver.gif", False)
            ElseIf inputCommandName.Contains(ButtonActionTypes.RefreshButton.ToString) Then
                ApplyButtonAttributes(compGroup, "False", consumerIDs, "ResetData", "Btn:Refresh", "../Images/ButtonBarRefresh.gif", "../Images/ButtonBarRefreshOver.gif", False)
            ElseIf inputCommandName.Contains(ButtonActionTypes.PDFButton.ToString) Then
                ApplyButtonAttributes(compGroup, "False", consumerIDs, "ReportData", "Btn:PDF", "../Images/ButtonBarPDFExport.gif", "../Images/ButtonBarPDFExportOver.gif", False)
            ElseIf inputCommandName.Contains(ButtonActionTypes.ResetButton.ToString) Then
                ApplyButtonAttributes(compGroup, "False", consumerIDs, "ResetFilters", "Btn:Reset", "../Images/ButtonBarReset.gif", "../Images/ButtonBarResetOver.gif", False)

            ElseIf inputCommandName.Contains(ButtonActionTypes.RowCopyButton.ToString) Then
                ' Row copy uses a text tooltip key, an icon with no mouse-over image and the
                ' item-template style, and passes the redirect string built above as RedirectURL.
                ApplyButtonAttributes(compGroup, "False", consumerIDs, "Redirect", "Txt:CopyRecord", "../Images/icon_copy.gif", "", True, convertExtraInfo)
            ElseIf inputCommandName.Contains(ButtonActionTypes.RowDeleteButton.ToString) Then
                ' Only on pages of type "Edit Multiple Records" does a row delete also get
                ' CommandArgument "DeleteOnUpdate". Other page types get the same delete button
                ' without it.
                If pageType = "Edit Multiple Records" Then
                    ApplyButtonAttributes(compGroup, "False", consumerIDs, "DeleteRecord", "Txt:DeleteRecord", "../Images/icon_delete.gif", "", True, "", "DeleteOnUpdate")
                Else
                    ApplyButtonAttributes(compGroup, "False", consumerIDs, "DeleteRecord", "Txt:DeleteRecord", "../Images/icon_delete.gif", "", True)
                End If

            ElseIf inputCommandName.Contains(ButtonActionTypes.AddButton.ToString) Then
                ' These toolbar buttons pass empty command, validation and consumer values, so
                ' ApplyButtonAttributes leaves any existing CommandName, CausesValidation and
                ' Consumers untouched and only sets the tooltip and images. Add and New share the
                ' same tooltip and images.
                ApplyButtonAttributes(compGroup, "", "", "", "Btn:Add", "../Images/ButtonBarNew.gif", "../Images/ButtonBarNewOver.gif", False)
            ElseIf inputCommandName.Contains(ButtonActionTypes.DeleteButton.ToString) Then
                ApplyButtonAttributes(compGroup, "", "", "", "Btn:Delete", "../Images/ButtonBarDelete.gif", "../Images/ButtonBarDeleteOver.gif", False)
            ElseIf inputCommandName.Contains(ButtonActionTypes.EditButton.ToString) Then
                ApplyButtonAttributes(compGroup, "", "", "", "Btn:Edit", "../Images/ButtonBarEdit.gif", "../Images/ButtonBarEditOver.gif", False)
            ElseIf inputCommandName.Contains(ButtonActionTypes.ExportButton.ToString) Then
                ApplyButtonAttributes(compGroup, "", "", "", "Btn:Export", "../Images/ButtonBarCSVExport.gif", "../Images/ButtonBarCSVExportOver.gif", False)
            ElseIf inputCommandName.Contains(ButtonActionTypes.NewButton.ToString) Then
                ApplyButtonAttributes(compGroup, "", "", "", "Btn:Add", "../Images/ButtonBarNew.gif", "../Images/ButtonBarNewOver.gif", False)
            ElseIf inputCommandName.Contains(ButtonActionTypes.SaveButton.ToString) Then
                ApplyButtonAttributes(compGroup, "", "", "", "Btn:Save", "../Images/ButtonBarSave.gif", "../Images/ButtonBarSaveOver.gif", False)
            End If

        End Sub

        ''' <summary>
        ''' Writes the chosen values onto the attribute group. A parameter given as an empty string
        ''' is skipped, so the group's existing value survives, while the CreateOrUpdate calls
        ''' overwrite a value already present. insideItemTemplate switches between toolbar style,
        ''' with mouse-over image swapping, and row link style.
        ''' </summary>
        Private Sub ApplyButtonAttributes(ByRef compGroup As ComponentDefinitions.ComponentAttributeGroup, ByVal causesValidation As String, ByVal consumerIDs As String, _
        ByVal inputCommandName As String, ByVal inputTooltipID As String, ByVal inputImageUrl As String, _
        ByVal inputMouseOverImageUrl As String, Optional ByVal insideItemTemplate As Boolean = False, Optional ByVal redirectUrl As String = "", Optional ByVal commandArgument As String = "")
            If inputCommandName <> "" Then
                compGroup.CreateOrUpdatePassthroughAttribute("CommandName", inputCommandName)

                ' if new command name is redirect, add the redirectURl property
                If inputCommandName = "Redirect" And redirectUrl <> "" Then
                    ' A Redirect with an empty redirectUrl keeps whatever RedirectURL the group
                    ' already had.
                    compGroup.CreateOrUpdatePassthroughAttribute("RedirectURL", redirectUrl)
                End If
            End If

            If inputTooltipID <> "" Then
                ' The tooltip is stored as a string resource reference, so values such as
                ' "Btn:Copy" act as resource keys rather than literal text.
                compGroup.CreateOrUpdatePassthroughAttribute("ToolTip", inputTooltipID, ComponentDefinitions.Generated.PassThroughValueType.StringResource.ToString)
            End If
            If causesValidation <> "" Then
                compGroup.CreateOrUpdatePassthroughAttribute("CausesValidation", causesValidation)
            End If
            If consumerIDs <> "" Then
                ' The same consumer IDs are written both as the Consumers passthrough and as the
                ' group's own InsideControl attribute.
                compGroup.CreateOrUpdatePassthroughAttribute("Consumers", consumerIDs)
                compGroup.CreateOrUpdateAttribute("InsideControl", consumerIDs)
            End If
            If inputImageUrl <> "" Then
                compGroup.CreateOrUpdatePassthroughAttribute("ImageURL", inputImageUrl)

                ' Row buttons inside an item template get no onmouseout swap. Toolbar buttons
                ' restore their normal image on mouse-out, for example
                ' this.src='../Images/ButtonBarCopy.gif'.
                If Not insideItemTemplate Then
                    compGroup.CreateOrUpdatePassthroughAttribute("ImageURL", inputImageUrl)
                    compGroup.CreateOrUpdatePassthroughAttribute("onmouseout", "this.src='" & inputImageUrl & "'")
                End If
            End If
            ' Row buttons are always called with an empty mouse-over URL, so only toolbar buttons
            ' get an onmouseover swap.
            If inputMouseOverImageUrl <> "" Then
                compGroup.CreateOrUpdatePassthroughAttribute("onmouseover", "this.src='" & inputMouseOverImageUrl & "'")
            End If

            If insideItemTemplate = True Then

                ' Row buttons render as links styled by the button_link class, and the group is
                ' given the InsideItemTemplate attribute set to "True".
                compGroup.CreateOrUpdatePassthroughAttribute("CssClass", "button_link")
                compGroup.CreateOrUpdateAttribute("InsideItemTemplate", "True")

                ' The group's Name and the enum name are both upper-cased before the test. A row
                ' button named like "rowdeletebutton1" therefore also gets the confirmation prompt
                ' from the DeleteRecordConfirm string resource.
                If StringUtils.InvariantUCase(compGroup.GetAttribute("Name")).Contains(StringUtils.InvariantUCase(ButtonActionTypes.RowDeleteButton.ToString)) Then
                    compGroup.CreateOrUpdatePassthroughAttribute("ConfirmMessage", "DeleteRecordConfirm", ComponentDefinitions.Generated.PassThroughValueType.StringResource.ToString)
                End If

            End If

            ' Only the multiple-record row delete passes a command argument; elsewhere any
            ' existing CommandArgument stays as it was.
            If commandArgument <> "" Then
                compGroup.CreateOrUpdatePassthroughAttribute("CommandArgument", commandArgument)
            End If
        End Sub

        ''' <summary>
        '''    Copies the theme images and styles into the application, keeping the application's logo.
        ''' </summary>   
        Private Sub CopyThemeAssets()
            Dim appLogoPath, appLogoTempPath, designThemesImagesPath, appImagesPath As String
            Dim theme As String = CStr(AppInfoSettings.Current.GetOptionValue("Theme", Nothing))
            designThemesImagesPath = SharedUtils.GetDesignThemesPath(theme & "\Images", "")
            appImagesPath = Me.ProjectPath & "\Images"
            ' logo.gif is parked in logo.gif.temp before the theme image tree is copied over the
            ' project's Images folder, and is put back afterwards. This keeps the application's
            ' own logo while the other theme images are refreshed, and it depends on the three
            ' calls running in this order.
            appLogoPath = appImagesPath & "\logo.gif"
            appLogoTempPath = appLogoPath & ".temp"

            'copy logo.gif file to logo.gif.temp file
            ReplaceFile(appLogoPath, appLogoTempPath, True)

            'copy images from design theme location to the application images folder
            CopyDirectoryTree(designThemesImagesPath, appImagesPath, True)

            'copy logo.gif.temp file to logo.gif file
            ReplaceFile(appLogoTempPath, appLogoPath, True)

            'copy styles
            Dim appStylesCssPath, appStyleCssPath, appStyleLTRCssPath, appStyleRTLCssPath As String
            Dim designThemesCssPath As String = SharedUtils.GetDesignThemesPath(theme, "Style.css")
            Dim designThemesLTRCssPath As String = SharedUtils.GetDesignThemesPath(theme, "Style.LeftToRight.css")
            Dim designThemesRTLCssPath As String = SharedUtils.GetDesignThemesPath(theme, "Style.RightToLeft.css")
            appStylesCssPath = Me.ProjectPath & "\Styles"
            appStyleCssPath = appStylesCssPath & "\Style.css"
            appStyleLTRCssPath = appStylesCssPath & "\Style.LeftToRight.css"
            appStyleRTLCssPath = appStylesCssPath & "\Style.RightToLeft.css"

            ' Only Style.css is tested for existence. When the theme has it, the Styles folder is
            ' created if needed and the left-to-right and right-to-left sheets are copied
            ' alongside it without their own check. A theme without Style.css leaves the project's
            ' styles alone.
            If File.Exists(designThemesCssPath) Then
                If Not Directory.Exists(appStylesCssPath) Then
                    Directory.CreateDirectory(appStylesCssPath)
                End If
                'copy Style.css
                CopyFileForce(designThemesCssPath, appStyleCssPath, True)
                'copy Style.LeftToRight.css
                CopyFileForce(designThemesLTRCssPath, appStyleLTRCssPath, True)
                'copy Style.RightToLeft.css
                CopyFileForce(designThemesRTLCssPath, appStyleRTLCssPath, True)
            End If
        End Sub

        ''' <summary>
        '''     Clears the provider of database connections that do not use the Jet OLE DB provider.
        ''' </summary>
        Private Sub ResetDatabaseProviders()
            ' Only connections listed by GetDatabasesWithOLEDBProviders are examined.
            Dim deleteProfile As DatabaseConnectionManager = New DatabaseConnectionManager()
            Dim dbConfig As BaseClasses.Configuration.DatabaseConnection

            For Each dbConfig In deleteProfile.GetDatabasesWithOLEDBProviders()

                ' Connections with no provider are skipped. The Jet comparison lower-cases both
                ' sides, so a provider written as "MICROSOFT.JET.OLEDB.4.0" is kept as well.
                If dbConfig.Provider IsNot Nothing AndAlso Not (StringUtils.InvariantLCase(dbConfig.Provider).Equals(StringUtils.InvariantLCase("Microsoft.Jet.OLEDB.4.0"))) Then
                    ' In deferred mode the provider is not cleared here. Web.config is only
                    ' checked, and queued in PendingFiles when the check reports it unsaved.
                    If DeferWrites = True Then
                        If Not MigrationHelpers.CheckIfSaveSuccess(ProjectPath & "\Web.config", False, False, "saved") Then
                            PendingFiles.Add(ProjectPath & "\Web.config")
                        End If
                    Else
                        ' Setting the provider to Nothing and then calling UpdateConnection writes
                        ' the cleared provider back through the connection manager.
                        dbConfig.Provider = Nothing
                        deleteProfile.UpdateConnection(dbConfig)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Takes every .html page that FindFiles returns under the project and migrates the layout
        ''' .xml beside it with the same base name. Pages without such a file are skipped.
        ''' </summary>
        Private Function UpdateComponentDefinitions() As Boolean
            Dim fileInfos() As System.IO.FileInfo = BaseClasses.Utils.FileUtils.FindFiles(New DirectoryInfo(ProjectPath), "*.html", True)

            For Each fileInfo As System.IO.FileInfo In fileInfos
                ' For example, C:\App\Orders\ShowOrders.html maps to C:\App\Orders\ShowOrders.xml.
                Dim layoutFile As String = System.IO.Path.GetDirectoryName(fileInfo.FullName) & "\" & System.IO.Path.GetFileNameWithoutExtension(fileInfo.FullName) & ".xml"
                If System.IO.File.Exists(layoutFile) Then
                    Dim compDef As New ComponentDefinitions.ComponentDefinition(layoutFile)
                    ' Only definitions that MigrateImageButtonAttributes actually changed are
                    ' written or queued, so untouched layouts keep their file.
                    If MigrateImageButtonAttributes(compDef) Then
                        If DeferWrites = True Then
                            If Not MigrationHelpers.CheckIfSaveSuccess(layoutFile, False, False, "saved") Then
                                PendingFiles.Add(layoutFile)
                            End If
                        Else
                            compDef.PrintToFile(layoutFile)
                        End If
                    End If
                End If
            Next
        End Function

        ''' <summary>
        ''' Moves each ImageButton compositor's "Button-" prefixed passthrough properties to their
        ''' plain names and reports whether anything changed. UpdateComponentDefinitions uses that
        ''' result to decide whether to save. The Type test ignores case.
        ''' </summary>
        Private Function MigrateImageButtonAttributes(ByVal compDefn As ComponentDefinitions.ComponentDefinition) As Boolean
            ' remove Button-CommandName attributes
            Dim attrib As ComponentDefinitions.ComponentAttributeGroup

            Dim compGroups As ComponentDefinitions.ComponentAttributeGroup() = compDefn.GetCompositors()
            Dim changesMade As Boolean = False
            For Each attrib In compGroups
                If attrib.IsAttributePresent("Type") AndAlso StringUtils.InvariantUCase(attrib.GetAttribute("Type")).Equals(StringUtils.InvariantUCase("ImageButton")) Then

                    ' A property is moved only when the plain name is not yet present. If both
                    ' "Button-CommandName" and "CommandName" exist, the plain value wins and the
                    ' prefixed one stays. The prefixed copy is removed through the definition by
                    ' the compositor's Name, so that Name must identify this group.
                    If attrib.IsPropertyExists("Button-CommandName", False) AndAlso (Not (attrib.IsPropertyExists("CommandName", False))) Then
                        attrib.CreateOrUpdatePassthroughAttribute("CommandName", attrib.GetPropertyString("Button-CommandName", False))
                        compDefn.RemoveCompositorPassthroughAttribute(attrib.GetAttribute("Name"), "Button-CommandName", True)
                        changesMade = True
                    End If
                    If attrib.IsPropertyExists("Button-Consumers", False) AndAlso (Not (attrib.IsPropertyExists("Consumers", False))) Then
                        attrib.CreateOrUpdatePassthroughAttribute("Consumers", attrib.GetPropertyString("Button-Consumers", False))
                        compDefn.RemoveCompositorPassthroughAttribute(attrib.GetAttribute("Name"), "Button-Consumers", True)
                        changesMade = True
                    End If
                    If attrib.IsPropertyExists("Button-CausesValidation", False) AndAlso (Not (attrib.IsPropertyExists("CausesValidation", False))) Then
                        attrib.CreateOrUpdatePassthroughAttribute("CausesValidation", attrib.GetPropertyString("Button-CausesValidation", False))
                        compDefn.RemoveCompositorPassthroughAttribute(attrib.GetAttribute("Name"), "Button-CausesValidation", True)
                        changesMade = True
                    End If
                    If attrib.IsPropertyExists("Button-RedirectURL", False) AndAlso (Not (attrib.IsPropertyExists("RedirectURL", False))) Then
                        attrib.CreateOrUpdatePassthroughAttribute("RedirectURL", attrib.GetPropertyString("Button-RedirectURL", False))
                        compDefn.RemoveCompositorPassthroughAttribute(attrib.GetAttribute("Name"), "Button-RedirectURL", True)
                        changesMade = True
                    End If
                    If attrib.IsPropertyExists("Button-CommandArgument", False) AndAlso (Not (attrib.IsPropertyExists("CommandArgument", False))) Then
                        attrib.CreateOrUpdatePassthroughAttribute("CommandArgument", attrib.GetPropertyString("Button-CommandArgument", False))
                        compDefn.RemoveCompositorPassthroughAttribute(attrib.GetAttribute("Name"), "Button-CommandArgument", True)
                        changesMade = True
                    End If
                    ' remove button text which can't be used as tooltip
                    If attrib.IsPropertyExists("Button-Text", False) Then
                        ' Button-Text is removed whenever present, even when nothing else moved,
                        ' and that alone counts as a change.
                        compDefn.RemoveCompositorPassthroughAttribute(attrib.GetAttribute("Name"), "Button-Text", True)
                        changesMade = True
                    End If
                End If
            Next ' foreach attribute

            ' False for definitions with no ImageButton compositors, or none with prefixed
            ' properties.
            Return changesMade
        End Function

        ''' <summary>
        ''' Works on the .html pages FindFiles returns under "Menu Panels", handling per page only
        ''' the first menus cell and the first table after it. The page is written only if it
        ''' changed, but its layout checksum is refreshed either way.
        ''' </summary>
        Private Function StripMenuPanelWidths() As Boolean
            Dim fileInfos() As System.IO.FileInfo
            Dim changesMade As Boolean
            Dim layoutContents As String = ""
            changesMade = False

            ' remove the width attribute of the table inside <td class="menus">
            fileInfos = BaseClasses.Utils.FileUtils.FindFiles(New DirectoryInfo(Me.ProjectPath & "\Menu Panels"), "*.html", True)
            Dim startTagIdx, endTagIdx, newStartTagIdx, newEndTagIdx As Integer
            ' Any exception ends the loop without a message, so pages after the failing one are
            ' left as they were.
            Try
                For Each fileInfo As System.IO.FileInfo In fileInfos
                    ' The text edited below is what DesignerUtilities.ToDisplayPath returns for
                    ' the page path, and all the searches run on it.
                    layoutContents = DesignerUtilities.ToDisplayPath(fileInfo.FullName)

                    ' FindMatchIndex gives where the td pattern starts and FindMatchLength the
                    ' length of the same match. Their sum is the position just past the match,
                    ' where the next search begins.
                    startTagIdx = FindMatchIndex(layoutContents, "<td\s*class\s*=\s*""menus""\s*", 0, False)

                    If startTagIdx > -1 Then
                        newStartTagIdx = FindMatchLength(layoutContents, "<td\s*class\s*=\s*""menus""\s*", 0, False)
                        ' newStartTagIdx holds the length of the td match, not an index, so the
                        ' <table search starts right after the td text.
                        newEndTagIdx = Me.FindMatchIndex(layoutContents, "<table", startTagIdx + newStartTagIdx, False)
                        If newEndTagIdx > -1 Then
                            endTagIdx = Me.FindMatchLength(layoutContents, "<table", startTagIdx + newStartTagIdx, False)
                            ' tdAttributeEndBracket is the first ">" after "<table", which closes
                            ' the table's opening tag.
                            Dim tdAttributeEndBracket As Integer = Me.FindMatchIndex(layoutContents, ">", newEndTagIdx + endTagIdx, False)
                            Dim widthIdx As Integer = Me.FindMatchIndex(layoutContents, "width\s*=\s*""\S*""", newEndTagIdx + endTagIdx, False)
                            ' The width is removed only when it lies before that ">", that is,
                            ' inside the table tag. For example, in <td class="menus"><table
                            ' width="180" border="0"> the text width="180" is cut, leaving <table
                            ' border="0">. A width found only in a later tag is left alone.
                            If widthIdx > -1 AndAlso tdAttributeEndBracket > -1 AndAlso widthIdx < tdAttributeEndBracket Then
                                Dim widthLength As Integer = Me.FindMatchLength(layoutContents, "width\s*=\s*""\S*""", newEndTagIdx + endTagIdx, False)
                                layoutContents = layoutContents.Remove(widthIdx, widthLength)
                                changesMade = True
                            End If
                        End If
                    End If

                    ' changesMade is reset after each write, so one changed page does not cause
                    ' later pages to be rewritten.
                    If changesMade Then
                        Me.WriteFileText(fileInfo.FullName, layoutContents, False)
                        changesMade = False
                    End If

                    ' Called for every page, changed or not, with the final text, so the layout's
                    ' CheckSum follows what the page now holds.
                    Me.UpdateChecksum(fileInfo.FullName, layoutContents)
                Next ' each menu file
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>
        ''' Recomputes the CheckSum self-attribute of the layout .xml beside fileFullName from the
        ''' text passed in. A null or blank path does nothing.
        ''' </summary>
        Private Sub UpdateChecksum(ByVal fileFullName As String, ByRef file_contents As String)
            If fileFullName Is Nothing OrElse fileFullName.Trim() = "" Then Return
            Dim componentDef As ComponentDefinitions.ComponentDefinition
            Dim layoutFile As String = System.IO.Path.GetDirectoryName(fileFullName) & _
                "\" & System.IO.Path.GetFileNameWithoutExtension(fileFullName) & ".xml"
            componentDef = New ComponentDefinitions.ComponentDefinition(layoutFile)

            ' Update the checksum based on the following string:
            Dim onchangejs_version As String = CStr(file_contents.GetHashCode()) & "-" & file_contents.Length

            ' The value is the text's String.GetHashCode and its length joined by a dash, for
            ' example "-1523467890-2048" for a 2048-character page. It is written only when the
            ' layout already has a CheckSum attribute, so layouts without one are neither given it
            ' nor saved.
            If componentDef.IsSelfAttributeExisting("CheckSum") Then
                componentDef.CreateOrUpdateSelfAttribute("CheckSum", onchangejs_version)

                ' Deferred mode saves nothing here. The layout is only queued in PendingFiles when
                ' CheckIfSaveSuccess reports it unsaved.
                If DeferWrites = True Then
                    If Not MigrationHelpers.CheckIfSaveSuccess(layoutFile, False, False, "saved") Then
                        PendingFiles.Add(layoutFile)
                    End If
                Else
                    componentDef.PrintToFile(layoutFile)
                End If
            End If
        End Sub

#End Region

#Region "Migration to 5.2.0"

        ''' <summary>
        ''' Runs only for projects older than 5.2.0. Pages are collected, and their stylesheet links
        ''' rewritten, before theme files are copied. The old Style.* and date selector files are
        ''' removed only after resources and code files are processed.
        ''' </summary>
        Private Sub UpgradeToVersion520()
            Dim appFileDetails As ArrayList
            Dim ilist As List(Of String)
            Dim themeName As String
            Dim comparerVersion As Version = New Version(5, 2, 0)

            If Not (ProjectVersion < comparerVersion) Then
                Return
            End If

            UpgradeTables()
            ' CollectHtmlFiles creates the list, and CollectSharedAspxFiles then appends to that
            ' same ArrayList in place, so its return value is not needed here.
            appFileDetails = CollectHtmlFiles(Nothing)
            CollectSharedAspxFiles(appFileDetails)
            themeName = AppInfoSettings.Current.GetOptionString("Theme", Nothing, "")
            ' Paths that CopyThemeFiles returns are added to PendingFiles; a Nothing or empty
            ' result adds nothing.
            ilist = WizardHelpers.CopyThemeFiles(Me.ProjectPath, themeName, True, True, True, True, ProjectVersion,
            False, ProjectUpgrader.DeferWrites)
            If Not (ilist Is Nothing) AndAlso (ilist.Count > 0) Then
                ProjectUpgrader.PendingFiles.AddRange(ilist)
            End If
            ProcessResourceFiles()
            MigrateCodeFiles()
            CopyHeaderFooterFiles()
            CopyStyleFiles()
            CopyDateSelectorFiles()
            UpgradeBasePage()
        End Sub

        ''' <summary>
        ''' Replaces the project's Header.html with the theme's header.html and deletes Header.xml,
        ''' Shared\Header.ascx and that control's code file. The code file's extension follows the
        ''' application's code language.
        ''' </summary>
        Private Sub CopyHeaderFooterFiles()
            Dim codeLanguage As System.Management.CodeLanguage
            Dim langExtension, headerPath, designHeaderPath As String
            Dim theme As String = CStr(AppInfoSettings.Current.GetOptionValue("Theme", Nothing))
            designHeaderPath = SharedUtils.GetDesignThemesPath(theme & "\Header and Footer", "") & "\header.html"
            headerPath = Me.ProjectPath & "\Header and Footer\Header.html"
            CopyFileForce(designHeaderPath, headerPath, True)
            Dim headerFile As String = Me.ProjectPath & "\Header and Footer\Header.xml"
            If File.Exists(headerFile) Then
                DeleteFileIfExists(headerFile, True)
            End If
            'Delete the existing header.ascx file and its code file to generate the new header.ascx & its code file.
            headerFile = Me.ProjectPath & "\Shared\Header.ascx"
            If File.Exists(headerFile) Then
                DeleteFileIfExists(headerFile, True)
            End If
            langExtension = "vb"
            codeLanguage = AppInfoSettings.Current.GetCodeLanguageFromString()
            If codeLanguage = System.Management.CodeLanguage.CSharp Then
                langExtension = "cs"
            End If
            ' For a C# application this gives Shared\Header.ascx.cs; any other language gives
            ' Shared\Header.ascx.vb.
            headerFile = headerFile & "." & langExtension
            If File.Exists(headerFile) Then
                DeleteFileIfExists(headerFile, True)
            End If
        End Sub

        ''' <summary>
        ''' Each deleted file is recorded through LogDelete.
        ''' </summary>
        Private Sub CopyStyleFiles()
            ' This removes every Styles\Style.* file, such as Style.css and Style.LeftToRight.css.
            ' Styles.css and BaseStyles.css do not match the pattern. Without a Styles folder there
            ' is none.
            If Not Directory.Exists(Me.ProjectPath & "\Styles") Then Return
            Dim files() As String =
            System.IO.Directory.GetFiles(Me.ProjectPath & "\Styles\", "Style.*")

            For Each styleFile As String In files
                If File.Exists(styleFile) Then
                    DeleteFileIfExists(styleFile, True)
                    LogDelete(styleFile)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Removes Shared\DateSelector.* and App_Code\Shared\FvDsHyperlink.* files, logging each
        ''' deletion. Both lists are gathered before anything is deleted. Directory.GetFiles throws
        ''' DirectoryNotFoundException when either folder is missing, so both must exist.
        ''' </summary>
        Private Sub CopyDateSelectorFiles()
            Dim files() As String
            Dim llsFiles() As String

            files = System.IO.Directory.GetFiles(Me.ProjectPath & "\Shared\", "DateSelector.*")
            llsFiles = System.IO.Directory.GetFiles(Me.ProjectPath & "\App_Code\Shared\", "FvDsHyperlink.*")

            For Each selectorFile As String In files
                If File.Exists(selectorFile) Then
                    DeleteFileIfExists(selectorFile, True)
                    LogDelete(selectorFile)
                End If
            Next

            For Each llsFile As String In llsFiles
                If File.Exists(llsFile) Then
                    DeleteFileIfExists(llsFile, True)
                    LogDelete(llsFile)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Converts the strings "true" and "false" to Boolean values; other values are returned unchanged.
        ''' </summary>
        ''' <param name="value">Value to be converted</param>
        ''' <returns>Converted value</returns>
        Private Function ConvertBooleanString(ByVal value As Object) As Object
            ' value must not be Nothing, because GetType is called on it. The text test ignores
            ' case but not spaces: "TRUE" becomes True, while " true" or "yes" comes back as the
            ' same string, and non-string values such as an Integer are returned unchanged.
            If value.GetType.Name.ToLower() = "string" Then
                Dim strValue As String = CStr(value)
                Dim lowerValue As String = strValue.ToLower()
                If lowerValue = "true" Then
                    Return True
                End If
                If lowerValue = "false" Then
                    Return False
                End If
            End If

            Return value
        End Function

        ''' <summary>
        '''     This method returns the file's name without the extension from a given file path.
        ''' </summary>
        ''' <param name="file">The FileInfo object of the file.</param>
        ''' <returns>File name without extension.</returns>
        Private Function GetFileNameWithoutExtension(ByVal file As System.IO.FileInfo) As String
            ' Every occurrence of the extension text is removed, not only the last one:
            ' "Page.html" gives "Page", and "a.html.html" gives "a". A file with no extension has
            ' an empty Extension, which String.Replace rejects with an ArgumentException.
            Dim extension As String
            Dim nameOnly As String = file.Name
            extension = file.Extension
            Return nameOnly.Replace(extension, "")
        End Function

        ''' <summary>
        '''      Adds the LargeListSelector page of the folder "Shared" to the list after updating its stylesheet links.
        ''' </summary>
        ''' <param name="arlFileDetails"></param>
        ''' <returns></returns>
        Private Function CollectSharedAspxFiles(ByVal arlFileDetails As ArrayList) As ArrayList
            ' Base names already in the incoming list are gathered first, and a found page whose
            ' base name is among them is skipped. The name test is exact and case-sensitive, so
            ' only pages named LargeListSelector.aspx qualify. Each page added also has its
            ' Style.css link rewritten.
            If IsNothing(arlFileDetails) Then arlFileDetails = New ArrayList
            Dim arlFileNames As ArrayList = New ArrayList
            Dim fileInfos() As System.IO.FileInfo
            For Each file1 As System.IO.FileInfo In arlFileDetails
                arlFileNames.Add(GetFileNameWithoutExtension(file1))
            Next
            fileInfos = BaseClasses.Utils.FileUtils.FindFiles(New DirectoryInfo(Me.ProjectPath & _
            "\Shared"), "*.aspx", True)
            For Each fileInfo As System.IO.FileInfo In fileInfos
                Dim filename As String = GetFileNameWithoutExtension(fileInfo)
                If Not arlFileNames.Contains(filename) AndAlso filename = "LargeListSelector" Then
                    InjectStylesheetLinks(fileInfo.FullName)
                    arlFileDetails.Add(fileInfo)
                End If
            Next

            Return arlFileDetails
        End Function

        ''' <summary>
        '''      Adds the application's .html pages that need migration to the list after updating their stylesheet links.
        ''' </summary>
        ''' <param name="arlFileDetails"></param>
        ''' <returns></returns>
        Private Function CollectHtmlFiles(ByVal arlFileDetails As ArrayList) As ArrayList
            ' Accepts Nothing and then starts a new list. Found pages are compared by base name
            ' only, against the names in the list on entry. A page is added only when
            ' NeedsPageRegionFix accepts it, and each added page has its Style.css link rewritten
            ' first.
            If IsNothing(arlFileDetails) Then arlFileDetails = New ArrayList
            Dim arlFileNames As ArrayList = New ArrayList
            Dim fileInfos() As System.IO.FileInfo
            For Each file1 As System.IO.FileInfo In arlFileDetails
                arlFileNames.Add(GetFileNameWithoutExtension(file1))
            Next
            fileInfos = BaseClasses.Utils.FileUtils.FindFiles(New DirectoryInfo(Me.ProjectPath), "*.html", True)
            For Each fileInfo As System.IO.FileInfo In fileInfos
                Dim filename As String = GetFileNameWithoutExtension(fileInfo)
                If Not arlFileNames.Contains(filename) AndAlso (NeedsPageRegionFix(fileInfo.FullName, True)) Then
                    InjectStylesheetLinks(fileInfo.FullName)
                    arlFileDetails.Add(fileInfo)
                End If
            Next

            Return arlFileDetails
        End Function

        ''' <summary>
        '''     This method replaces the Style.css stylesheet link of a page.
        ''' </summary>
        ''' <param name="file"></param>
        Private Sub InjectStylesheetLinks(ByVal file As String)
            ' Rewrites only the first <link rel="stylesheet" tag, and only when that tag closes
            ' with "/>" and Style.css appears before that "/>"; the tag is replaced by links to
            ' BaseStyles.css and Styles.css. An already converted page fails the Style.css test,
            ' because "BASESTYLES.CSS" does not contain "STYLE.CSS", so a second run changes
            ' nothing. Any exception is caught and nothing further is done.
            Try
                Dim startTag As String = "<LINK REL=""STYLESHEET"
                Dim endTag As String = "/>"

                'Replacing existing 
                '<link rel="stylesheet" rev="stylesheet" type="text/css" href="../Styles/Style.css"/>
                'to
                '<link rel="stylesheet" rev="stylesheet" type="text/css" href="../Styles/BaseStyles.css"/>
                '<link rel="stylesheet" rev="stylesheet" type="text/css" href="../Styles/Styles.css"/>
                Dim fileContents As String = DesignerUtilities.ToDisplayPath(file)

                'Replacing the above mentioned text.
                Dim upperCaseFileContents As String = StringUtils.InvariantUCase(fileContents)
                ' The tags are searched in an upper-cased copy so that case does not matter, and
                ' the positions found there are used to cut the original text.
                Dim startTagIdx As Integer = upperCaseFileContents.IndexOf(startTag, StringComparison.InvariantCulture)
                'check whether <LINK REL="STYLESHEET is there in file or not.
                If startTagIdx < 0 Then
                    Return
                End If
                ' Offset 20 starts the search inside the 21-character start tag, so the "/>" and
                ' Style.css found are those after this tag's start.
                Dim endTagIdx As Integer = upperCaseFileContents.IndexOf(endTag, startTagIdx + 20, StringComparison.InvariantCulture)
                'check whether <LINK REL="STYLESHEET /> is properly closed.
                If endTagIdx < 0 Then
                    Return
                End If
                Dim styleCSSTagIndex As Integer = upperCaseFileContents.IndexOf("STYLE.CSS", startTagIdx + 20, StringComparison.InvariantCulture)
                'make sure STYLE.CSS is there between <LINK REL="STYLESHEET and />
                If styleCSSTagIndex < 0 OrElse styleCSSTagIndex > endTagIdx Then
                    Return
                End If
                Dim finalFileContent As StringBuilder = New StringBuilder(fileContents.Substring(0, startTagIdx))
                finalFileContent.Append("<link rel=""stylesheet"" rev=""stylesheet"" type=""text/css"" href=""../Styles/BaseStyles.css""/>" & vbCrLf & "    <link rel=""stylesheet"" rev=""stylesheet"" type=""text/css"" href=""../Styles/Styles.css""/>")
                ' endTagIdx + 2 skips the two characters of "/>", so everything after the old tag
                ' is kept unchanged.
                finalFileContent.Append(fileContents.Substring(endTagIdx + 2))
                WriteFileText(file, finalFileContent.ToString(), False)
            Catch exception As Exception
                Dim exceptionMessage As String = exception.Message
            End Try
        End Sub

#End Region

#Region "Migration to 5.2.1"

        ''' <summary>
        ''' Runs only for projects older than 5.2.1. It sets RegenerateFilesOlderThan to the current
        ''' time, reads the theme direction before the BaseStyles files are deleted, and passes that
        ''' direction to CopyThemeFiles.
        ''' </summary>
        Private Sub UpgradeToVersion521()
            Dim isRightToLeft As Boolean
            Dim ilist As List(Of String)
            Dim themeName As String
            Dim comparerVersion As Version = New Version(5, 2, 1)

            If Not (ProjectVersion < comparerVersion) Then
                Return
            End If

            ' The value comes from Now.ToString(), so its format follows the current culture.
            AppInfoSettings.Current.SetOptionValue("RegenerateFilesOlderThan", Now.ToString(), Nothing)
            isRightToLeft = SharedUtils.IsAppThemeRightToLeft(Me.ProjectPath, Nothing)
            CopyBaseStyleFiles()
            themeName = CStr(AppInfoSettings.Current.GetOptionValue("Theme", Nothing))
            ilist = WizardHelpers.CopyThemeFiles(Me.ProjectPath, themeName, True, True, True, False, Nothing,
            isRightToLeft, ProjectUpgrader.DeferWrites)
            If Not (ilist Is Nothing) AndAlso (ilist.Count > 0) Then
                ProjectUpgrader.PendingFiles.AddRange(ilist)
            End If
        End Sub

        ''' <summary>
        ''' Deletes Styles\BaseStyles.* files, logging each one. It returns at once when the project
        ''' has no Styles folder.
        ''' </summary>
        Private Sub CopyBaseStyleFiles()
            If Not Directory.Exists(Me.ProjectPath & "\Styles") Then Return
            Dim files() As String =
            System.IO.Directory.GetFiles(Me.ProjectPath & "\Styles\", "BaseStyles.*")

            For Each styleFile As String In files
                If File.Exists(styleFile) Then
                    DeleteFileIfExists(styleFile, True)
                    LogDelete(styleFile)
                End If
            Next
        End Sub

#End Region

#Region "Migration to 6.0.0"

        ''' <summary>
        ''' Runs only for projects older than 6.0.0. The current AppInfoSettings is swapped for a
        ''' clone made by GetClone before any option is converted. Option conversions from
        ''' Migration60.xml run first, the theme is read only after them, and
        ''' ProcessComponentDefinitions runs last, after header, theme, email and print header files
        ''' are in place.
        ''' </summary>
        Private Sub UpgradeToVersion600()
            Dim commands, paths As ArrayList
            Dim clonedInfo As AppInfoSettings
            Dim ilist As List(Of String)
            Dim currentAppInfo As AppInfoSettings
            Dim themeName As String
            Dim compVersion As Version = New Version(6, 0, 0)

            If Not (Me.ProjectVersion < compVersion) Then
                Return
            End If

            currentAppInfo = AppInfoSettings.Current
            clonedInfo = AppInfoSettings.GetClone(currentAppInfo)

            AppInfoSettings.ReplaceWith(clonedInfo)

            commands = New ArrayList
            paths = New ArrayList
            ' ReadMigrationData fills commands with the ConvertOption nodes and paths with the
            ' ConvertPath nodes, and both lists are then passed to MigrateOptionKeys.
            Me.ReadMigrationData("Migration60.xml", commands, paths)
            Me.MigrateOptionKeys(commands, paths)

            ReplaceResxResources()
            MigrateEntityFiles()
            MigrateControlsFile()
            ReplaceAjaxToolkitDll()
            ReplaceMySqlDll()
            ReplaceBaseApplicationFiles()
            ReplaceImportFiles()
            ReplaceSetLanguagePage()
            ReplaceSignInControls()
            ReplacePaginationShortFiles()

            DeleteFileIfExists(Me.ProjectPath & "\ApplicationWebForm.js", True)
            DeleteFileIfExists(Me.ProjectPath & "\Bin\report.dll", True)

            ' The same header refresh as in the 5.2.0 step runs again. Header.html is replaced,
            ' and the header's XML, control and code file are deleted.
            CopyHeaderFooterFiles()

            themeName = CStr(AppInfoSettings.Current.GetOptionValue("Theme", Nothing))
            ' Paths that CopyThemeFiles returns are queued in PendingFiles, as in the other steps.
            ilist = WizardHelpers.CopyThemeFiles(Me.ProjectPath, themeName, True, True, False, False, Nothing,
            False, ProjectUpgrader.DeferWrites)
            If Not (ilist Is Nothing) AndAlso (ilist.Count > 0) Then
                ProjectUpgrader.PendingFiles.AddRange(ilist)
            End If

            CopyEmailAndPrintHeaders(themeName)
            ProcessComponentDefinitions()
        End Sub

        ''' <summary>
        ''' Copies EmailHeader.html and PrintHeader.html from the theme's "Header and Footer"
        ''' folder, and EmailHeader.xml and PrintHeader.xml from the "Header and Footer" folder
        ''' under the path DesignerContext.GetProjectFileName returns, over the project's copies.
        ''' The copies run in order, so an exception stops the rest. Its message is passed to
        ''' LogDelete after "Header.xml" with no separator, for example "Header.xmlCould not find
        ''' file".
        ''' </summary>
        Private Sub CopyEmailAndPrintHeaders(ByVal themeName As String)
            Try
                Dim headerPath, designHeaderPath As String

                Dim prevVersion As New Version(4, 0, 0)

                designHeaderPath = SharedUtils.GetDesignThemesPath(themeName & "\Header and Footer", "") & "\EmailHeader.html"
                headerPath = Me.ProjectPath & "\Header and Footer\EmailHeader.html"
                CopyFileForce(designHeaderPath, headerPath, True)
                designHeaderPath = SharedUtils.GetDesignThemesPath(themeName & "\Header and Footer", "") & "\PrintHeader.html"
                headerPath = Me.ProjectPath & "\Header and Footer\PrintHeader.html"
                CopyFileForce(designHeaderPath, headerPath, True)

                designHeaderPath = DesignerContext.GetProjectFileName() & "\Header and Footer\EmailHeader.xml"
                headerPath = Me.ProjectPath & "\Header and Footer\EmailHeader.xml"
                CopyFileForce(designHeaderPath, headerPath, True)
                designHeaderPath = DesignerContext.GetProjectFileName() & "\Header and Footer\PrintHeader.xml"
                headerPath = Me.ProjectPath & "\Header and Footer\PrintHeader.xml"
                CopyFileForce(designHeaderPath, headerPath, True)
            Catch ex As Exception
                Me.LogDelete("Header.xml" & ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Loads the named file from the designer's Xml folder, expects a MigrationData root and
        ''' appends to the caller's lists. ConvertOption children of each OptionConversions element
        ''' go to commandOut and ConvertPath children go to pathsOut, in document order. Other
        ''' elements are ignored, and every OptionConversions section is read.
        ''' </summary>
        Private Sub ReadMigrationData(ByVal xmlFileName As String, ByRef commandOut As ArrayList, ByRef pathsOut As ArrayList)
            ' Get the xml file.
            Dim migrationDataFile As String = SharedUtils.GetDesignerPath("Xml", xmlFileName)
            Dim root As XmlNode
            Dim xDoc As XmlDocument = New XmlDocument
            ' XmlDocument.Load throws when the file is missing or is not well-formed XML. A
            ' document without a MigrationData root leaves root as Nothing, so the loop below
            ' fails with a NullReferenceException.
            xDoc.Load(migrationDataFile)
            root = xDoc.SelectSingleNode("MigrationData")
            For Each curNode As XmlNode In root.ChildNodes
                Dim name As String = curNode.LocalName
                If name = "OptionConversions" Then
                    For Each item As XmlNode In curNode.ChildNodes
                        Dim itemName As String = item.LocalName
                        If itemName = "ConvertOption" Then
                            commandOut.Add(item)
                        ElseIf itemName = "ConvertPath" Then
                            pathsOut.Add(item)
                        End If
                    Next
                End If
            Next
        End Sub

#End Region

    End Class

#End Region

End Namespace
