Imports System.IO
Imports System.Security.Cryptography
Imports GalvaVik.DesignerUI.Editing

Namespace Designer
Friend Class PageFileOperations
    ''' <summary>
    ''' Chooses the branch taken in PageOperationImpl and MigratePageToOldSafe; the values are only
    ''' compared, never stored.
    ''' </summary>
    Private Enum PageOperation
        Copy = 0
        Delete = 1
        Rename = 2
    End Enum

    ''' <summary>
    ''' Regular expression that matches a whole name made of one or more ASCII letters, digits,
    ''' underscores or hyphens.
    ''' </summary>
    Friend Const FileNamePattern As String = "^[a-zA-Z0-9_-]+$"
    ''' <summary>
    ''' Highest numeric suffix BackupFile tries. Because the loop also tries the plain ".old" name,
    ''' a file gets up to 51 attempts.
    ''' </summary>
    Friend Const MaxBackupAttempts As Integer = 50

    ''' <summary>
    ''' Returns the path of the new copy, or an empty string when PageOperationImpl reports False.
    ''' That only happens when the sitemap prompt is cancelled.
    ''' </summary>
    Friend Shared Function CopyPage(ByVal layoutPath As String) As String
        ' The check uses the derived .html layout path, not the path passed in. A page is only
        ' valid if its layout file exists, so a null or missing layout throws instead of
        ' prompting.
        If IsNothing(layoutPath) OrElse File.Exists(GetLayoutFilePath(layoutPath)) = False Then
            Throw New ArgumentException("Invalid file name passed to page operation: " + layoutPath)
        End If
        Dim ext As String
        Dim fileNum As Integer
        Dim filePath As String = GetLayoutFilePath(layoutPath)
        Dim pageFileInfo As New FileInfo(filePath)
        ' Puts a "Copy_of_" prefix on the file name. Example: "C:\App\Pages\Orders.aspx" maps to
        ' the layout "C:\App\Pages\Orders.html", which gives "C:\App\Pages\Copy_of_Orders.html".
        Dim newFileName As String = filePath.Replace(pageFileInfo.Name, "Copy_of_" + pageFileInfo.Name)
        fileNum = 1
        ' Steps through numbered names until one is free. If Copy_of_Orders.html exists, the loop
        ' tries Copy_2_of_Orders.html, then Copy_3_of_Orders.html, and so on.
        While File.Exists(newFileName)
            fileNum += 1
            If fileNum > 1 Then
                ext = fileNum.ToString() + "_"
            Else
                ext = ""
            End If
            newFileName = filePath.Replace(pageFileInfo.Name, "Copy_" + ext + "of_" + pageFileInfo.Name)
        End While

        ' The returned name takes the extension of the caller's page file, so "Orders.aspx" yields
        ' "Copy_of_Orders.aspx". PageOperationImpl maps it back to the .html layout itself.
        If layoutPath.EndsWith(".aspx") Then
            newFileName = newFileName.Replace(".html", ".aspx")
        ElseIf layoutPath.EndsWith(".ascx") Then
            newFileName = newFileName.Replace(".html", ".ascx")
        End If

        If (PageOperationImpl(layoutPath, newFileName, PageOperation.Copy)) Then
            Return newFileName
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Throws ArgumentException for a null path or a page without a layout file. Otherwise it
    ''' returns PageOperationImpl's result, which is False if the user cancels any prompt.
    ''' renameIfBackingFilesExist is passed through to every prompt and skips the read-only file
    ''' dialog in MigratePageToOldSafe.
    ''' </summary>
    Friend Shared Function DeletePage(ByVal layoutPath As String, ByVal renameIfBackingFilesExist As Boolean) As Boolean
        If IsNothing(layoutPath) OrElse File.Exists(GetLayoutFilePath(layoutPath)) = False Then
            Throw New ArgumentException("Invalid file name passed to page operation: " + layoutPath)
        End If

        Return PageOperationImpl(layoutPath, Nothing, PageOperation.Delete, renameIfBackingFilesExist)
    End Function

    Friend Shared Function RenamePage(ByVal layoutPath As String, ByVal newFileName As String) As Boolean
        ' Unlike copy and delete, a page without a layout file is not an error here. The user is
        ' told, and True is returned so callers do not treat it as a failed rename.
        If IsNothing(layoutPath) OrElse File.Exists(GetLayoutFilePath(layoutPath)) = False Then
            MessageBox.Show("Rename is not allowed on " & layoutPath & " because it has no associated layout file.", "Rename Not Allowed", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return True
        End If

        ' The new name must be in the same folder as the old one: the text before the last
        ' backslash must match in both. For example, "C:\App\Pages\Orders.aspx" and
        ' "C:\App\Pages\Sales.aspx" both give "C:\App\Pages". Both paths must contain a backslash
        ' for the Substring calls to work.
        If IsNothing(newFileName) OrElse newFileName.Substring(0, newFileName.LastIndexOf("\", StringComparison.InvariantCulture)) <> layoutPath.Substring(0, layoutPath.LastIndexOf("\", StringComparison.InvariantCulture)) Then
            Throw New ArgumentException("Invalid newFileName passed to RenamePage: " + newFileName)
        End If

        Return PageOperationImpl(layoutPath, newFileName, PageOperation.Rename)
    End Function

    ''' <summary>
    ''' Sets the page title element to the bare file name of title, so "C:\App\Sales.html" becomes
    ''' "Sales". The text returned by DesignerUtilities.ToDisplayPath for htmlFile is treated as the
    ''' file's contents. The rewritten text is written back only when CheckIfSaveSuccess accepts the
    ''' target.
    ''' </summary>
    Private Shared Sub UpdatePageTitle(ByVal htmlFile As String, ByVal title As String)
        Dim pageText As String = DesignerUtilities.ToDisplayPath(htmlFile)
        Dim updatedText As String = DesignTemplateHelper.SetElementValue(pageText, "title", Path.GetFileNameWithoutExtension(title), -1)
        If MigrationHelpers.CheckIfSaveSuccess(htmlFile, False, True, "saved") = True Then
            SharedUtils.WriteTextFile(htmlFile, updatedText, False, True)
        End If
    End Sub

    ''' <summary>
    ''' Shared worker for all three operations. browserLayoutFileName may be any of the page's file
    ''' names; it is reduced to the .html layout and the .xml definition. newBrowserLayoutFileName
    ''' is Nothing for Delete, so all new-side paths stay empty. Returns False as soon as any prompt
    ''' is cancelled, and True otherwise.
    ''' </summary>
    Private Shared Function PageOperationImpl(ByVal browserLayoutFileName As String, ByVal newBrowserLayoutFileName As String, ByVal operationType As PageOperation, Optional ByVal renameIfBackingFilesExist As Boolean = False) As Boolean

        Dim newLayoutFileName As String
        Dim newDefFileName As String

        Dim layoutFileName As String = GetLayoutFilePath(browserLayoutFileName)
        Dim defFileName As String = GetLayoutXmlPath(layoutFileName)
        newLayoutFileName = ""
        newDefFileName = ""

        ' The sitemap sits next to the layout under the same root, so "Orders.html" gives
        ' "Orders.sitemap".
        Dim sitemapFileName As String = layoutFileName.Replace(".html", ".sitemap")
        Dim newSitemapFileName As String = ""

        If Not IsNothing(newBrowserLayoutFileName) Then
            newLayoutFileName = GetLayoutFilePath(newBrowserLayoutFileName)
            newDefFileName = GetLayoutXmlPath(newBrowserLayoutFileName)
            newSitemapFileName = newLayoutFileName.Replace(".html", ".sitemap")
        End If

        Dim filesToMoveLayoutRoot As String
        Dim filesToMoveArray As FileInfo()
        Dim filesToMoveInfo As FileInfo

        Select Case operationType
            Case PageOperation.Copy
                ' Copies the layout only when the target passes the save check. Its cache entry is
                ' then dropped and the read-only flag cleared, so the designer reloads a writable
                ' copy instead of a stale cached one.
                If MigrationHelpers.CheckIfSaveSuccess(newLayoutFileName, renameIfBackingFilesExist, True, "saved") Then
                    File.Copy(layoutFileName, newLayoutFileName)
                    DesignerCache.RemoveCachedFile(newLayoutFileName)
                    BaseClasses.Utils.FileUtils.SetFileReadOnly(newLayoutFileName, False)
                End If

            Case PageOperation.Delete
                ' The delete path asks about the layout file first. Cancel stops before any
                ' sibling file is touched, and Yes evicts the layout from the designer cache.
                Select Case MigrationHelpers.PromptUserToOverwrite(layoutFileName, renameIfBackingFilesExist, True)
                    Case DialogResult.Cancel
                        Return False
                    Case DialogResult.Yes
                        DesignerCache.RemoveCachedFile(layoutFileName)
                End Select

                filesToMoveArray = Directory.GetParent(layoutFileName).GetFiles()
                ' Turns "...\Orders.html" into the prefix "...\Orders.", which matches sibling
                ' files such as "Orders.summary.report" but not "OrdersArchive.report".
                filesToMoveLayoutRoot = layoutFileName.Replace(".html", ".")
                For Each filesToMoveInfo In filesToMoveArray
                    If filesToMoveInfo.FullName.StartsWith(filesToMoveLayoutRoot) Then
                        ' Only .word and .report companions get the prompt. A No answer moves on
                        ' to the next file instead of ending the delete.
                        If filesToMoveInfo.FullName.EndsWith(".word") OrElse filesToMoveInfo.FullName.EndsWith(".report") Then
                            Select Case MigrationHelpers.PromptUserToOverwrite(filesToMoveInfo.FullName, renameIfBackingFilesExist, True)
                                Case DialogResult.Cancel
                                    Return False
                                Case DialogResult.Yes
                                    DesignerCache.RemoveCachedFile(filesToMoveInfo.FullName)
                                Case Else
                                    Continue For
                            End Select
                        End If
                    End If
                Next filesToMoveInfo

            Case PageOperation.Rename
                ' For rename, the layout is moved with a prompt. Cancel aborts, and Yes evicts any
                ' cached copy under the new name so the moved file is read fresh.
                Select Case MigrationHelpers.MoveFileWithPrompt(layoutFileName, newLayoutFileName, renameIfBackingFilesExist, True)
                    Case DialogResult.Cancel
                        Return False
                    Case DialogResult.Yes
                        DesignerCache.RemoveCachedFile(newLayoutFileName)
                End Select
        End Select

        'Delete the saved preview html so that browser reloads the refreshed layout file
        Dim previewHtmlFile As String = layoutFileName.Replace(".html", ".preview.html")
        ' The preview path is built from the old layout name for all three operations, so a copy
        ' also removes the source page's preview.
        If File.Exists(previewHtmlFile) Then
            File.Delete(previewHtmlFile)
        End If

        ' Everything about the definition file is skipped when the old .xml does not exist,
        ' including MigratePageToOldSafe. A page without a definition never has its generated
        ' files touched.
        If Not IsNothing(defFileName) AndAlso (File.Exists(defFileName)) Then
            ' Reduces each definition path to the text before the first dot of its file name, so
            ' "C:\App\Pages\Orders.xml" gives "Orders". For Delete the new path is empty and the
            ' new name stays empty.
            Dim oldDefFile As String = defFileName.Substring(defFileName.LastIndexOf("\", StringComparison.InvariantCulture) + 1)
            Dim newDefFile As String = newDefFileName.Substring(newDefFileName.LastIndexOf("\", StringComparison.InvariantCulture) + 1)
            oldDefFile = oldDefFile.Substring(0, oldDefFile.IndexOf(".", StringComparison.InvariantCulture))
            If newDefFile.Contains(".") Then
                newDefFile = newDefFile.Substring(0, newDefFile.IndexOf(".", StringComparison.InvariantCulture))
            End If

            ' Copy builds the new definition from the old one with names rewritten, round-trips it
            ' through ComponentDefinition to parse the XML, and writes it only if the target
            ' passes the save check.
            If operationType = PageOperation.Copy Then
                Dim newDef As String = DesignerUtilities.ToDisplayPath(defFileName)
                newDef = ReplaceComponentNames(newDef, oldDefFile, newDefFile)
                Dim defn As New ComponentDefinitions.ComponentDefinition
                defn.FromStrXml(newDef)
                If MigrationHelpers.CheckIfSaveSuccess(newDefFileName, renameIfBackingFilesExist, True, "saved") = True Then
                    defn.PrintToFile(newDefFileName)
                End If
            End If

            If operationType <> PageOperation.Copy Then
                ' Generated files are migrated before the definition is prompted on or rewritten.
                ' MigratePageToOldSafe reads GenerateDirectory and Type from the old definition,
                ' so that file must still exist at its old path when the call starts.
                If Not MigratePageToOldSafe(renameIfBackingFilesExist, defFileName, newDefFileName, operationType, oldDefFile, newDefFile) Then
                    Return False
                End If

                ' During a rename, MigratePageToOldSafe has already moved the definition, so this
                ' check normally finds nothing. For a delete, the old definition is still in place
                ' and gets the overwrite prompt.
                If File.Exists(defFileName) Then
                    Select Case MigrationHelpers.PromptUserToOverwrite(defFileName, renameIfBackingFilesExist, True)
                        Case DialogResult.Cancel
                            Return False
                        Case DialogResult.Yes
                            DesignerCache.RemoveCachedFile(defFileName)
                    End Select
                End If
            End If

            If operationType = PageOperation.Rename Then
                ' Reads the definition from its new location after the move, replaces the old page
                ' name with the new one, and saves it only when the prompt returns Yes.
                Dim renamedDef As String = DesignerUtilities.ToDisplayPath(newDefFileName)
                renamedDef = ReplaceComponentNames(renamedDef, oldDefFile, newDefFile)
                Dim renamedDefn As New ComponentDefinitions.ComponentDefinition
                renamedDefn.FromStrXml(renamedDef)
                Select Case MigrationHelpers.PromptUserToOverwrite(newDefFileName, renameIfBackingFilesExist, True, "saved")
                    Case DialogResult.Cancel
                        Return False
                    Case DialogResult.Yes
                        renamedDefn.PrintToFile(newDefFileName)
                End Select
            End If
        End If

        'If there is a sitemap file, rename, delete or copy it as well.
        If File.Exists(sitemapFileName) Then
            ' The sitemap follows the layout: it is moved on rename, prompted on for delete, and
            ' copied on copy only when the prompt returns Yes.
            If operationType = PageOperation.Rename Then
                Select Case MigrationHelpers.MoveFileWithPrompt(sitemapFileName, newSitemapFileName, renameIfBackingFilesExist, True)
                    Case DialogResult.Cancel
                        Return False
                End Select
            ElseIf operationType = PageOperation.Delete Then
                Select Case MigrationHelpers.PromptUserToOverwrite(sitemapFileName, renameIfBackingFilesExist, True)
                    Case DialogResult.Cancel
                        Return False
                End Select
            ElseIf operationType = PageOperation.Copy Then
                Select Case MigrationHelpers.PromptUserToOverwrite(newSitemapFileName, renameIfBackingFilesExist, True, "saved")
                    Case DialogResult.Cancel
                        Return False
                    Case DialogResult.Yes
                        File.Copy(sitemapFileName, newSitemapFileName)
                End Select
            End If
        End If

        ' Reached only when no prompt was cancelled. It does not mean every optional file existed
        ' or was changed.
        Return True
    End Function

    ''' <summary>
    ''' Handles the generated page, class, code-behind, controls and interface files for delete and
    ''' rename; copy changes none of them. The definition at defFileName supplies the generation
    ''' directory and page type, so it must exist when this is called. oldPageName and newPageName
    ''' are bare names such as "Orders", without folder or extension.
    ''' </summary>
    Private Shared Function MigratePageToOldSafe(ByVal renameIfBackingFilesExist As Boolean, ByVal defFileName As String, ByVal newDefFileName As String, ByVal operationType As PageOperation, ByVal oldPageName As String, ByVal newPageName As String) As Boolean
        Dim buildLanguage As String
        Dim appPath As String
        Dim definition As New ComponentDefinitions.ComponentDefinition(defFileName)
        Dim pageType As String
        Dim extension As String

        Dim generateDirectory As String = definition.GetSelfAttribute("GenerateDirectory")
        pageType = definition.GetSelfAttribute("Type")
        appPath = SharedUtils.GetApplicationPath("", "")
        ' Only a Type of exactly "Page" gives .aspx. Every other value, including a missing
        ' attribute, is treated as a user control with .ascx.
        If pageType = "Page" Then
            extension = ".aspx"
        Else
            extension = ".ascx"
        End If
        buildLanguage = DesignerUtilities.GetCodeLanguageExtension(DesignerContext.GetCodeLanguage())

        ' Example: app path "C:\App", GenerateDirectory "Orders" and page "Orders" give
        ' "C:\App\Orders\Orders.aspx". Controls and interface files go under an App_Code subfolder
        ' instead, and the interface name gets an "I" prefix.
        Dim pageFileName As String = appPath & "\" & generateDirectory & "\" & oldPageName & extension
        Dim classFileName As String = appPath & "\" & generateDirectory & "\" & NameFormatter.ToClassName(oldPageName) & "." & buildLanguage
        Dim codeBehindFileName As String = appPath & "\" & generateDirectory & "\" & NameFormatter.ToFileName(oldPageName) & extension & "." & buildLanguage
        Dim controlsFileName As String = appPath & "\App_Code\" & generateDirectory & "\" & NameFormatter.ToFileName(oldPageName) & ".controls." & buildLanguage
        Dim interfaceFileName As String = appPath & "\App_Code\" & generateDirectory & "\I" & NameFormatter.ToFileName(oldPageName) & "." & buildLanguage

        Dim newPageFileName As String = ""
        Dim newClassFileName As String = ""
        Dim newCodeBehindFileName As String = ""
        Dim newControlsFileName As String = ""
        Dim newInterfaceFileName As String = ""
        ' New-side paths are built only for rename. For delete they stay empty, which later makes
        ' RenameNestedControlsInPage see no previous name.
        If operationType = PageOperation.Rename AndAlso Not IsNothing(defFileName) Then
            newPageFileName = appPath & "\" & generateDirectory & "\" & newPageName & extension
            newClassFileName = appPath & "\" & generateDirectory & "\" & NameFormatter.ToClassName(newPageName) & "." & buildLanguage
            newCodeBehindFileName = appPath & "\" & generateDirectory & "\" & NameFormatter.ToFileName(newPageName) & extension & "." & buildLanguage
            newControlsFileName = appPath & "\App_Code\" & generateDirectory & "\" & NameFormatter.ToFileName(newPageName) & ".controls." & buildLanguage
            newInterfaceFileName = appPath & "\App_Code\" & generateDirectory & "\I" & NameFormatter.ToFileName(newPageName) & "." & buildLanguage
        End If

        ' A project file object is created only for formats other than VS2008 and VS2005. Every
        ' later use is guarded by the same test, so it is never used while Nothing.
        Dim projectFile As VsProjectFile = Nothing
        If ApplicationProjectBuilder.GetProjectFileFormat() <> ApplicationProjectBuilder.ProjectFileFormatValue.VS2008 AndAlso ApplicationProjectBuilder.GetProjectFileFormat() <> ApplicationProjectBuilder.ProjectFileFormatValue.VS2005 Then
            projectFile = New VsProjectFile()
        End If

        Select Case operationType
            Case PageOperation.Copy

            Case PageOperation.Delete
                Dim readOnlyFiles As New List(Of String)
                ' With renameIfBackingFilesExist False, each file that fails the non-forcing save
                ' check is gathered into one list. The user then sees a single Overwrite/Cancel
                ' dialog instead of one prompt per file.
                If Not renameIfBackingFilesExist Then
                    If Not MigrationHelpers.CheckIfSaveSuccess(pageFileName, False, False, "saved") Then
                        readOnlyFiles.Add(pageFileName)
                    End If
                    If Not MigrationHelpers.CheckIfSaveSuccess(classFileName, False, False, "saved") Then
                        readOnlyFiles.Add(classFileName)
                    End If
                    If Not MigrationHelpers.CheckIfSaveSuccess(codeBehindFileName, False, False, "saved") Then
                        readOnlyFiles.Add(codeBehindFileName)
                    End If
                    If Not MigrationHelpers.CheckIfSaveSuccess(controlsFileName, False, False, "saved") Then
                        readOnlyFiles.Add(controlsFileName)
                    End If
                    If Not MigrationHelpers.CheckIfSaveSuccess(interfaceFileName, False, False, "saved") Then
                        readOnlyFiles.Add(interfaceFileName)
                    End If
                    If readOnlyFiles IsNot Nothing AndAlso readOnlyFiles.Count > 0 Then
                        MigrationHelpers.SortAndRemoveDuplicates(readOnlyFiles)
                        Dim messageLines As String() = MigrationHelpers.BuildFileLockMessageLines("modify")
                        Dim buttonLabels As String() = {"Overwrite", "", "Cancel"}
                        Dim options As New ActivationOptions(buttonLabels)
                        Dim overwriteDialog As New OverwriteForm(messageLines(0), messageLines(1), readOnlyFiles, "Save Changes?", options)
                        Dim result As DialogResult = overwriteDialog.ShowDialog()
                        If result = DialogResult.Cancel Then
                            Return False
                        End If
                    End If
                End If

                ' These calls run whether or not the dialog was shown, and their results are
                ' ignored. They are made with the second argument True before any file is deleted.
                MigrationHelpers.CheckIfSaveSuccess(pageFileName, True, False, "saved")
                MigrationHelpers.CheckIfSaveSuccess(classFileName, True, False, "saved")
                MigrationHelpers.CheckIfSaveSuccess(codeBehindFileName, True, False, "saved")
                MigrationHelpers.CheckIfSaveSuccess(controlsFileName, True, False, "saved")
                MigrationHelpers.CheckIfSaveSuccess(interfaceFileName, True, False, "saved")

                ' The generated files are deleted one by one, each only if it exists. The page,
                ' class and code-behind also come out of the project file; the App_Code controls
                ' and interface files do not.
                If File.Exists(pageFileName) Then
                    File.Delete(pageFileName)
                    If ApplicationProjectBuilder.GetProjectFileFormat() <> ApplicationProjectBuilder.ProjectFileFormatValue.VS2008 AndAlso ApplicationProjectBuilder.GetProjectFileFormat() <> ApplicationProjectBuilder.ProjectFileFormatValue.VS2005 Then
                        projectFile.RemoveFile(pageFileName, False)
                    End If
                End If
                If File.Exists(classFileName) Then
                    File.Delete(classFileName)
                    If ApplicationProjectBuilder.GetProjectFileFormat() <> ApplicationProjectBuilder.ProjectFileFormatValue.VS2008 AndAlso ApplicationProjectBuilder.GetProjectFileFormat() <> ApplicationProjectBuilder.ProjectFileFormatValue.VS2005 Then
                        projectFile.RemoveFile(pageFileName, False)
                        projectFile.RemoveFile(classFileName, False)
                    End If
                End If
                If File.Exists(codeBehindFileName) Then
                    File.Delete(codeBehindFileName)
                    If ApplicationProjectBuilder.GetProjectFileFormat() <> ApplicationProjectBuilder.ProjectFileFormatValue.VS2008 AndAlso ApplicationProjectBuilder.GetProjectFileFormat() <> ApplicationProjectBuilder.ProjectFileFormatValue.VS2005 Then
                        projectFile.RemoveFile(codeBehindFileName, False)
                    End If
                End If
                If File.Exists(controlsFileName) Then
                    File.Delete(controlsFileName)
                End If
                If File.Exists(interfaceFileName) Then
                    File.Delete(interfaceFileName)
                End If

            Case PageOperation.Rename
                Dim readOnlyFiles As New List(Of String)
                Dim result As DialogResult
                ' The rename check covers both the old and new path of every generated file and of
                ' the definition, so a locked target is reported before anything moves.
                If Not renameIfBackingFilesExist Then
                    If Not MigrationHelpers.CheckIfSaveSuccess(pageFileName, False, False, "saved") Then
                        readOnlyFiles.Add(pageFileName)
                    End If
                    If Not MigrationHelpers.CheckIfSaveSuccess(newPageFileName, False, False, "saved") Then
                        readOnlyFiles.Add(newPageFileName)
                    End If
                    If Not MigrationHelpers.CheckIfSaveSuccess(classFileName, False, False, "saved") Then
                        readOnlyFiles.Add(classFileName)
                    End If
                    If Not MigrationHelpers.CheckIfSaveSuccess(newClassFileName, False, False, "saved") Then
                        readOnlyFiles.Add(newClassFileName)
                    End If
                    If Not MigrationHelpers.CheckIfSaveSuccess(codeBehindFileName, False, False, "saved") Then
                        readOnlyFiles.Add(codeBehindFileName)
                    End If
                    If Not MigrationHelpers.CheckIfSaveSuccess(newCodeBehindFileName, False, False, "saved") Then
                        readOnlyFiles.Add(newCodeBehindFileName)
                    End If
                    If Not MigrationHelpers.CheckIfSaveSuccess(controlsFileName, False, False, "saved") Then
                        readOnlyFiles.Add(controlsFileName)
                    End If
                    If Not MigrationHelpers.CheckIfSaveSuccess(newControlsFileName, False, False, "saved") Then
                        readOnlyFiles.Add(newControlsFileName)
                    End If
                    If Not MigrationHelpers.CheckIfSaveSuccess(interfaceFileName, False, False, "saved") Then
                        readOnlyFiles.Add(interfaceFileName)
                    End If
                    If Not MigrationHelpers.CheckIfSaveSuccess(newInterfaceFileName, False, False, "saved") Then
                        readOnlyFiles.Add(newInterfaceFileName)
                    End If
                    If Not MigrationHelpers.CheckIfSaveSuccess(defFileName, False, False, "saved") Then
                        readOnlyFiles.Add(defFileName)
                    End If
                    If Not MigrationHelpers.CheckIfSaveSuccess(newDefFileName, False, False, "saved") Then
                        readOnlyFiles.Add(newDefFileName)
                    End If
                    If readOnlyFiles IsNot Nothing AndAlso readOnlyFiles.Count > 0 Then
                        MigrationHelpers.SortAndRemoveDuplicates(readOnlyFiles)
                        Dim messageLines As String() = MigrationHelpers.BuildFileLockMessageLines("modify")
                        Dim buttonLabels As String() = {"Overwrite", "", "Cancel"}
                        Dim options As New ActivationOptions(buttonLabels)
                        Dim overwriteDialog As New OverwriteForm(messageLines(0), messageLines(1), readOnlyFiles, "Save Changes?", options)
                        result = overwriteDialog.ShowDialog()
                        If result = DialogResult.Cancel Then
                            Return False
                        End If
                    End If
                End If

                MigrationHelpers.CheckIfSaveSuccess(pageFileName, True, False, "saved")
                MigrationHelpers.CheckIfSaveSuccess(newPageFileName, True, False, "saved")
                ' As in the delete branch, this runs unconditionally with the second argument True
                ' on all twelve paths, and the results are ignored.
                MigrationHelpers.CheckIfSaveSuccess(classFileName, True, False, "saved")
                MigrationHelpers.CheckIfSaveSuccess(newClassFileName, True, False, "saved")
                MigrationHelpers.CheckIfSaveSuccess(codeBehindFileName, True, False, "saved")
                MigrationHelpers.CheckIfSaveSuccess(newCodeBehindFileName, True, False, "saved")
                MigrationHelpers.CheckIfSaveSuccess(controlsFileName, True, False, "saved")
                MigrationHelpers.CheckIfSaveSuccess(newControlsFileName, True, False, "saved")
                MigrationHelpers.CheckIfSaveSuccess(interfaceFileName, True, False, "saved")
                MigrationHelpers.CheckIfSaveSuccess(newInterfaceFileName, True, False, "saved")
                MigrationHelpers.CheckIfSaveSuccess(defFileName, True, False, "saved")
                MigrationHelpers.CheckIfSaveSuccess(newDefFileName, True, False, "saved")

                ' The definition is moved unconditionally, and File.Move throws if the target
                ' already exists. PageOperationImpl relies on the definition being at
                ' newDefFileName after this returns.
                File.Move(defFileName, newDefFileName)

                If File.Exists(pageFileName) Then
                    ' After each move, the file's text is rewritten so references to the old page
                    ' name use the new one. The page, class and code-behind entries in the project
                    ' are also swapped from the old path to the new one.
                    File.Move(pageFileName, newPageFileName)
                    UpdateSafeControlsFiles(newPageFileName, oldPageName, newPageName)
                    If ApplicationProjectBuilder.GetProjectFileFormat() <> ApplicationProjectBuilder.ProjectFileFormatValue.VS2008 AndAlso ApplicationProjectBuilder.GetProjectFileFormat() <> ApplicationProjectBuilder.ProjectFileFormatValue.VS2005 Then
                        projectFile.RemoveFile(pageFileName, False)
                        projectFile.AddFile(newPageFileName)
                    End If
                End If

                If File.Exists(classFileName) Then
                    File.Move(classFileName, newClassFileName)
                    UpdateSafeControlsFiles(newClassFileName, oldPageName, newPageName)
                    If ApplicationProjectBuilder.GetProjectFileFormat() <> ApplicationProjectBuilder.ProjectFileFormatValue.VS2008 AndAlso ApplicationProjectBuilder.GetProjectFileFormat() <> ApplicationProjectBuilder.ProjectFileFormatValue.VS2005 Then
                        projectFile.RemoveFile(classFileName, False)
                        projectFile.AddFile(newClassFileName)
                    End If
                End If

                If File.Exists(codeBehindFileName) Then
                    File.Move(codeBehindFileName, newCodeBehindFileName)
                    UpdateSafeControlsFiles(newCodeBehindFileName, oldPageName, newPageName)
                    If ApplicationProjectBuilder.GetProjectFileFormat() <> ApplicationProjectBuilder.ProjectFileFormatValue.VS2008 AndAlso ApplicationProjectBuilder.GetProjectFileFormat() <> ApplicationProjectBuilder.ProjectFileFormatValue.VS2005 Then
                        projectFile.RemoveFile(codeBehindFileName, False)
                        projectFile.AddFile(newCodeBehindFileName)
                    End If
                End If

                ' The controls and interface files are moved and rewritten like the others but are
                ' not registered in the project file.
                If File.Exists(controlsFileName) Then
                    File.Move(controlsFileName, newControlsFileName)
                    UpdateSafeControlsFiles(newControlsFileName, oldPageName, newPageName)
                End If

                If File.Exists(interfaceFileName) Then
                    File.Move(interfaceFileName, newInterfaceFileName)
                    UpdateSafeControlsFiles(newInterfaceFileName, oldPageName, newPageName)
                End If

                Dim layoutDirectoryName As String = appPath & "\" & generateDirectory
                Dim fullFileName As String
                Dim shortFileName As String

                Dim newReportFileName As String

                Dim fileList() As String = Directory.GetFiles(layoutDirectoryName)

                For Each fullFileName In fileList
                    ' Takes the name relative to the generation directory; the +1 skips the
                    ' backslash. Any name starting with the old page name and ending in .report
                    ' matches, so "Orders.summary.report" and also "OrdersArchive.report" do.
                    shortFileName = fullFileName.Substring(layoutDirectoryName.Length + 1)
                    If shortFileName.StartsWith(oldPageName) And shortFileName.EndsWith(".report") Then
                        ' Keeps everything after the old page name, so "Orders.summary.report"
                        ' becomes "Sales.summary.report" under the same directory.
                        Dim suffix As String = shortFileName.Substring(oldPageName.Length)
                        newReportFileName = appPath & "\" & generateDirectory & "\" & newPageName & suffix
                        Select Case MigrationHelpers.MoveFileWithPrompt(fullFileName, newReportFileName, False, True)
                            ' Only Cancel stops the rename. Every other dialog result moves on to
                            ' the next file.
                            Case DialogResult.Abort
                                'Do nothing...
                            Case DialogResult.Retry
                                'Do nothing...
                            Case DialogResult.Ignore
                                'Do nothing...
                            Case DialogResult.Yes
                                'Do nothing...
                            Case DialogResult.No
                                'Do nothing...
                            Case DialogResult.Cancel
                                Return False
                        End Select
                    End If
                Next

                ' The directory is listed again after the .report moves, so the .word pass sees
                ' the current file names.
                Dim fileList2() As String = Directory.GetFiles(layoutDirectoryName)
                Dim fullFileName2 As String
                Dim shortFileName2 As String
                'rename all the .word files that accompany the page and
                'check if their names will conflict.
                'if they do check with the user whether to overwrite them

                Dim newWordFileName As String

                ' The .word pass uses the same prefix-and-suffix rule as the .report pass: for
                ' example, "Orders.letter.word" becomes "Sales.letter.word". Cancel is likewise
                ' the only answer that aborts.
                For Each fullFileName2 In fileList2
                    shortFileName2 = fullFileName2.Substring(layoutDirectoryName.Length + 1)
                    If shortFileName2.StartsWith(oldPageName) And shortFileName2.EndsWith(".word") Then
                        Dim suffix2 As String = shortFileName2.Substring(oldPageName.Length)
                        newWordFileName = appPath & "\" & generateDirectory & "\" & newPageName & suffix2
                        Select Case MigrationHelpers.MoveFileWithPrompt(fullFileName2, newWordFileName, False, True)
                            Case DialogResult.Abort
                                'Do nothing...
                            Case DialogResult.Retry
                                'Do nothing...
                            Case DialogResult.Ignore
                                'Do nothing...
                            Case DialogResult.Yes
                                'Do nothing...
                            Case DialogResult.No
                                'Do nothing...
                            Case DialogResult.Cancel
                                Return False
                        End Select
                    End If
                Next
        End Select

        ' The project file is saved once, after every add and remove, and only for formats that
        ' created it.
        If ApplicationProjectBuilder.GetProjectFileFormat() <> ApplicationProjectBuilder.ProjectFileFormatValue.VS2008 AndAlso ApplicationProjectBuilder.GetProjectFileFormat() <> ApplicationProjectBuilder.ProjectFileFormatValue.VS2005 Then
            projectFile.Save(False, True)
        End If

        ' Only page (.aspx) deletes and renames update the designer configuration; user controls
        ' (.ascx) skip this. The deleted or old page path goes first and the new path second,
        ' which is empty for a delete.
        If (operationType = PageOperation.Delete Or operationType = PageOperation.Rename) AndAlso pageFileName.EndsWith(".aspx") Then
            RenameNestedControlsInPage(pageFileName, newPageFileName, operationType)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Clears designer configuration entries that point at the page given as the first argument,
    ''' and resets the default page if it was that page. For a rename, each matched entry is set to
    ''' the name built from the second argument. Names are compared as the parent folder name joined
    ''' with the file name by DesignerUtilities.CombinePath.
    ''' </summary>
    Private Shared Sub RenameNestedControlsInPage(ByVal newDefFile As String, ByVal previousBrowserDef As String, ByVal operationType As PageOperation)
        Dim updateNeeded As Boolean
        Dim newFileInfo As New FileInfo(newDefFile)
        Dim oldFileInfo As FileInfo = Nothing

        ' The second path is empty for a delete, so oldFileName stays empty and nothing is
        ' reassigned from it.
        If Not IsNothing(previousBrowserDef) AndAlso previousBrowserDef <> "" Then
            oldFileInfo = New FileInfo(previousBrowserDef)
        End If

        Dim newFileName As String = DesignerUtilities.CombinePath(newFileInfo.Directory.Name, newFileInfo.Name)
        Dim oldFileName As String = ""

        If Not IsNothing(oldFileInfo) Then
            oldFileName = DesignerUtilities.CombinePath(oldFileInfo.Directory.Name, oldFileInfo.Name)
        End If

        updateNeeded = False
        ' A deleted default page is replaced by "Shared/Default.aspx". A renamed one points at the
        ' name built from the second argument.
        If newFileName = DesignerContext.GetDefaultPage() Then
            If operationType = PageOperation.Rename Then
                DesignerContext.SetDefaultPage(oldFileName)
            Else
                DesignerContext.SetDefaultPage("Shared/Default.aspx")
            End If
        End If

        ' The same pattern repeats for each of the four configuration keys: a matching value is
        ' cleared, then set again only for a rename. Values that do not match are left alone.
        Dim browserLayoutFile As String = DesignerContext.GetConfigValueKey11()
        If browserLayoutFile IsNot Nothing AndAlso browserLayoutFile = newFileName Then
            DesignerContext.SetConfigValueKey11("")
            If operationType = PageOperation.Rename Then
                DesignerContext.SetConfigValueKey11(oldFileName)
            End If
            updateNeeded = True
        End If
        browserLayoutFile = DesignerContext.GetConfigValueKey10()
        If browserLayoutFile IsNot Nothing AndAlso browserLayoutFile = newFileName Then
            DesignerContext.SetConfigValueKey10("")
            If operationType = PageOperation.Rename Then
                DesignerContext.SetConfigValueKey10(oldFileName)
            End If
            updateNeeded = True
        End If
        browserLayoutFile = DesignerContext.GetConfigValueKey6()
        If browserLayoutFile IsNot Nothing AndAlso browserLayoutFile = newFileName Then
            DesignerContext.SetConfigValueKey6("")
            If operationType = PageOperation.Rename Then
                DesignerContext.SetConfigValueKey6(oldFileName)
            End If
            updateNeeded = True
        End If
        browserLayoutFile = DesignerContext.GetConfigValueKey7()
        If browserLayoutFile IsNot Nothing AndAlso browserLayoutFile = newFileName Then
            DesignerContext.SetConfigValueKey7("")
            If operationType = PageOperation.Rename Then
                DesignerContext.SetConfigValueKey7(oldFileName)
            End If
            updateNeeded = True
        End If
    End Sub

    ''' <summary>
    ''' Reads the moved file's text through DesignerUtilities.ToDisplayPath, rewrites old page names
    ''' with ReplaceComponentNames, and writes the result back to the same path. It must run after
    ''' the move, because the path it gets is the new one.
    ''' </summary>
    Private Shared Sub UpdateSafeControlsFiles(ByVal newDefFileName As String, ByVal oldPageName As String, ByVal newPageName As String)
        'Replace all old filename references with the new link
        Dim safeControlsFileContents As String = DesignerUtilities.ToDisplayPath(newDefFileName)

        safeControlsFileContents = ReplaceComponentNames(safeControlsFileContents, oldPageName, newPageName)

        'Write the newly updated contents back to the file
        SharedUtils.WriteTextFile(newDefFileName, safeControlsFileContents, False, True)
    End Sub

    ''' <summary>
    ''' Rewrites the page name in definition and generated text. Exact tag patterns are handled
    ''' first: Self/Name written on one line or across a newline with four-space indent, the Layout
    ''' file, DisplayName and three title casings. Each pattern is done once in raw XML and once
    ''' HTML-escaped with &amp;lt; and &amp;gt;, as it appears when a definition is embedded in
    ''' other text.
    ''' </summary>
    Friend Shared Function ReplaceComponentNames(ByVal pageDefinition As String, ByVal oldPageName As String, ByVal newPageName As String) As String
        Dim oldPage As String = oldPageName
        Dim newPage As String = newPageName

        Dim oldI As String = "I" & oldPage
        Dim newI As String = "I" & newPage

        pageDefinition = pageDefinition.Replace("<Self>" & vbNewLine _
                                                & "    <Name>" & oldPageName & "</Name>", "<Self>" & vbNewLine _
                                                                                    & "    <Name>" & newPageName & "</Name>")
        pageDefinition = pageDefinition.Replace("<Self><Name>" & oldPageName & "</Name>", "<Self><Name>" & newPageName & "</Name>")
        pageDefinition = pageDefinition.Replace(oldPageName & ".html</Layout>", newPageName & ".html</Layout>")

        pageDefinition = pageDefinition.Replace("<DisplayName>" & oldPageName & "</DisplayName>", "<DisplayName>" & newPageName & "</DisplayName>")

        pageDefinition = pageDefinition.Replace("<title>" & oldPageName & "</title>", "<title>" & newPageName & "</title>")
        pageDefinition = pageDefinition.Replace("<Title>" & oldPageName & "</Title>", "<Title>" & newPageName & "</Title>")
        pageDefinition = pageDefinition.Replace("<TITLE>" & oldPageName & "</TITLE>", "<TITLE>" & newPageName & "</TITLE>")

        pageDefinition = pageDefinition.Replace("&lt;Self&gt;" & vbNewLine _
                                                & "    &lt;Name&gt;" & oldPageName & "&lt;/Name&gt;", "&lt;Self&gt;" & vbNewLine _
                                                                                    & "    &lt;Name&gt;" & newPageName & "&lt;/Name&gt;")
        pageDefinition = pageDefinition.Replace("&lt;Self&gt;&lt;Name&gt;" & oldPageName & "&lt;/Name&gt;", "&lt;Self&gt;&lt;Name&gt;" & newPageName & "&lt;/Name&gt;")
        pageDefinition = pageDefinition.Replace(oldPageName & ".html&lt;/Layout&gt;", newPageName & ".html&lt;/Layout&gt;")

        pageDefinition = pageDefinition.Replace("&lt;DisplayName&gt;" & oldPageName & "&lt;/DisplayName&gt;", "&lt;DisplayName&gt;" & newPageName & "&lt;/DisplayName&gt;")

        pageDefinition = pageDefinition.Replace("&lt;title&gt;" & oldPageName & "&lt;/title&gt;", "&lt;title&gt;" & newPageName & "&lt;/title&gt;")
        pageDefinition = pageDefinition.Replace("&lt;Title&gt;" & oldPageName & "&lt;/Title&gt;", "&lt;Title&gt;" & newPageName & "&lt;/Title&gt;")
        pageDefinition = pageDefinition.Replace("&lt;TITLE&gt;" & oldPageName & "&lt;/TITLE&gt;", "&lt;TITLE&gt;" & newPageName & "&lt;/TITLE&gt;")

        ' Three passes are needed because the delimiter rules in ReplaceWithNewFileNames do not
        ' match the name when a letter comes before it. For example, "IOrders" and "BaseOrders"
        ' need their own passes with the prefix included.
        pageDefinition = ReplaceWithNewFileNames(pageDefinition, oldPage, newPage)
        pageDefinition = ReplaceWithNewFileNames(pageDefinition, oldI, newI)
        pageDefinition = ReplaceWithNewFileNames(pageDefinition, "Base" & oldPage, "Base" & newPage)

        Return pageDefinition
    End Function

    ''' <summary>
    ''' Replaces the old name only where it stands as a whole token, meaning a dot, quote or space
    ''' comes before it and one of a fixed set of characters comes after it. With "Orders" to
    ''' "Sales", "MyApp.Orders.Page" becomes "MyApp.Sales.Page", while "MyApp.OrdersList" is left
    ''' alone because "L" is not an accepted closing character.
    ''' </summary>
    Private Shared Function ReplaceWithNewFileNames(ByVal safeControlsFileContents As String, ByVal oldPageName As String, ByVal newPageName As String) As String
        safeControlsFileContents = safeControlsFileContents.Replace("." & oldPageName & " ", "." & newPageName & " ")
        safeControlsFileContents = safeControlsFileContents.Replace("." & oldPageName & ".", "." & newPageName & ".")
        safeControlsFileContents = safeControlsFileContents.Replace("." & oldPageName & ")", "." & newPageName & ")")
        safeControlsFileContents = safeControlsFileContents.Replace("." & oldPageName & ",", "." & newPageName & ",")
        safeControlsFileContents = safeControlsFileContents.Replace("." & oldPageName & """", "." & newPageName & """")
        safeControlsFileContents = safeControlsFileContents.Replace("." & oldPageName & vbNewLine, "." & newPageName & vbNewLine)

        ' After a quote, only a space, dot, quote or newline counts as the end of the name.
        safeControlsFileContents = safeControlsFileContents.Replace("""" & oldPageName & " ", """" & newPageName & " ")
        safeControlsFileContents = safeControlsFileContents.Replace("""" & oldPageName & ".", """" & newPageName & ".")
        safeControlsFileContents = safeControlsFileContents.Replace("""" & oldPageName & """", """" & newPageName & """")
        safeControlsFileContents = safeControlsFileContents.Replace("""" & oldPageName & vbNewLine, """" & newPageName & vbNewLine)

        ' After a space, the name may end with a space, dot, opening parenthesis, colon or
        ' newline. This covers declarations such as " Orders(" and type annotations such as "
        ' Orders:".
        safeControlsFileContents = safeControlsFileContents.Replace(" " & oldPageName & " ", " " & newPageName & " ")
        safeControlsFileContents = safeControlsFileContents.Replace(" " & oldPageName & ".", " " & newPageName & ".")
        safeControlsFileContents = safeControlsFileContents.Replace(" " & oldPageName & "(", " " & newPageName & "(")
        safeControlsFileContents = safeControlsFileContents.Replace(" " & oldPageName & ":", " " & newPageName & ":")
        safeControlsFileContents = safeControlsFileContents.Replace(" " & oldPageName & vbNewLine, " " & newPageName & vbNewLine)

        Return safeControlsFileContents
    End Function

    ''' <summary>
    ''' Renames the file to the first free backup name: "name.old", then "name1.old" up to
    ''' "name50.old". It returns the backup path, or Nothing after logging when every candidate is
    ''' taken or its move failed.
    ''' </summary>
    Friend Shared Function BackupFile(ByVal oldFileName As String) As String
        Dim i As Integer = 0
        Do
            Dim appendedOldFileName As String
            If i = 0 Then
                appendedOldFileName = oldFileName + ".old"
            Else
                appendedOldFileName = oldFileName + i.ToString() + ".old"
            End If
            ' A failed move is swallowed, and the loop tries the next numbered name instead of
            ' stopping.
            Try
                If Not File.Exists(appendedOldFileName) Then
                    File.Move(oldFileName, appendedOldFileName)
                    Return appendedOldFileName
                End If
            Catch ex As Exception

            End Try
            i += 1
        Loop While i <= MaxBackupAttempts

        DesignerUtilities.WriteEventLog("DeploymentTools.vb:RenameSafeClass: backup count for " + oldFileName + " exceeded; file not renamed", "", "DeploymentTools:RenameFileToOld()", Nothing, EventLogEntryType.Error)
        Return Nothing
    End Function

    'Return the full path to the Html file for the specified filename
    Friend Shared Function GetLayoutFilePath(ByVal fileName As String) As String
        If Not IsNothing(fileName) AndAlso (BaseClasses.Utils.StringUtils.InvariantUCase(fileName).EndsWith(BaseClasses.Utils.StringUtils.InvariantUCase(".controls.vb")) OrElse BaseClasses.Utils.StringUtils.InvariantUCase(fileName).EndsWith(BaseClasses.Utils.StringUtils.InvariantUCase(".controls.cs"))) Then
            Return DesignerContext.GetHtmlPathFromAspx(fileName)
        End If

        Dim layoutFileName As String = GetLayoutFileRoot(fileName)
        If Not IsNothing(layoutFileName) Then
            layoutFileName += ".html"
        End If
        Return layoutFileName
    End Function

    'Return the full path to the XML file for the specified filename
    Friend Shared Function GetLayoutXmlPath(ByVal fileName As String) As String
        Dim defFileName As String = GetLayoutFileRoot(fileName)
        If Not IsNothing(defFileName) Then
            defFileName += ".xml"
        End If
        Return defFileName
    End Function

    ''' <summary>
    ''' Returns an existing .aspx first, then an existing .ascx. If neither exists, the definition
    ''' decides: it is .aspx when the text contains "&lt;Type&gt;Page&lt;/Type", otherwise .ascx.
    ''' Returns Nothing when no page file and no definition exist, and the returned path need not
    ''' exist yet.
    ''' </summary>
    Friend Shared Function FindPageFile(ByVal fileName As String) As String
        Dim aspxFileName As String = GetLayoutFileRoot(fileName)
        If File.Exists(aspxFileName & ".aspx") Then
            Return aspxFileName & ".aspx"
        ElseIf File.Exists(aspxFileName & ".ascx") Then
            Return aspxFileName & ".ascx"
        Else
            Dim defFile As String = GetLayoutXmlPath(fileName)
            If (File.Exists(defFile)) Then
                Dim defFileString As String
                defFileString = DesignerUtilities.ToDisplayPath(defFile)
                If defFileString.IndexOf("<Type>Page</Type", StringComparison.InvariantCulture) >= 0 Then
                    Return aspxFileName & ".aspx"
                Else
                    Return aspxFileName & ".ascx"
                End If
            End If
        End If

        Return Nothing
    End Function

    'Return the layout file name minus .vb/.cs/.aspx/.ascx/.html/.xml
    Private Shared Function GetLayoutFileRoot(ByVal fileName As String) As String
        ' Every public path helper goes through here, so a null name surfaces as ArgumentException
        ' rather than NullReferenceException.
        If IsNothing(fileName) Then
            Throw New ArgumentException("Invalid path passed to GetLayoutFileRoot: " + fileName)
        End If
        Dim layoutFileName As String = fileName
        ' Each Replace removes every occurrence anywhere in the path, not just a trailing
        ' extension. So "C:\App\Orders.aspx.vb" becomes "C:\App\Orders", and a folder or name
        ' containing one of these extensions is shortened as well.
        layoutFileName = layoutFileName.Replace(".vb", "").Replace(".cs", "").Replace(".aspx", "").Replace(".ascx", "").Replace(".html", "").Replace(".xml", "")
        Return layoutFileName
    End Function

    ''' <summary>
    ''' Returns the file's MD5 digest as upper-case hex, two characters per byte, 32 characters in
    ''' all. The file is opened read-only and others may still read it.
    ''' </summary>
    Friend Shared Function ComputeFileHash(ByVal fileName As String) As String

        Dim sb As New Text.StringBuilder()

        Try
            Dim arrayHashValue As Byte() = Nothing
            Using fs As New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.Read, 8192)
                Dim md5Hasher As New MD5CryptoServiceProvider
                md5Hasher.ComputeHash(fs)
                arrayHashValue = md5Hasher.Hash
            End Using

            Dim b As Byte
            For Each b In arrayHashValue
                ' The X2 format pads each byte to two digits, so a byte value of 10 is written
                ' "0A".
                sb.Append(String.Format("{0:X2}", b))
            Next b
        Catch ex As Exception

        End Try
        ' Exceptions while opening or hashing are swallowed, so a missing or locked file gives an
        ' empty string instead of throwing.
        Return sb.ToString()

    End Function

End Class
End Namespace
