' Upgrades an existing generated project in place, as part of the ProjectUpgrader class. It
' carries option values over to new names and paths, deletes deprecated generated files (choosing
' .vb or .cs from the project's code language and logging each deletion), and moves .resx files
' from Bin into App_GlobalResources. For projects older than 6.1.0 it also rewrites page layouts:
' UpdatePageLayouts loads each component definition and passes each panel's layout to helpers that
' add cells to header, footer, totals and pagination rows. Those helpers share a ByRef dirtyFlag
' that decides whether the definition is written back. When DeferWrites is set, nothing is printed
' directly; paths whose save check fails are collected in PendingFiles instead.
Imports GalvaVik.DesignerUI
Imports GalvaVik.DesignerUI.Editing
Imports GalvaVik.Designer
Imports GalvaVik.Designer.Util
Imports GalvaVik.Designer.ComponentDefinitions
Imports System.Xml
Imports System.IO
Imports System.Management

Namespace Designer
Partial Friend Class ProjectUpgrader

#Region "Util"

    ''' <summary>
    ''' Walks two XML node lists and returns the names of options that had to be created or could
    ''' not be set, as an ArrayList typed as Object, so callers must cast it. aaX renames single
    ''' options and abg moves whole option paths.
    ''' </summary>
    Private Function MigrateOptionKeys(ByVal aaX As ArrayList, ByVal abg As ArrayList) As Object
        'for options
        Dim lNewOptionsList As New ArrayList
        Dim lOptionsToCopy As New ArrayList
        For Each node As XmlNode In aaX
            Dim attr As System.Xml.XmlAttributeCollection = node.Attributes
            ' Every node must carry all four attributes. A missing attribute makes ItemOf return
            ' Nothing, and reading .Value then throws, which stops the whole migration.
            Dim oldName As String = attr.ItemOf("oldname").Value
            Dim newName As String = attr.ItemOf("newname").Value
            Dim oldPath As String = attr.ItemOf("oldpath").Value
            Dim newPath As String = attr.ItemOf("newpath").Value

            Dim oldValue As Object = AppInfoSettings.Current.GetOptionValue(oldName, oldPath)
            If IsNothing(oldValue) Then
                'this could happen if we add new defaults in AppInfoSettings
                lOptionsToCopy.Add(oldName)
                Continue For
            End If

            ' The new key is read only after the old value is known to exist.
            Dim newValue As Object = AppInfoSettings.Current.GetOptionValue(newName, newPath)

            ' A new key with no value yet counts as newly created. It is still set from the old
            ' value below.
            If IsNothing(newValue) Then
                lNewOptionsList.Add(newName)
            End If
            ' When newValue is Nothing, Equals returns False for ordinary values, so the old value
            ' is copied across. If that set also fails, the same name is added a second time, so
            ' the returned list can hold duplicates.
            If Not oldValue.Equals(newValue) Then
                If Not AppInfoSettings.Current.SetOptionValue(newName, oldValue, newPath) Then
                    lNewOptionsList.Add(newName)
                End If
            End If
        Next


        ' Each node here moves every option under oldpath to newpath. The names of options created
        ' by that copy join the same result list.
        For Each node As XmlNode In abg
            Dim attr As System.Xml.XmlAttributeCollection = node.Attributes
            Dim oldPath As String = attr.ItemOf("oldpath").Value
            Dim newPath As String = attr.ItemOf("newpath").Value

            Dim newOptions As ArrayList = AppInfoSettings.Current.CopyOptionsToNewPath(oldPath, newPath)

            ' CopyOptionsToNewPath may return Nothing, so the list is only extended when it
            ' returns a result.
            If Not IsNothing(newOptions) Then
                lNewOptionsList.AddRange(newOptions)
            End If
        Next
        Return lNewOptionsList
    End Function


    ''' <summary>
    ''' Deletes the old sign-in control and its supporting classes so that newly generated versions
    ''' replace them. Each deletion is logged with a note telling the user to copy any
    ''' customisations by hand.
    ''' </summary>
    Private Sub ReplaceSignInControls()
        Dim extension As String = "vb"
        Dim deprecateMsg As String = " is replaced with new file. If any code customization is added then, copy it manually to the new file."

        ' Only a CSharp project switches to "cs". Any other language keeps the "vb" default.
        Dim projectLanguage As CodeLanguage = AppInfoSettings.Current.GetCodeLanguageFromString()
        If projectLanguage = CodeLanguage.CSharp Then
            extension = "cs"
        End If

        Dim filePath As String = Me.ProjectPath & "\Shared\SignIn_Control.ascx"
        If File.Exists(filePath) Then
            Me.DeleteFileIfExists(filePath, True)
            Me.LogDelete(filePath & deprecateMsg)
        End If
        ' The markup path is extended rather than rebuilt. For example,
        ' ...\Shared\SignIn_Control.ascx becomes ...\Shared\SignIn_Control.ascx.vb in a VB
        ' project.
        filePath = filePath & "." & extension
        If File.Exists(filePath) Then
            Me.DeleteFileIfExists(filePath, True)
            Me.LogDelete(filePath & deprecateMsg)
        End If

        ' The three App_Code files follow the same check, delete and log pattern. A file that is
        ' absent is skipped silently.
        filePath = Me.ProjectPath & "\App_Code\Shared\SignIn_Control.Controls." & extension
        If File.Exists(filePath) Then
            Me.DeleteFileIfExists(filePath, True)
            Me.LogDelete(filePath & deprecateMsg)
        End If

        filePath = Me.ProjectPath & "\App_Code\Shared\SignInState." & extension
        If File.Exists(filePath) Then
            Me.DeleteFileIfExists(filePath, True)
            Me.LogDelete(filePath & deprecateMsg)
        End If

        filePath = Me.ProjectPath & "\App_Code\Shared\Crypto." & extension
        If File.Exists(filePath) Then
            Me.DeleteFileIfExists(filePath, True)
            Me.LogDelete(filePath & deprecateMsg)
        End If
    End Sub

    ''' <summary>
    ''' Removes up to four SetLanguagePage files from the Language folder: the .ascx markup, its
    ''' code-behind, and the .html and .xml files.
    ''' </summary>
    Private Sub ReplaceSetLanguagePage()
        '-- Setting Language implementation has changed in 4.0.
        '-- Previous language file is safely handled and customisations are preserved.
        '-- This method removes the deprecated files from previous apps.
        Dim extension As String = "vb"
        Dim deprecateMsg As String = " is replaced with new file. If any code customization is added then, copy it manually to the new file."

        ' As in ReplaceSignInControls, only CSharp selects "cs".
        Dim projectLanguage As CodeLanguage = AppInfoSettings.Current.GetCodeLanguageFromString()
        If projectLanguage = CodeLanguage.CSharp Then
            extension = "cs"
        End If

        Dim fileName As String = "SetLanguagePage"
        Dim filePath As String = Me.ProjectPath & "\Language\" & fileName & ".ascx"
        If File.Exists(filePath) Then
            Me.DeleteFileIfExists(filePath, True)
            Me.LogDelete(filePath & deprecateMsg)
        End If

        ' Builds the code-behind name, for example SetLanguagePage.ascx.cs in a C# project.
        filePath = Me.ProjectPath & "\Language\" & fileName & ".ascx." & extension
        If File.Exists(filePath) Then
            Me.DeleteFileIfExists(filePath, True)
            Me.LogDelete(filePath & deprecateMsg)
        End If

        filePath = Me.ProjectPath & "\Language\" & fileName & ".html"
        If File.Exists(filePath) Then
            Me.DeleteFileIfExists(filePath, True)
            Me.LogDelete(filePath & deprecateMsg)
        End If

        filePath = Me.ProjectPath & "\Language\" & fileName & ".xml"
        If File.Exists(filePath) Then
            Me.DeleteFileIfExists(filePath, True)
            Me.LogDelete(filePath & deprecateMsg)
        End If

    End Sub

    ''' <summary>
    ''' Moves each .resx file found directly in Bin into App_GlobalResources. Directory.GetFiles
    ''' throws if the Bin folder does not exist.
    ''' </summary>
    Private Sub ReplaceResxResources()
        Dim resxFiles As String() = System.IO.Directory.GetFiles(Me.ProjectPath & "\Bin\", "*.resx")
        Dim newPath As String
        For Each resxFile As String In resxFiles
            If File.Exists(resxFile) Then
                ' Keeps only the file name after the last backslash. For example,
                ' C:\Proj\Bin\Strings.resx becomes ProjectPath\App_GlobalResources\Strings.resx.
                newPath = Me.ProjectPath & "\App_GlobalResources\" & resxFile.Remove(0, resxFile.LastIndexOf("\") + 1)
                ' A resource that already exists in App_GlobalResources is left as it is and the
                ' Bin copy is not merged into it.
                If Not File.Exists(newPath) Then
                    Me.CopyFileForce(resxFile, newPath, True)
                End If
                ' The Bin copy is deleted whether or not it was copied, so the Bin folder ends
                ' with no .resx files.
                Me.DeleteFileIfExists(resxFile, True)
                Me.LogDelete(resxFile)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Deletes the Ajax toolkit assembly from Bin and logs the deletion when the file is present.
    ''' </summary>
    Private Sub ReplaceAjaxToolkitDll()
        Dim sFullPath As String = Me.ProjectPath & "\Bin\AjaxControlToolkit.dll"
        If File.Exists(sFullPath) Then
            Me.DeleteFileIfExists(sFullPath, True)
            Me.LogDelete(sFullPath)
        End If
    End Sub

    ''' <summary>
    ''' Deletes the MySQL data assembly from Bin and logs the deletion when the file is present.
    ''' </summary>
    Private Sub ReplaceMySqlDll()
        Dim sFullPath As String = Me.ProjectPath & "\Bin\MySql.Data.dll"
        If File.Exists(sFullPath) Then
            Me.DeleteFileIfExists(sFullPath, True)
            Me.LogDelete(sFullPath)
        End If
    End Sub

    ''' <summary>
    ''' Deletes the five BaseApplication* base classes from App_Code\Shared so that they can be
    ''' generated again.
    ''' </summary>
    Private Sub ReplaceBaseApplicationFiles()
        Dim extension As String = "cs"
        Dim projectLanguage As CodeLanguage = AppInfoSettings.Current.GetCodeLanguageFromString()
        ' The default here is the reverse of ReplaceSignInControls: only VB selects "vb", and any
        ' other language gives "cs".
        If projectLanguage = CodeLanguage.VB Then
            extension = "vb"
        End If
        ' Each entry ends with a dot so that appending the extension gives a full file name, such
        ' as BaseApplicationPage.cs.
        Dim aryFiles() As String = {"BaseApplicationMenuControl.", _
                                    "BaseApplicationPage.", _
                                    "BaseApplicationRecordControl.", _
                                    "BaseApplicationTableControl.", _
                                    "BaseApplicationUserControl."}

        For Each strFile As String In aryFiles
            strFile = Me.ProjectPath & "\App_Code\Shared\" & strFile & extension
            If File.Exists(strFile) Then
                Me.DeleteFileIfExists(strFile, True)
                Me.LogDelete(strFile)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Deletes the data-import pages and their parser classes: four files under Shared and three
    ''' under App_Code\Shared.
    ''' </summary>
    Private Sub ReplaceImportFiles()

        Dim strSharedPath As String = Me.ProjectPath & "\Shared\"
        Dim strAppCodeSharedPath As String = Me.ProjectPath & "\App_Code\Shared\"

        Dim strExtension As String = "cs"
        Dim projectLanguage As CodeLanguage = AppInfoSettings.Current.GetCodeLanguageFromString()
        If projectLanguage = CodeLanguage.VB Then
            strExtension = "vb"
        End If

        Dim aryFilesSHared() As String
        ' The array mixes page markup, code-behind and App_Code classes, so only the first and
        ' last three entries carry the language extension.
        aryFilesSHared = New String() { strSharedPath & "SelectFileToImport.aspx." & strExtension, _
                                        strSharedPath & "ImportData.aspx." & strExtension, _
                                        strSharedPath & "SelectFileToImport.aspx", _
                                        strSharedPath & "ImportData.aspx", _
                                        strAppCodeSharedPath & "CsvParser." & strExtension, _
                                        strAppCodeSharedPath & "Parser." & strExtension, _
                                        strAppCodeSharedPath & "ImportDataItems." & strExtension}

        For Each strFile As String In aryFilesSHared
            If File.Exists(strFile) Then
                Me.DeleteFileIfExists(strFile, True)
                Me.LogDelete(strFile)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Deletes every file in Shared whose name starts with "PaginationShort.", whatever its
    ''' extension. The wildcard catches markup and code-behind in one pass.
    ''' </summary>
    Private Sub ReplacePaginationShortFiles()

        Dim sharedPath As String = Me.ProjectPath & "\Shared\"
        Dim appcodeSharedPath As String = Me.ProjectPath & "\App_Code\Shared\"

        Dim fileNames As String() = Directory.GetFiles(sharedPath, "PaginationShort.*")
        For Each fileName As String In fileNames
            If File.Exists(fileName) Then
                Me.DeleteFileIfExists(fileName, True)
                Me.LogDelete(fileName)
            End If
        Next


    End Sub


    ''' <summary>
    ''' Loads each component definition XML file in the project. Files with a record data source are
    ''' written back, or their save is checked when DeferWrites is set.
    ''' </summary>
    Private Sub ProcessComponentDefinitions()

        Dim pageDef As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition

        Dim fileList As New ArrayList
        ' CollectXmlFiles fills the list that is passed in, so the list must be created before the
        ' call.
        Me.CollectXmlFiles(fileList)

        For Each file As String In fileList
            If System.IO.File.Exists(file) = True Then

                Dim dirtyFlag As Boolean = False
                Try
                    pageDef = New GalvaVik.Designer.ComponentDefinitions.ComponentDefinition(file)
                    ' HasRecordDataSource is the only test here. Nothing in this method changes
                    ' pageDef before it is printed.
                    If Me.HasRecordDataSource(pageDef) Then
                        dirtyFlag = True
                    End If
                    If dirtyFlag Then
                        ' With deferred writes nothing is saved here. The path goes to
                        ' PendingFiles only when CheckIfSaveSuccess returns False.
                        If DeferWrites Then
                            If Not MigrationHelpers.CheckIfSaveSuccess(file, False, False, "saved") Then
                                PendingFiles.Add(file)
                            End If
                        Else
                            ' Without deferred writes, the loaded definition is printed straight
                            ' back over its source file.
                            pageDef.PrintToFile(file)
                        End If
                    End If

                Catch ex As Exception
                    'Do nothing
                    'ignore this file 
                End Try
            End If
        Next

    End Sub


    ''' <summary>
    ''' Runs the 6.1 layout and theme upgrade only for projects older than 6.1.0.
    ''' </summary>
    Private Sub UpgradeLegacyFiles()

        '-- Setting Language implementation has changed in 6.1 GA
        '-- Previous app does not have the fix applied, so apply the fix
        Dim thisVersionNumber As New Version(6, 1, 0)
        ' Version compares component by component. For example, 6.0.9 is less than 6.1.0 and is
        ' upgraded, while 6.1.0 and 6.1.2 are not.
        If Me.ProjectVersion < thisVersionNumber Then

            ' Existence is checked under the path returned by
            ' DesignerContext.GetProjectFileName(). The deletion targets the same relative file
            ' under ProjectPath.
            Dim v61betaMasterPath As String = GalvaVik.Designer.DesignerContext.GetProjectFileName() & "\ApplicationWebForm.js"
            If File.Exists(v61betaMasterPath) Then
                Me.DeleteFileIfExists(Me.ProjectPath & "\ApplicationWebForm.js", True)
            End If

            Dim languageMasterPath As String = GalvaVik.Designer.DesignerContext.GetProjectFileName() & "\Language\SetLanguagePage.xml"
            If File.Exists(languageMasterPath) Then
                Me.DeleteFileIfExists(Me.ProjectPath & "\Language\SetLanguagePage.xml", True)
            End If

            ' Here only VB selects "vb". Any other language gives "cs".
            Dim extension As String = "cs"
            Dim projectLanguage As CodeLanguage = AppInfoSettings.Current.GetCodeLanguageFromString()
            If projectLanguage = CodeLanguage.VB Then
                extension = "vb"
            End If

            Dim ucMasterName As String = DesignerContext.GetProjectFileName() & "\App_Code\Shared\BaseApplicationUserControl." & extension
            If File.Exists(ucMasterName) Then
                Me.DeleteFileIfExists(Me.ProjectPath & "\App_Code\Shared\BaseApplicationUserControl." & extension, True)
            End If

            Dim pageMasterName As String = DesignerContext.GetProjectFileName() & "\App_Code\Shared\BaseApplicationPage." & extension
            If File.Exists(pageMasterName) Then
                Me.DeleteFileIfExists(Me.ProjectPath & "\App_Code\Shared\BaseApplicationPage." & extension, True)
            End If

            ' Page layouts are rewritten before the theme files are copied.
            Me.UpdatePageLayouts()

            Dim themeName As String = CStr(AppInfoSettings.Current.GetOptionValue("Theme", Nothing))
            ' CopyThemeFiles receives DeferWrites. Any paths it returns are added to PendingFiles
            ' along with the definitions deferred by UpdatePageLayouts.
            Dim fullPathList As List(Of String) = WizardHelpers.CopyThemeFiles(Me.ProjectPath, themeName, True, True, True, True, Nothing, False, DeferWrites)
            If Not fullPathList Is Nothing AndAlso fullPathList.Count > 0 Then
                PendingFiles.AddRange(fullPathList)
            End If

            ' Removes a leftover temporary page if it exists.
            Dim sTempFile As String = Me.ProjectPath & "\Temp\_temp_1.aspx"
            If File.Exists(sTempFile) Then
                MigrationHelpers.TryDeleteFile(sTempFile, True, False)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Loads each component definition, updates the layout of every panel, and writes back only the
    ''' definitions that the helpers marked dirty.
    ''' </summary>
    Private Sub UpdatePageLayouts()

        ' The 100 is only the list's starting capacity. CollectXmlFiles can add any number of
        ' files.
        Dim myArrayList As New ArrayList(100)
        Me.CollectXmlFiles(myArrayList)

        For Each file As String In myArrayList
            If System.IO.File.Exists(file) = True Then

                Dim dirtyFlag As Boolean = False
                Try
                    Dim pageDef As New GalvaVik.Designer.ComponentDefinitions.ComponentDefinition(file)
                    Dim myPageDef As PageDefinition

                    ' ParsePageDefinition may return Nothing, or a definition without panels. In
                    ' either case no helper runs and dirtyFlag stays False.
                    myPageDef = MigrationHelpers.ParsePageDefinition(pageDef)
                    If Not myPageDef Is Nothing AndAlso Not myPageDef.Panels Is Nothing Then
                        For Each pc As PanelControl In myPageDef.Panels
                            If Not pc Is Nothing AndAlso Not pc.LayoutDef Is Nothing Then
                                Dim pageLayoutDef As LayoutDefinition = pc.LayoutDef
                                ' Header, footer and totals cells are added only for panels that
                                ' show multiple records. Pagination bars and header row classes
                                ' are handled for every panel type.
                                If DesignTemplateHelper.IsMultipleRecordsPanel(pc.PanelType) Then
                                    Me.ApplyLayoutSections(pc, pageLayoutDef, dirtyFlag)
                                End If
                                If pc.HasButtonPaginationBar Then
                                    Me.AddPaginationBar(pc, pageLayoutDef, dirtyFlag)
                                End If
                                ' AddHeaderRowClass never sets dirtyFlag, so a page whose only
                                ' change is this class is not saved.
                                Me.AddHeaderRowClass(pc, pageLayoutDef, dirtyFlag)
                            End If
                        Next

                    End If
                    If dirtyFlag Then
                        ' The edited PageDefinition is serialized back into pageDef before either
                        ' save path, so a deferred save checks the updated content.
                        pageDef.SetPageDefinition(PageDefinition.SerializeToXml(myPageDef), True)
                        If DeferWrites Then
                            If Not MigrationHelpers.CheckIfSaveSuccess(file, False, False, "saved") Then
                                PendingFiles.Add(file)
                            End If
                        Else
                            pageDef.PrintToFile(file)
                        End If
                    End If
                Catch ex As Exception
                    'Do nothing
                    'ignore this file 
                End Try
            End If
        Next

    End Sub

    ''' <summary>
    ''' Updates three sections of a multi-record layout in turn: header cells in ThSection, row
    ''' button cells in TfSection and totals cells in ToggleSection. A section that is absent or has
    ''' no rows is skipped.
    ''' </summary>
    Private Sub ApplyLayoutSections(ByVal myPanel As PanelControl, ByRef pageLayoutDef As LayoutDefinition, ByRef dirtyFlag As Boolean)
        If myPanel Is Nothing OrElse pageLayoutDef Is Nothing Then
            Return
        End If

        Try
            Dim thead As DataLayout = pageLayoutDef.GetLayoutSection(SectionNameType.ThSection)
            If Not thead Is Nothing AndAlso Not thead.Row Is Nothing Then
                Me.AddHeaderCells(myPanel, thead, dirtyFlag)
            End If
            Dim tfoot As DataLayout = pageLayoutDef.GetLayoutSection(SectionNameType.TfSection)
            If Not tfoot Is Nothing AndAlso Not tfoot.Row Is Nothing Then
                Me.AddRowButtonCells(myPanel, tfoot, dirtyFlag)
            End If
            Dim togglerow As DataLayout = pageLayoutDef.GetLayoutSection(SectionNameType.ToggleSection)
            If Not togglerow Is Nothing AndAlso Not togglerow.Row Is Nothing Then
                Me.AddTotalsCells(myPanel, togglerow, dirtyFlag)
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Adds leading cells to the first header row only: a spacer across the panel's column span
    ''' and, when rows have selection checkboxes, a select-all cell. Each new cell spans every
    ''' header row.
    ''' </summary>
    Private Sub AddHeaderCells(ByVal myPanel As PanelControl, ByRef thead As DataLayout, ByRef dirtyFlag As Boolean)
        Dim nChildCount As Integer = thead.GetNumOfBlockInRow
        Dim i As Integer = 0
        Dim cc As ColumnControl
        ' i is always 0 inside this block, so only Row(0) is changed.
        If thead.Row.Length > 0 Then
            Dim rc As RowControl = thead.Row(i)
            Dim arrLc As New ArrayList

            'Active column span
            Dim nActiveColumnSpan As Integer = myPanel.ColumnSpan
            ' A ColumnSpan of 0 with page or grand totals becomes a one-column blank cell. The
            ' GoTo then skips the image spacer so that two spacers are never added.
            If nActiveColumnSpan = 0 Then
                If myPanel.HasPageTotals OrElse myPanel.HasGrandTotals Then
                    nActiveColumnSpan = 1
                    cc = LayoutDefinition.CreateCell("&nbsp;")
                    cc.AddAttribute("class", "thcnb")
                    cc.AddAttribute("colspan", nActiveColumnSpan)
                    cc.AddAttribute("rowspan", nChildCount)
                    arrLc.Add(cc)
                    GoTo SkipCol
                End If
            End If
            ' With ColumnSpan 2 and 3 header rows, this gives one cell with colspan 2 and rowspan
            ' 3.
            If nActiveColumnSpan > 0 Then
                cc = LayoutDefinition.CreateCell("<img src=""../Images/space.gif"" height=""1"" width=""1"" alt=""""/>")
                cc.AddAttribute("class", "thcnb")
                cc.AddAttribute("colspan", nActiveColumnSpan)
                cc.AddAttribute("rowspan", nChildCount)
                arrLc.Add(cc)
            End If
SkipCol:

            ' Without a checkbox column the spacer becomes the last leading cell, so its class
            ' changes from "thcnb" to "thc". If ColumnSpan is 0 and there are no totals, cc stays
            ' Nothing and this is skipped.
            If Not cc Is Nothing AndAlso Not myPanel.HasRowSelectionCheckbox Then
                cc.UpdateAttribute("class", "thc")
            End If

            ' Since i is 0 here, the select-all cell is always the one created. Its GEN:SELECTION
            ' tag is named after the panel's ToggleAllName.
            If myPanel.HasRowSelectionCheckbox Then
                If i = 0 Then
                    cc = LayoutDefinition.CreateCell("<GEN:SELECTION NAME=""" & myPanel.ToggleAllName & """></GEN:SELECTION>")
                    cc.AddAttribute("style", "padding:0px;vertical-align:middle;")
                Else
                    cc = LayoutDefinition.CreateCell("&nbsp;")
                End If
                cc.AddAttribute("class", "thcwb")
                cc.AddAttribute("rowspan", nChildCount)
                arrLc.Add(cc)
            End If

            ' New cells go in front of the existing cells. For example, a spacer, a checkbox cell
            ' and 4 existing cells give a row of 6. When nothing was added, the row is left
            ' unchanged and dirtyFlag keeps its value.
            If arrLc.Count > 0 Then
                Dim c As ColumnControl
                For Each c In rc.Cell
                    arrLc.Add(c)
                Next
                rc.Cell = CType(arrLc.ToArray(GetType(ColumnControl)), ColumnControl())
                dirtyFlag = True
            End If

            i += 1
        End If
    End Sub

    ''' <summary>
    ''' Adds leading cells to every footer row: one cell per shown row-action button, or one blank
    ''' cell for panels with totals, followed by a checkbox cell when rows can be selected.
    ''' </summary>
    Private Sub AddRowButtonCells(ByVal myPanel As PanelControl, ByRef tfoot As DataLayout, ByRef dirtyFlag As Boolean)
        Dim nChildCount As Integer = tfoot.GetNumOfBlockInRow
        For i As Integer = 0 To tfoot.Row.Length - 1
            Dim rc As RowControl = tfoot.Row(i)
            Dim arrLc As New ArrayList
            Dim cc As ColumnControl

            ' Only buttons that are shown and whose action type is a row action get a cell.
            If myPanel.HasRowButtons AndAlso Not myPanel.Buttons Is Nothing Then
                For Each bc As ButtonControl In myPanel.Buttons
                    If bc.IsShown AndAlso PageDesignerHelpers.IsRowButtonAction(bc.ButtonActionType.ToString()) Then
                        ' Row 0 holds an image button per qualifying button. Row 1 holds a blank
                        ' cell per button that spans the remaining rows. From row 2 on, the loop
                        ' exits at the first qualifying button, so those rows get no button cells.
                        If i = 0 Then
                            cc = LayoutDefinition.CreateCell("<GEN:IMAGEBUTTON NAME=""" & bc.Name & """></GEN:IMAGEBUTTON>")
                        ElseIf i = 1 Then
                            cc = LayoutDefinition.CreateCell("&nbsp;")
                            ' With 4 footer rows, the row 1 blank cell gets rowspan 3 and covers
                            ' rows 1 to 3. With 2 rows no rowspan is needed.
                            If nChildCount > 2 Then
                                cc.AddAttribute("rowspan", nChildCount - 1)
                            End If
                        Else
                            Exit For
                        End If
                        cc.AddAttribute("class", "ticnb")
                        cc.AddAttribute("scope", "row")
                        arrLc.Add(cc)
                    End If
                Next
                ' The last button cell created ends the leading block when there is no checkbox
                ' column, so it takes the "tichb" class.
                If Not cc Is Nothing AndAlso Not myPanel.HasRowSelectionCheckbox Then
                    cc.UpdateAttribute("class", "tichb")
                End If
            ElseIf myPanel.HasPageTotals OrElse myPanel.HasGrandTotals Then
                If i = 0 Then
                    cc = LayoutDefinition.CreateCell("&nbsp;")
                    cc.AddAttribute("class", "ticnb")
                    If Not cc Is Nothing AndAlso Not myPanel.HasRowSelectionCheckbox Then
                        cc.UpdateAttribute("class", "tichb")
                    End If
                    cc.AddAttribute("scope", "row")
                    cc.AddAttribute("rowspan", nChildCount.ToString())
                    arrLc.Add(cc)
                End If
            End If

            ' The checkbox column follows the same row 0 and row 1 pattern as the buttons: a
            ' single-select cell, then a blank cell that spans the remaining rows.
            If myPanel.HasRowSelectionCheckbox Then
                If i = 0 Then
                    cc = LayoutDefinition.CreateCell("<GEN:SELECTION NAME=""" & myPanel.SelectRowCheckBoxName & """  TYPE=""Single"" ></GEN:SELECTION>")
                    cc.AddAttribute("class", "ticwb")
                    arrLc.Add(cc)
                ElseIf i = 1 Then
                    cc = LayoutDefinition.CreateCell("&nbsp;")
                    If nChildCount > 2 Then
                        cc.AddAttribute("rowspan", nChildCount - 1)
                    End If
                    cc.AddAttribute("class", "ticwb")
                    arrLc.Add(cc)
                End If
            End If

            ' New cells are placed before the row's existing cells, and dirtyFlag is set only when
            ' at least one was added.
            If arrLc.Count > 0 Then
                Dim c As ColumnControl
                For Each c In rc.Cell
                    arrLc.Add(c)
                Next
                rc.Cell = CType(arrLc.ToArray(GetType(ColumnControl)), ColumnControl())
                dirtyFlag = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds leading cells to each row of the toggle (totals) section: caption cells across the
    ''' column span, and a blank cell under the checkbox column.
    ''' </summary>
    Private Sub AddTotalsCells(ByVal myPanel As PanelControl, ByRef togglerow As DataLayout, ByRef dirtyFlag As Boolean)
        Dim cc As ColumnControl
        For i As Integer = 0 To togglerow.Row.Length - 1
            Dim rc As RowControl = togglerow.Row(i)
            Dim nChildCount As Integer = togglerow.GetNumOfBlockInRow()
            Dim arrLc As New ArrayList
            Dim nActiveColumnSpan As Integer = myPanel.ColumnSpan

            ' ColumnSpan 0 is widened to 1 only when the panel has totals. Otherwise no caption
            ' cells are added.
            If nActiveColumnSpan = 0 Then
                If myPanel.HasPageTotals OrElse myPanel.HasGrandTotals Then
                    nActiveColumnSpan = 1
                End If
            End If

            If nActiveColumnSpan > 0 Then
                ' Row 0 shows the page total caption, or the grand total caption if the page has
                ' none. Row 1 shows the grand total caption only when both kinds of total are
                ' present.
                If i = 0 Then
                    If myPanel.HasPageTotals Then
                        cc = LayoutDefinition.CreateCell("<GEN:Text Name=""" & myPanel.PageTotalText & """ />")
                    ElseIf myPanel.HasGrandTotals Then
                        cc = LayoutDefinition.CreateCell("<GEN:Text Name=""" & myPanel.GrandTotalText & """ />")
                    Else
                        cc = LayoutDefinition.CreateCell("&nbsp;")
                    End If
                ElseIf i = 1 Then
                    If myPanel.HasPageTotals AndAlso myPanel.HasGrandTotals Then
                        cc = LayoutDefinition.CreateCell("<GEN:Text Name=""" & myPanel.GrandTotalText & """ />")
                    Else
                        cc = LayoutDefinition.CreateCell("&nbsp;")
                    End If
                ElseIf i = 2 Then
                    cc = LayoutDefinition.CreateCell("&nbsp;")
                    ' With 5 toggle rows, row 2 gets rowspan 3 and covers rows 2 to 4. With 3 rows
                    ' it needs no rowspan.
                    If nChildCount > 3 Then
                        cc.AddAttribute("rowspan", (nChildCount - 2).ToString())
                    End If
                Else
                    ' Rows after 2 are already covered by the row 2 span, so they get no caption
                    ' cell. Continue For also skips the checkbox step below, which only applies to
                    ' row 0.
                    Continue For
                End If

                cc.AddAttribute("class", "totals_cell")
                cc.AddAttribute("scope", "row")
                cc.AddAttribute("colspan", nActiveColumnSpan)
                arrLc.Add(cc)
            End If

            ' The checkbox column gets one blank cell in row 0 that spans every toggle row.
            If myPanel.HasRowSelectionCheckbox And i = 0 Then
                cc = LayoutDefinition.CreateCell("&nbsp;")
                cc.AddAttribute("class", "thcwb")
                cc.AddAttribute("rowspan", nChildCount.ToString())
                arrLc.Add(cc)
            End If

            ' Leading cells are placed before the existing ones. For example, a caption cell, a
            ' checkbox cell and 3 existing cells give a row of 5.
            If arrLc.Count > 0 Then
                Dim c As ColumnControl
                For Each c In rc.Cell
                    arrLc.Add(c)
                Next
                rc.Cell = CType(arrLc.ToArray(GetType(ColumnControl)), ColumnControl())
                dirtyFlag = True
            End If
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds the first row of the pagination section (TaSection) into a bar. Any existing cells
    ''' are placed between button bar edge and divider images, followed by the pagination control
    ''' and outer edge images.
    ''' </summary>
    Private Sub AddPaginationBar(ByVal myPanel As PanelControl, ByRef temp As LayoutDefinition, ByRef dirtyFlag As Boolean)
        If myPanel Is Nothing OrElse temp Is Nothing Then
            Return
        End If
        Dim PagingSection As DataLayout = temp.GetLayoutSection(SectionNameType.TaSection)
        If Not PagingSection Is Nothing AndAlso Not PagingSection.Row Is Nothing Then
            Dim nChildCount As Integer = PagingSection.GetNumOfBlockInRow
            Dim i As Integer = 0
            ' Unlike the other helpers, this one replaces the row's cells instead of putting new
            ' cells in front of them.
            If PagingSection.Row.Length > 0 Then
                Dim rc As RowControl = PagingSection.Row(i)
                Dim cc As ColumnControl
                Dim arrLc As New ArrayList
                cc = LayoutDefinition.CreateCell("<img src=""../Images/paginationRowEdgeL.gif"" alt=""""/>")
                cc.AddAttribute("rowspan", nChildCount.ToString)
                arrLc.Add(cc)

                ' The existing cells are kept only inside this block. The block always runs when
                ' the row has cells, so no existing cell is lost.
                If myPanel.HasPanelButtons OrElse rc.Cell.Length > 0 Then
                    cc = LayoutDefinition.CreateCell("<img src=""../Images/ButtonBarEdgeL.gif"" alt="""" />")
                    cc.AddAttribute("class", "prbbc")
                    cc.AddAttribute("rowspan", nChildCount.ToString())
                    arrLc.Add(cc)

                    cc = LayoutDefinition.CreateCell("<img src=""../Images/ButtonBarDividerL.gif"" alt="""" />")
                    cc.AddAttribute("class", "prbbc")
                    cc.AddAttribute("rowspan", nChildCount.ToString())
                    arrLc.Add(cc)

                    Dim c As ColumnControl
                    For Each c In rc.Cell
                        arrLc.Add(c)
                    Next

                    cc = LayoutDefinition.CreateCell("<img src=""../Images/ButtonBarDividerR.gif"" alt="""" />")
                    cc.AddAttribute("class", "prbbc")
                    cc.AddAttribute("rowspan", nChildCount.ToString())
                    arrLc.Add(cc)

                    cc = LayoutDefinition.CreateCell("<img src=""../Images/ButtonBarEdgeR.gif"" alt="""" />")
                    cc.AddAttribute("class", "prbbc")
                    cc.AddAttribute("rowspan", nChildCount.ToString())
                    arrLc.Add(cc)
                End If

                If myPanel.HasPagination Then
                    ' The GEN:PAGINATION tag takes the panel's pagination layout file and
                    ' pagination control name.
                    cc = LayoutDefinition.CreateCell("<GEN:PAGINATION FILE=""" & myPanel.PaginationLayout & """ NAME=""" & myPanel.Pagination & """></GEN:PAGINATION>")
                    cc.AddAttribute("class", "pra")
                    cc.AddAttribute("rowspan", nChildCount.ToString)
                    arrLc.Add(cc)
                End If

                cc = LayoutDefinition.CreateCell("<img src=""../Images/paginationRowEdgeR.gif"" alt=""""/>")
                cc.AddAttribute("rowspan", nChildCount.ToString)
                arrLc.Add(cc)

                ' The two edge cells are always added, so dirtyFlag is always set once the section
                ' has a row. For example, 2 existing cells with pagination give a row of 9 cells:
                ' edge, bar edge, divider, the 2 cells, divider, bar edge, pagination and edge.
                If arrLc.Count > 0 Then
                    rc.Cell = CType(arrLc.ToArray(GetType(ColumnControl)), ColumnControl())
                    dirtyFlag = True
                End If

                i += 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds the "tch" class to every header row. It does not set dirtyFlag.
    ''' </summary>
    Private Sub AddHeaderRowClass(ByVal myPanel As PanelControl, ByRef temp As LayoutDefinition, ByRef dirtyFlag As Boolean)
        If myPanel Is Nothing OrElse temp Is Nothing Then
            Return
        End If
        Dim Thead As DataLayout = temp.GetLayoutSection(SectionNameType.ThSection)
        If Not Thead Is Nothing AndAlso Not Thead.Row Is Nothing Then
            For i As Integer = 0 To Thead.Row.Length - 1
                Dim rc As RowControl = Thead.Row(i)
                rc.AddAttribute("class", "tch")
            Next
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Records the current compiler and framework choices in the project options and applies them
    ''' to the web configuration. It then stamps the time used to decide which generated files to
    ''' regenerate.
    ''' </summary>
    Friend Sub RecordGenerationSettings()
        ' Binary dependencies are removed before any setting is recorded.
        Me.RemoveBinaryDependencies()

        Dim whichCompiler As String = DesignerSettings.GetCompilerString(DesignerSettings.WhichCompilerValue.CurrentUserValue)
        Dim frameworkVersion As String = DesignerSettings.GetFrameworkString(DesignerSettings.WhichFrameworkVersion.CurrentDesignerWindowsVersion)
        ' Both options are set before WebConfigEditor and UpdateCompileSettings run.
        AppInfoSettings.Current.SetOptionValue("CompilerValue", whichCompiler, Nothing)
        AppInfoSettings.Current.SetOptionValue("FrameworkVersion", frameworkVersion, Nothing)

        ' Compiler settings are applied first, then compile settings are updated, and framework
        ' settings are applied last.
        WebConfigEditor.ApplyCompilerSettings()

        Me.UpdateCompileSettings()

        WebConfigEditor.ApplyFrameworkSettings()

        ' DateTime.ToString() formats the time using the current culture, so the stored text
        ' follows the user's regional settings.
        AppInfoSettings.Current.SetOptionValue("RegenerateFilesOlderThan", DateTime.Now.ToString(), Nothing)
    End Sub

End Class
End Namespace
