' Upgrades a generated web project's files between package versions by deleting obsolete
' code-behind, sign-in, script and base page files, rewriting component definition XML files, and
' patching generated HTML layouts. The version step methods UpgradeTableControlBase,
' UpgradeStep403, UpgradeStep404 and UpgradeTo410 each compare ProjectVersion with a key version
' and run their helpers only for older projects. They share ProjectPath, ProjectVersion,
' DeferWrites and PendingFiles: when DeferWrites is set, edited files are queued in PendingFiles
' instead of being written directly. The HTML pass runs as a chain: UpgradeHtmlPages selects pages
' that have a sibling XML file, AddToggleRegionIcon walks each GEN:Table block with FindTableBlock
' and FindNextTableTag, and AddFilterAndPaginationRegions inserts the region ids.
#Region "Imports statements"

Imports System.IO
Imports System.Management
Imports BaseClasses.Utils
Imports GalvaVik.Designer.ComponentDefinitions

#End Region

Namespace Designer

#Region "Upgrade class"

Partial Friend Class ProjectUpgrader

#Region "Member Variables"

#End Region

#Region "Internal Methods"

#Region "Methods to upgrade from a specific package version"

#Region "Custom code in 4.0.0"

  ''' <summary>
  ''' Remove the old code files of a page or control that has a definition file
  ''' and replace its current code-behind files.
  ''' </summary>
  Private Sub UpgradePageFiles(ByVal fileInfo As IO.FileInfo)
    ' Runs with no version check. It acts only when a definition XML with the same base name sits
    ' next to the given file; otherwise it returns without touching anything.
    Const BaseApplicationPageName As String = "BaseApplicationPage"
    Const BaseApplicationUserControlName As String = "BaseApplicationUserControl"
    Dim language As CodeLanguage
    ' The extension defaults to "vb", and only the CSharp language switches it to "cs", so every
    ' other language value keeps VB file names.
    Dim fileExt As String = "vb"
    language = AppInfoSettings.Current.GetCodeLanguageFromString()
    If language = CodeLanguage.CSharp Then
      fileExt = "cs"
    End If

    ' Example: fileInfo "C:\App\Orders.aspx" gives filename "Orders" and cdfFilePath
    ' "C:\App\Orders.xml". Paths are joined with a literal backslash rather than Path.Combine.
    Dim filename As String = Path.GetFileNameWithoutExtension(fileInfo.Name)

    Dim cdfFilePath As String = fileInfo.DirectoryName & "\" & filename & ".xml"

    If File.Exists(cdfFilePath) Then
      ' Three candidate old files are built: the generated code-behind name plus the language
      ' extension, and the safe name with ".aspx" and with ".ascx".
      Dim codeBehindFileName As String = NameFormatter.GetGenCodeBehindClassName(filename) & "." & fileExt
      Dim aspxFileName As String = NameFormatter.GetSafeCodeBehindClassName(filename) & ".aspx"
      Dim ascxFileName As String = NameFormatter.GetSafeCodeBehindClassName(filename) & ".ascx"

      Dim oldCodeBehindFile As String = fileInfo.DirectoryName & "\" & codeBehindFileName
      Dim oldAspxFile As String = fileInfo.DirectoryName & "\" & aspxFileName
      Dim oldAscxFile As String = fileInfo.DirectoryName & "\" & ascxFileName

      ' Old files use the GetGenCodeBehindClassName and GetSafeCodeBehindClassName names. The
      ' code-behind handled below uses the GetSafeCodeBehindClassName name
      ' with ".aspx." or ".ascx." before the extension.
      If File.Exists(oldCodeBehindFile) Then
        ' The File.Exists guard means only files that were actually present are passed to
        ' LogDelete, so the log lists real removals only.
        DeleteFileIfExists(oldCodeBehindFile, True)
        LogDelete(oldCodeBehindFile)
      End If

      If File.Exists(oldAspxFile) Then
        DeleteFileIfExists(oldAspxFile, True)
        LogDelete(oldAspxFile)
      End If

      If File.Exists(oldAscxFile) Then
        DeleteFileIfExists(oldAscxFile, True)
        LogDelete(oldAscxFile)
      End If

      ' Example: safe name "Orders" in a VB project gives "Orders.aspx.vb", with backup path
      ' "<dir>\Orders.aspx.vb.back". Despite its name, newAspxFile holds the code-behind path, not
      ' the .aspx page.
      Dim newCodeBehindFile As String = NameFormatter.GetSafeCodeBehindClassName(filename) & ".aspx." & fileExt
      Dim newAspxFile As String = fileInfo.DirectoryName & "\" & newCodeBehindFile
      Dim backupCodeBehindFile As String = fileInfo.DirectoryName & "\" & newCodeBehindFile & ".back"

      If File.Exists(newAspxFile) Then
        ' ReplaceFile receives the current code-behind and its ".back" path only when the
        ' code-behind exists, and the change is recorded through LogDelete afterwards.
        ReplaceFile(newAspxFile, backupCodeBehindFile, True)
        LogDelete(newAspxFile)
      End If

      ' Same treatment for the user-control code-behind, e.g. "Orders.ascx.vb" with backup
      ' "Orders.ascx.vb.back". A name can have both an .aspx and an .ascx code-behind, and each
      ' one is handled.
      Dim newAscxCodeBehindFile As String = NameFormatter.GetSafeCodeBehindClassName(filename) & ".ascx." & fileExt
      Dim newAscxFile As String = fileInfo.DirectoryName & "\" & newAscxCodeBehindFile
      Dim backupAscxCodeBehindFile As String = fileInfo.DirectoryName & "\" & newAscxCodeBehindFile & ".back"

      If File.Exists(newAscxFile) Then
        ReplaceFile(newAscxFile, backupAscxCodeBehindFile, True)
        LogDelete(newAscxFile)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Deletion runs first and the copy second. Reversed, the deletion pass would remove any copied
  ''' file whose name matched one of the Shared paths it deletes.
  ''' </summary>
  Private Sub UpgradeSignInAndShared()
    UpgradeSignInControl()
    CopySignInControl()
  End Sub

  ''' <summary>
  ''' Delete the files of the old sign-in control from the Shared folder.
  ''' </summary>
  Private Sub UpgradeSignInControl()
    ' Every path is rooted at ProjectPath\Shared. For example, a C# project removes
    ' SignIn_Control.ascx.cs, BaseSignIn_Control.cs, SignIn_Control.xml, SignIn_Control.html and
    ' SignIn_Control.Controls.cs when present.
    Dim baseSignInCodeFile As String
    Dim language As CodeLanguage
    Dim signInCodeFile As String
    Dim fileExt As String = "vb"
    language = AppInfoSettings.Current.GetCodeLanguageFromString()
    If language = CodeLanguage.CSharp Then
      fileExt = "cs"
    End If

    signInCodeFile = ProjectPath & "\Shared\SignIn_Control.ascx." & fileExt
    If File.Exists(signInCodeFile) Then
      DeleteFileIfExists(signInCodeFile, True)
      LogDelete(signInCodeFile)
    End If

    baseSignInCodeFile = ProjectPath & "\Shared\BaseSignIn_Control." & fileExt
    If File.Exists(baseSignInCodeFile) Then
      DeleteFileIfExists(baseSignInCodeFile, True)
      LogDelete(baseSignInCodeFile)
    End If

    Dim signInControlsFile As String
    Dim signInHtmlFile As String
    ' The XML and HTML layout files are removed whatever the language. Only the code files depend
    ' on fileExt.
    Dim signInXmlFile As String = ProjectPath & "\Shared\SignIn_Control.xml"
    If File.Exists(signInXmlFile) Then
      DeleteFileIfExists(signInXmlFile, True)
      LogDelete(signInXmlFile)
    End If

    signInHtmlFile = ProjectPath & "\Shared\SignIn_Control.html"
    If File.Exists(signInHtmlFile) Then
      DeleteFileIfExists(signInHtmlFile, True)
      LogDelete(signInHtmlFile)
    End If

    signInControlsFile = ProjectPath & "\Shared\SignIn_Control.Controls." & fileExt
    If File.Exists(signInControlsFile) Then
      DeleteFileIfExists(signInControlsFile, True)
      LogDelete(signInControlsFile)
    End If
  End Sub

  ''' <summary>
  ''' Copy the BaseApplicationTableControl code file into the application's Shared folder
  ''' (App_Code\Shared for newer frameworks) and replace its template tokens.
  ''' </summary>
  Private Sub UpgradeTableControlBase()
    ' System.Version compares component by component. A project at 4.0.1 runs this step, 4.0.2 or
    ' later skips it, and 4.0.10 counts as newer than 4.0.2.
    Const KEY_VERSION As String = "4.0.2"

    Dim installedSharedDirectory As String
    Dim language As CodeLanguage
    Dim fileExt As String
    Dim installedApplicationSpecificFile As String
    Dim projectDirectory As String
    Dim projectSharedDirectory As String
    Dim applicationSpecificFile As String

    If ProjectVersion < New Version(KEY_VERSION) Then
      ' A trailing backslash is appended so the folder names below can be concatenated directly.
      projectDirectory = DesignerContext.GetProjectFileName() & "\"

      fileExt = "vb"
      language = AppInfoSettings.Current.GetCodeLanguageFromString()
      If language = CodeLanguage.CSharp Then
        fileExt = "cs"
      End If

      projectSharedDirectory = projectDirectory & "Shared\"
      installedSharedDirectory = SharedUtils.GetApplicationDirectory() & "\Shared\"

      ' Either framework check switches both directories to the App_Code\Shared layout at once, so
      ' the source and destination always use the same folder layout.
      If DesignerContext.IsFrameworkVersionTwo() OrElse DesignerContext.FrameworkInfo() Then
        projectSharedDirectory = projectDirectory & "App_Code\Shared\"
        installedSharedDirectory = SharedUtils.GetApplicationDirectory() & "\App_Code\Shared\"
      End If

      applicationSpecificFile = projectSharedDirectory & "BaseApplicationTableControl." & fileExt
      installedApplicationSpecificFile = installedSharedDirectory & "BaseApplicationTableControl." & fileExt

      ' projectDirectory is the project template folder and installedSharedDirectory the open
      ' application's, so the template file is copied into the application and its tokens are
      ' replaced there.
      CopyFileIfExists(applicationSpecificFile, installedApplicationSpecificFile)
      ' Token replacement runs on the destination path after the copy, so it is the copied text
      ' that gets rewritten.
      ReplaceTemplateTokens(installedApplicationSpecificFile)
    End If
  End Sub

#End Region

#Region "Custom code in 4.0.3"

  ''' <summary>
  ''' Copy the sign-in control for projects older than 4.0.3.
  ''' </summary>
  Private Sub UpgradeStep403()
    ' Runs only for projects older than 4.0.3. UpgradeSignInAndShared calls the same copy with no
    ' version check.
    Const KEY_VERSION As String = "4.0.3"

    If ProjectVersion < New Version(KEY_VERSION) Then
      CopySignInControl()
    End If
  End Sub

#End Region

#Region "Custom code in 4.0.4"
  ''' <summary>
  ''' For projects older than 4.0.4, this runs three independent passes in turn: component
  ''' definition XML files, Web.config, and obsolete script files.
  ''' </summary>
  Private Sub UpgradeStep404()
    Const KEY_VERSION As String = "4.0.4"
    If ProjectVersion < New Version(KEY_VERSION) Then
      UpgradeComponentDefinitions()
      UpgradeWebConfig()
      UpgradeWebFormScripts()
    End If
  End Sub

  ''' <summary>
  ''' Deletes two script files under ProjectPath. Both paths are .js files despite the variable
  ''' names, and unlike the deletions above these calls have no File.Exists guard and are not
  ''' logged.
  ''' </summary>
  Private Sub UpgradeWebFormScripts()
    Dim colorChangeJSFile As String = ProjectPath & _
    "\ApplicationWebForm.js"
    DeleteFileIfExists(colorChangeJSFile, True)

    Dim colorChangeCSSFile As String = ProjectPath & _
    "\ApplicationWebUIValidation.js"
    DeleteFileIfExists(colorChangeCSSFile, True)

  End Sub

  ''' <summary>
  ''' With DeferWrites set, no editing happens here. Web.config is added to PendingFiles unless
  ''' CheckIfSaveSuccess reports True. Otherwise a WebConfigEditor sets a single setting, selected
  ''' by a numeric ConfigurationKey value, to the application short name and saves it.
  ''' </summary>
  Private Sub UpgradeWebConfig()
    Dim applicationConfigFile As String = String.Concat(ProjectPath, "\", "Web.config")
    If DeferWrites Then
      If Not DesignerUI.Editing.MigrationHelpers.CheckIfSaveSuccess(applicationConfigFile, False, False, "saved") Then
        ProjectUpgrader.PendingFiles.Add(applicationConfigFile)
      End If
    Else
      Dim converter As WebConfigEditor
      Dim content As String = DesignerUtilities.ToDisplayPath(applicationConfigFile)
      converter = New WebConfigEditor()
      converter.SetSetting(CType(22, BaseClasses.Configuration.ApplicationSettings.ConfigurationKey), DesignerContext.GetApplicationShortName())
      converter.Save(True)
    End If
  End Sub

  ''' <summary>
  ''' Each definition XML file is loaded once, given four in-place edits, and written at most once.
  ''' The 100 passed to ArrayList is an initial capacity, not a limit on how many files are
  ''' collected.
  ''' </summary>
  Private Sub UpgradeComponentDefinitions()
    Dim layoutFiles As ArrayList
    layoutFiles = New ArrayList(100)
    Me.CollectXmlFiles(layoutFiles)
    Dim layoutFile As String
    Dim menuCriteria As ArrayList
    menuCriteria = New ArrayList(1)
    menuCriteria.Add(New Designer.ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("Type", "Menu"))

    ' This list is not a replacement value. It is passed to AddRequiredValidatorInitialValue as
    ' selection criteria, matching compositors with Type FieldValue and FieldDisplayStyle
    ' DropDownList.
    Dim menuReplaceByCollection As ArrayList
    menuReplaceByCollection = New ArrayList(2)
    menuReplaceByCollection.Add(New Designer.ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("Type", "FieldValue"))
    menuReplaceByCollection.Add(New Designer.ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("FieldDisplayStyle", "DropDownList"))

    For Each layoutFile In layoutFiles
      ' The existence check skips collected paths that are no longer on disk, so the
      ' ComponentDefinition constructor is never handed a missing file.
      If File.Exists(layoutFile) Then
        Dim hasChanged As Boolean = False
        Dim compDef As ComponentDefinition
        Try
          compDef = New ComponentDefinition(layoutFile)
          ' All four edits run on the same in-memory definition, and each runs even when an
          ' earlier one changed nothing. hasChanged is the OR of their results.
          If Me.RemoveMissingLayouts(compDef, menuCriteria) Then
            hasChanged = True
          End If

          If Me.AddRequiredValidatorInitialValue(compDef, menuReplaceByCollection) Then
            hasChanged = True
          End If
          If Me.RenameTableRecordRedirects(compDef) Then
            hasChanged = True
          End If

          If Me.MoveButtonPrintScript(compDef) Then
            hasChanged = True
          End If

          If hasChanged Then
            If DeferWrites = True Then
              ' When writes are deferred, the file is queued in PendingFiles unless CheckIfSaveSuccess returns
              ' True. PendingFiles must already exist, or Add throws.
              If Not DesignerUI.Editing.MigrationHelpers.CheckIfSaveSuccess(layoutFile, False, False, "saved") Then
                ProjectUpgrader.PendingFiles.Add(layoutFile)
              End If
            Else
              ' Writing happens only when writes are not deferred. PrintToFile overwrites the
              ' original XML with the edited definition.
              compDef.PrintToFile(layoutFile)
            End If
          End If
        Catch ex As Exception
          ' Any failure while loading, editing or writing is logged, and the loop moves on to the
          ' next file. A failure before PrintToFile leaves that file unchanged on disk.
          Me.LogMessage("Failed to migrate " & layoutFile & ". Reason: " & ex.Message)
        End Try
      End If
    Next
  End Sub

  ''' <summary>
  ''' Remove compositors whose layout file does not exist.
  ''' </summary>
  Private Function RemoveMissingLayouts(ByVal compDef As ComponentDefinition, ByVal criteria As ArrayList) As Boolean
    ' Checks each matching compositor that has a Layout attribute and removes, by its Name
    ' attribute, every one whose layout file is missing. It returns True if anything was removed.
    Dim retVal As Boolean = False
    Dim groupList As IList

    groupList = compDef.SelectCompositors(criteria)
    Dim cag As ComponentAttributeGroup
    For Each cag In groupList
      Dim strFileValueRef As String
      If cag.IsAttributePresent("Layout") Then
        strFileValueRef = cag.GetAttribute("Layout")
        If strFileValueRef.StartsWith("..\") Then
          ' Example: "..\Menus\Top.xml" with application directory "C:\App" becomes
          ' "C:\App\Menus\Top.xml". Replace substitutes every "..", not only the leading one.
          ' Paths without the "..\" prefix are checked by File.Exists against the current
          ' directory.
          strFileValueRef = strFileValueRef.Replace("..", SharedUtils.GetApplicationDirectory)
        End If
        If Not File.Exists(strFileValueRef) Then
          compDef.RemoveCompositor(cag.GetAttribute("Name"))
          retVal = True
        End If
      End If
    Next
    Return retVal
  End Function

  Private Function AddRequiredValidatorInitialValue(ByVal compDef As ComponentDefinition, ByVal criteria As ArrayList) As Boolean
    ' For each matching compositor named N whose "NRequiredFieldValidator:Enabled" property is
    ' true, this adds "NRequiredFieldValidator:InitialValue" with "--PLEASE_SELECT--". An existing
    ' InitialValue is kept, so a second run changes nothing and returns False.
    Dim retVal As Boolean = False
    Dim groupList As IList

    groupList = compDef.SelectCompositors(criteria)
    Dim cag As ComponentAttributeGroup
    Dim attrName As String
    Dim attrRequired As String
    Dim selectKey As String
    Dim selectAttr As String


    For Each cag In groupList
      attrName = cag.GetAttribute("Name")
      ' Example: a compositor named "Country" is checked for the property
      ' "CountryRequiredFieldValidator:Enabled".
      attrRequired = attrName & "RequiredFieldValidator:Enabled"
      If cag.IsPropertyExists(attrRequired, False) Then
        selectKey = cag.GetPropertyString(attrRequired, False)

        ' Both sides are upper-cased, so "true", "True" and "TRUE" all match. Values such as "1"
        ' or "yes" do not.
        If StringUtils.InvariantUCase(selectKey).Equals( _
        StringUtils.InvariantUCase(Boolean.TrueString)) Then
          selectAttr = attrName & "RequiredFieldValidator:InitialValue"
          If Not cag.IsPropertyExists(selectAttr, False) Then
            cag.CreateOrUpdatePassthroughAttribute(selectAttr, "--PLEASE_SELECT--")
            retVal = True
          End If
        End If
      End If
    Next
    Return retVal
  End Function

  ''' <summary>
  ''' Rename TableControlRecordControl to TableControlRow in the redirect URLs of buttons.
  ''' </summary>
  Private Function RenameTableRecordRedirects(ByVal compDef As ComponentDefinition) As Boolean
    ' Queries compositors once per button type, since each criteria list holds a single Type pair.
    ' Non-empty results are kept as separate lists, which is why groupList holds lists of
    ' compositors and is walked with a nested loop.
    Dim retVal As Boolean = False
    Dim groupList As IList

    Dim lbutton As ArrayList
    Dim button As ArrayList
    Dim imgbutton As ArrayList
    Dim pushbutton As ArrayList


    Dim allCriteria As ArrayList = New ArrayList
    button = New ArrayList
    button.Add(New Designer.ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("Type", "Button"))

    lbutton = New ArrayList
    lbutton.Add(New Designer.ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("Type", "LinkButton"))

    pushbutton = New ArrayList
    pushbutton.Add(New Designer.ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("Type", "PushButton"))

    imgbutton = New ArrayList
    imgbutton.Add(New Designer.ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("Type", "ImageButton"))

    allCriteria.Add(button)
    allCriteria.Add(lbutton)
    allCriteria.Add(pushbutton)
    allCriteria.Add(imgbutton)

    groupList = New ArrayList
    Dim cags As ArrayList
    For Each cags In allCriteria
      Dim gl As IList = compDef.SelectCompositors(cags)
      If Not IsNothing(gl) Then
        If gl.Count > 0 Then
          CType(groupList, ArrayList).Add(gl)
        End If
      End If
    Next

    Dim arl As IList
    Dim cag2 As ComponentAttributeGroup

    Dim attrRedirectURL As String = "RedirectURL"
    Dim attrButtonRedirectURL As String = "Button-RedirectURL"
    Dim selectKey As String
    Dim selectAttr As String
    Dim tblControlRecordControl As String
    Dim tblControlRow As String
    Dim indexOf As Integer

    For Each arl In groupList
      For Each cag2 In arl
        If cag2.IsPropertyExists(attrRedirectURL, False) OrElse cag2.IsPropertyExists(attrButtonRedirectURL, False) Then
          selectAttr = ""
          ' Only a Type of exactly "Button", in any case, reads Button-RedirectURL. LinkButton,
          ' PushButton, ImageButton and compositors with no Type read RedirectURL.
          If cag2.IsAttributePresent("Type") AndAlso StringUtils.InvariantUCase(cag2.GetAttribute("Type")). _
                Equals(StringUtils.InvariantUCase("Button")) Then
            selectAttr = attrButtonRedirectURL
          Else
            selectAttr = attrRedirectURL
          End If

          selectKey = cag2.GetPropertyString(selectAttr, False)

          tblControlRecordControl = StringUtils.InvariantUCase("TableControlRecordControl")
          tblControlRow = "TableControlRow"

          ' The search runs on an upper-cased copy, and the index is reused on the original
          ' string. This works because invariant upper-casing keeps these ASCII lengths the same.
          indexOf = StringUtils.InvariantUCase(selectKey).IndexOf(tblControlRecordControl, StringComparison.InvariantCulture)
          If indexOf >= 0 Then
            ' Only the first occurrence is replaced. Example:
            ' "Edit.aspx?c=OrdersTableControlRecordControl" has its 25 characters
            ' "TableControlRecordControl" removed, and "TableControlRow" is inserted in their
            ' place, giving "Edit.aspx?c=OrdersTableControlRow".
            selectKey = selectKey.Remove(indexOf, tblControlRecordControl.Length).Insert(indexOf, tblControlRow)
            cag2.CreateOrUpdatePassthroughAttribute(selectAttr, selectKey)
            retVal = True
          End If
        End If
      Next
    Next

    Return retVal

  End Function

  ''' <summary>
  ''' For the newer framework checks, this returns False without changing anything. Otherwise it
  ''' gathers button compositors by type, the same way RenameTableRecordRedirects does.
  ''' </summary>
  Private Function MoveButtonPrintScript(ByVal compDef As ComponentDefinition) As Boolean
    If DesignerContext.IsFrameworkVersionTwo() OrElse DesignerContext.FrameworkInfo() Then
      Return False
    End If
    Dim retVal As Boolean = False
    Dim groupList As IList

    Dim lbutton As ArrayList
    Dim button As ArrayList
    Dim imgbutton As ArrayList
    Dim pushbutton As ArrayList


    Dim allCriteria As ArrayList = New ArrayList
    button = New ArrayList
    button.Add(New Designer.ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("Type", "Button"))

    lbutton = New ArrayList
    lbutton.Add(New Designer.ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("Type", "LinkButton"))

    pushbutton = New ArrayList
    pushbutton.Add(New Designer.ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("Type", "PushButton"))

    imgbutton = New ArrayList
    imgbutton.Add(New Designer.ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("Type", "ImageButton"))

    allCriteria.Add(button)
    allCriteria.Add(lbutton)
    allCriteria.Add(pushbutton)
    allCriteria.Add(imgbutton)

    groupList = New ArrayList
    Dim cags As ArrayList
    For Each cags In allCriteria
      Dim gl As IList = compDef.SelectCompositors(cags)
      If Not IsNothing(gl) Then
        If gl.Count > 0 Then
          CType(groupList, ArrayList).Add(gl)
        End If
      End If
    Next

    Dim arl As IList
    Dim cag2 As ComponentAttributeGroup

    Dim attrCommandName As String = "Button-CommandName"
    Dim attrOnClientClick As String = "Button-OnClientClick"
    Dim attrHtmlOnClientClick As String = "Button-HtmlAttributes-onClick"
    Dim selectKey As String
    Dim selectAttr As String

    For Each arl In groupList
      For Each cag2 In arl
        ' Only buttons whose Button-CommandName equals PRINT, in any case, are considered.
        If cag2.IsPropertyExists(attrCommandName, False) AndAlso _
        StringUtils.InvariantUCase(cag2.GetPropertyString(attrCommandName, False)).Equals( _
        StringUtils.InvariantUCase("PRINT")) Then
          selectAttr = attrOnClientClick
          selectKey = ""
          ' The Button-OnClientClick value is moved into the Button-HtmlAttributes-onClick
          ' passthrough attribute, and the old property is removed. Print buttons without
          ' Button-OnClientClick are left as they are and do not count as a change.
          If cag2.IsPropertyExists(selectAttr, False) Then
            selectKey = cag2.GetPropertyString(selectAttr, False)
            cag2.RemoveProperty(selectAttr, False)
            cag2.CreateOrUpdatePassthroughAttribute(attrHtmlOnClientClick, selectKey)
            retVal = True
          End If
        End If
      Next
    Next

    Return retVal

  End Function

#End Region


#Region "Custom code in 4.1.0"
  ''' <summary>
  '''  Upgrade the HTML pages and theme files and remove obsolete shared files.
  ''' </summary>
  Private Sub UpgradeTo410()
      ' For projects older than 4.1.0, the HTML layouts are patched first. Theme files for the
      ' project's Theme option are then copied, and the obsolete scripts and base page are
      ' deleted.
      Const KEY_VERSION As String = "4.1.0"
      If ProjectVersion < New Version(KEY_VERSION) Then
        UpgradeHtmlPages()
        Dim theme As String = CStr(AppInfoSettings.Current.GetOptionValue("Theme", Nothing))
        Dim listOfFiles As List(Of String) = WizardHelpers.CopyThemeFiles(ProjectPath, theme, True, True, True, False, ProjectVersion, False, DeferWrites)
        ' PendingFiles is extended only when CopyThemeFiles returns a non-empty list, so an empty
        ' or Nothing result adds nothing.
        If listOfFiles IsNot Nothing AndAlso listOfFiles.Count > 0 Then
          PendingFiles.AddRange(listOfFiles)
        End If
        UpgradeValidationScripts()
        UpgradeBasePage()
    End If
  End Sub

    ''' <summary>
    ''' Deletes BaseApplicationPage.vb or BaseApplicationPage.cs under the application directory
    ''' from SharedUtils, not under ProjectPath. It uses App_Code\Shared for the newer framework
    ''' checks and Shared otherwise. The variable name mentions CS, but it holds the VB path too.
    ''' </summary>
    Private Sub UpgradeBasePage()
        Dim sharedDirectory As String = ""
        If DesignerContext.IsFrameworkVersionTwo() OrElse DesignerContext.FrameworkInfo() Then
            sharedDirectory = SharedUtils.GetApplicationDirectory() & "\App_Code\Shared\"
        Else
            sharedDirectory = SharedUtils.GetApplicationDirectory() & "\Shared\"
        End If

        Dim fileName As String = sharedDirectory & _
        "BaseApplicationPage."

        Dim fileExt As String = "vb"
        Dim language As CodeLanguage
        language = AppInfoSettings.Current.GetCodeLanguageFromString()
        If language = CodeLanguage.CSharp Then
            fileExt = "cs"
        End If
        Dim baseApplicationPageCSCodeFileName As String = fileName & fileExt

        If File.Exists(baseApplicationPageCSCodeFileName) Then
            DeleteFileIfExists((baseApplicationPageCSCodeFileName), True)
        End If

    End Sub

    ''' <summary>
    ''' Removes the same two script files as UpgradeWebFormScripts, this time guarded by
    ''' File.Exists. When both run, the second simply finds nothing to delete.
    ''' </summary>
    Private Sub UpgradeValidationScripts()
        Dim colorChangeCSSFile As String
        Dim colorChangeJSFile As String = ProjectPath & _
        "\ApplicationWebUIValidation.js"
        If File.Exists(colorChangeJSFile) Then
            DeleteFileIfExists(colorChangeJSFile, True)
        End If

        colorChangeCSSFile = ProjectPath & _
        "\ApplicationWebForm.js"
        If File.Exists(colorChangeCSSFile) Then
            DeleteFileIfExists(colorChangeCSSFile, True)
        End If

    End Sub

  ''' <summary>
  ''' Return the GEN:Table block that starts at or after the given index, including nested tables.
  ''' </summary>
  Private Function FindTableBlock(ByVal content As String, ByVal startIndex As Integer) As String
    ' Matching ignores case, and depth counting pairs nested opening and closing tags. Example:
    ' "<GEN:Table a><GEN:Table b></GEN:Table></GEN:Table>" from 0 goes to depth 2, then 1, then 0
    ' at the last closing tag, and the whole string is returned.
    If IsNothing(content) OrElse content.Equals("") OrElse startIndex < 0 Then
      Return ""
    End If

    Dim endIndex As Integer
    Dim startTagIndex As Integer
    Dim depth As Integer = 1
    Dim upperContent As String = StringUtils.InvariantUCase(content)
    startTagIndex = upperContent.IndexOf(StringUtils.InvariantUCase("<GEN:Table"), startIndex, StringComparison.InvariantCulture)
    endIndex = -1
    If startTagIndex >= 0 Then
      Dim searchIndex As Integer
      Dim tagIndex As Integer
      Dim searching As Boolean = True
      tagIndex = startTagIndex
      ' The search resumes one character past the current tag, so the opening tag that started the
      ' block is not counted a second time.
      searchIndex = tagIndex + 1
      While searching
        ' Each call searches from searchIndex and sets tagIndex to the position of the tag it
        ' finds. An empty result means tags ran out before depth reached zero, so an unbalanced
        ' block returns "".
        If StringUtils.InvariantUCase(FindNextTableTag(content, searchIndex, tagIndex)).Equals(StringUtils.InvariantUCase("<GEN:Table")) Then
          depth = depth + 1
        ElseIf StringUtils.InvariantUCase(FindNextTableTag(content, searchIndex, tagIndex)).Equals(StringUtils.InvariantUCase("</GEN:Table>")) Then
          depth = depth - 1
        Else
          Return ""
        End If
        If depth <= 0 Then
          searching = False
          endIndex = tagIndex
        Else
          searchIndex = tagIndex + 1
        End If
      End While
      ' The length adds the 12 characters of "</GEN:Table>" so the closing tag is included. In the
      ' example above that covers the full 50 characters.
      Return content.Substring(startTagIndex, endIndex - startTagIndex + StringUtils.InvariantUCase("</GEN:Table>").Length)
    End If
    Return ""
  End Function

  ''' <summary>
  ''' Return the next GEN:Table opening or closing tag at or after the given index and set its position.
  ''' </summary>
  Private Function FindNextTableTag(ByVal content As String, ByVal startIndex As Integer, ByRef tagIndex As Integer) As String
    ' Returns whichever tag comes first at or after startIndex. The returned strings use canonical
    ' casing, not the casing found in the content. The opening tag is matched without its ">" so
    ' attributes may follow, while the closing tag must match exactly. When no tag is found,
    ' tagIndex is left unchanged.
    If IsNothing(content) OrElse content.Equals("") OrElse startIndex < 0 Then
      Return ""
    End If

    Dim openIndex As Integer
    Dim closeIndex As Integer
    Dim upperContent As String = StringUtils.InvariantUCase(content)
    openIndex = upperContent.IndexOf(StringUtils.InvariantUCase("<GEN:Table"), startIndex, StringComparison.InvariantCulture)
    closeIndex = upperContent.IndexOf(StringUtils.InvariantUCase("</GEN:Table>"), startIndex, StringComparison.InvariantCulture)
    If openIndex < 0 AndAlso closeIndex < 0 Then
      Return ""
    End If
    If openIndex < 0 AndAlso closeIndex >= 0 Then
      tagIndex = closeIndex
      Return "</GEN:Table>"
    End If
    If openIndex >= 0 AndAlso closeIndex < 0 Then
      tagIndex = openIndex
      Return "<GEN:Table"
    End If
    If openIndex < closeIndex Then
      tagIndex = openIndex
      Return "<GEN:Table"
    End If
    tagIndex = closeIndex
    Return "</GEN:Table>"
  End Function

  ''' <summary>
  ''' Only the first FILE=" attribute is examined. Example: 'File="../Shared/Scrolling.html"' yields
  ''' 'FILE="../SHARED/SCROLLING.HTML"', which contains SCROLLING.HTML, so the result is True. Any
  ''' later FILE attributes are ignored.
  ''' </summary>
  Private Function HasScrollingHtmlFrame(ByVal content As String) As Boolean
    If IsNothing(content) OrElse content.Equals("") Then
      Return False
    End If

    Dim fileIndex As Integer
    Dim fileAttr As String = StringUtils.InvariantUCase("FILE=""")
    Dim upperContent As String = StringUtils.InvariantUCase(content)
    fileIndex = upperContent.IndexOf(fileAttr, StringComparison.InvariantCulture)
    If fileIndex >= 0 Then
      Dim quote As String = """"
      Dim quoteIndex As Integer = upperContent.IndexOf(StringUtils.InvariantUCase(quote), fileIndex + fileAttr.Length, StringComparison.InvariantCulture)
      If quoteIndex >= 0 Then
        Dim fileValue As String = upperContent.Substring(fileIndex, quoteIndex - fileIndex + 1)
        If fileValue.IndexOf(StringUtils.InvariantUCase("scrolling.html"), StringComparison.InvariantCulture) >= 0 Then
          Return True
        End If
      End If
    End If
    Return False
  End Function

  ''' <summary>
  ''' Replace the expand/collapse icon cell of each table region with the toggle region icon
  ''' and add the filter and pagination region ids.
  ''' </summary>
  Private Sub AddToggleRegionIcon(ByVal fileName As String)
    ' The file is processed only if the old icon cell appears somewhere in it. Every opening
    ' GEN:Table is visited in turn, including nested ones, because the next search starts one
    ' character after the current table.
    Try
      Dim iconIndex As Integer
      Dim iconCell As String = "<td class=""dialogHeaderExpandCollapseIcon"""
      Dim content As String = DesignerUtilities.ToDisplayPath(fileName)
      Dim upperContent As String = StringUtils.InvariantUCase(content)
      iconIndex = upperContent.IndexOf(StringUtils.InvariantUCase(iconCell), StringComparison.InvariantCulture)
      If iconIndex >= 0 Then
        Dim changed As Boolean
        Dim tableIndex As Integer
        Dim hasTable As Boolean = False
        changed = False
        tableIndex = upperContent.IndexOf(StringUtils.InvariantUCase("<GEN:Table"), StringComparison.InvariantCulture)
        If tableIndex >= 0 Then
          hasTable = True
        End If

        While hasTable
          Dim cellEnd As String
          Dim isScrolling As Boolean
          Dim tableBlock As String = FindTableBlock(content, tableIndex)
          cellEnd = "</td>"
          Dim upperTableBlock As String = StringUtils.InvariantUCase(tableBlock)
          ' Scrolling tables get no region ids. Their icon cell is still removed below, but no
          ' replacement cell is inserted.
          isScrolling = HasScrollingHtmlFrame(tableBlock)
          If Not isScrolling AndAlso upperTableBlock.Length > 0 Then
            ' The block is replaced by its edited copy at the same start index. Using the
            ' upper-cased length works because invariant upper-casing keeps ASCII lengths the
            ' same.
            content = content.Remove(tableIndex, upperTableBlock.Length)
            Dim newTableBlock As String = AddFilterAndPaginationRegions(tableBlock)
            content = content.Insert(tableIndex, newTableBlock)
            changed = True
            ' upperContent is recomputed after each edit so that later IndexOf results stay
            ' aligned with content.
            upperContent = StringUtils.InvariantUCase(content)
          End If
          ' The icon cell is searched from the table start to the end of the content, so the first
          ' cell at or after this table is the one replaced.
          iconIndex = upperContent.IndexOf(StringUtils.InvariantUCase(iconCell), tableIndex, StringComparison.InvariantCulture)
          If upperTableBlock.Length > 0 AndAlso iconIndex >= 0 Then
            Dim cellEndIndex As Integer = upperContent.IndexOf(StringUtils.InvariantUCase(cellEnd), iconIndex, StringComparison.InvariantCulture)
            If cellEndIndex >= 0 Then
              ' Example: a cell starting at 100 whose "</td>" starts at 180 gives a length of 180
              ' - 100 + 5 = 85, which removes the whole cell including its closing tag.
              Dim cellLength As Integer = cellEndIndex - iconIndex + cellEnd.Length
              content = content.Remove(iconIndex, cellLength)
              If Not isScrolling Then
                Dim newIconCell As String = "<td class=""dheci"" valign=""middle""><a onclick=""toggleRegions(this);""><img id=""ToggleRegionIcon"" src=""../Images/ToggleHideFilters.gif"" border=""0"" alt=""Hide Filters""/></a></td>"
                content = content.Insert(iconIndex, newIconCell)
              End If
              changed = True
              upperContent = StringUtils.InvariantUCase(content)
            End If
          End If
          ' Because nested tables are visited again, the id checks in
          ' AddFilterAndPaginationRegions are what keep a second visit from inserting the same id
          ' twice.
          tableIndex = upperContent.IndexOf(StringUtils.InvariantUCase("<GEN:Table"), tableIndex + 1, StringComparison.InvariantCulture)
          If tableIndex >= 0 Then
            hasTable = True
          Else
            hasTable = False
          End If
        End While

        If changed Then
          ' The file is written once, after all tables have been processed, and only when
          ' something changed.
          WriteFileText(fileName, content, False)
        End If
      End If
    Catch ex As Exception
      ' Any exception ends processing of this file before the write, so the file stays as it was.
      ' The message is captured but not logged or rethrown.
      Dim message As String
      message = ex.Message
    End Try
  End Sub

  ''' <summary>
  ''' Add the FilterRegion and PaginationRegion ids to the tables of the filter and pagination areas.
  ''' </summary>
  Private Function AddFilterAndPaginationRegions(ByVal tableBlock As String) As String
    ' Example: '<table class="x"><!-- Search & Filter Area -->' becomes '<table id="FilterRegion"
    ' class="x">...'. The id is inserted right after "<table" in the last table tag before the
    ' comment.
    Dim filterComment As String
    Dim filterIndex As Integer
    Dim filterRegionId As String
    Dim idAttr As String
    Dim paginationComment As String
    Dim paginationIndex As Integer
    Dim paginationRegionId As String
    Dim tableTag As String
    Dim upperBlock As String = StringUtils.InvariantUCase(tableBlock)
    filterComment = "<!-- Search & Filter Area -->"
    paginationComment = "<!-- Pagination Area -->"
    tableTag = "<table"
    idAttr = " id="
    filterRegionId = " id=""FilterRegion"" "
    paginationRegionId = " id=""PaginationRegion"" "
    filterIndex = upperBlock.IndexOf(StringUtils.InvariantUCase(filterComment), StringComparison.InvariantCulture)
    If filterIndex >= 0 Then
      Dim filterTableIndex As Integer = upperBlock.Substring(0, filterIndex).LastIndexOf(StringUtils.InvariantUCase(tableTag), StringComparison.InvariantCulture)
      ' The id check covers everything from the table tag up to the filter comment, not only the
      ' tag itself. Any id attribute in that span leaves the block as it is.
      If filterTableIndex >= 0 AndAlso upperBlock.IndexOf(StringUtils.InvariantUCase(idAttr), filterTableIndex, filterIndex - filterTableIndex, StringComparison.InvariantCulture) < 0 Then
        tableBlock = tableBlock.Insert(filterTableIndex + tableTag.Length, filterRegionId)
        ' The upper-cased copy is refreshed so the pagination search below uses positions shifted
        ' by the inserted filter id.
        upperBlock = StringUtils.InvariantUCase(tableBlock)
      End If
    End If
    paginationIndex = upperBlock.IndexOf(StringUtils.InvariantUCase(paginationComment), StringComparison.InvariantCulture)
    If paginationIndex >= 0 Then
      ' For pagination, the first table after the comment is used, and the id check is limited to
      ' that tag, up to its first ">". Example: '<!-- Pagination Area --><table cellpadding="0">'
      ' gains ' id="PaginationRegion" ' after "<table".
      Dim paginationTableIndex As Integer = upperBlock.IndexOf(StringUtils.InvariantUCase(tableTag), paginationIndex + 1, StringComparison.InvariantCulture)
      If paginationTableIndex >= 0 Then
        Dim tagEnd As String = ">"
        Dim tagEndIndex As Integer
        tagEndIndex = upperBlock.IndexOf(StringUtils.InvariantUCase(tagEnd), paginationTableIndex, StringComparison.InvariantCulture)
        If tagEndIndex >= 0 AndAlso upperBlock.IndexOf(StringUtils.InvariantUCase(idAttr), paginationTableIndex, tagEndIndex - paginationTableIndex, StringComparison.InvariantCulture) < 0 Then
          tableBlock = tableBlock.Insert(paginationTableIndex + tableTag.Length, paginationRegionId)
        End If
      End If
    End If
    Return tableBlock
  End Function

  Private Function UpgradeHtmlPages() As Boolean
    ' Each HTML file can receive both edits: the region fix for pages whose XML is of type Page,
    ' and the print button for those whose XML is of type Header.
    Dim htmlFiles As FileInfo() = FileUtils.FindFiles(New DirectoryInfo(ProjectPath), "*.html", True)
    Dim htmlFile As FileInfo
    Dim changed As Boolean
    For Each htmlFile In htmlFiles
      If NeedsPageRegionFix(htmlFile.FullName, True) Then
        AddToggleRegionIcon(htmlFile.FullName)
      End If
      If HasHeaderXml(htmlFile.FullName) Then
        InsertPrintButton(htmlFile.FullName)
      End If
    Next
    Return changed
  End Function

  Private Function HasHeaderXml(ByVal fileName As String) As Boolean
    ' The extension comparison ignores case, so ".HTML" also qualifies. Example:
    ' "C:\App\Shared\Header.html" is checked against "C:\App\Shared\Header.xml".
    If Not Path.HasExtension(fileName) OrElse Not StringUtils.InvariantUCase(Path.GetExtension(fileName)).Equals(StringUtils.InvariantUCase(".html")) Then
      Return False
    End If
    Dim xmlFile As String = Path.GetDirectoryName(fileName) & "\" & Path.GetFileNameWithoutExtension(fileName) & ".xml"
    If Not File.Exists(xmlFile) Then
      Return False
    End If
    Dim content As String = SharedUtils.GetFileContent(xmlFile)
    Return IsPageType("Header", content)
  End Function

  ''' <summary>
  ''' Applies the same extension and sibling XML checks as HasHeaderXml. With checkPageType, the XML
  ''' must be of type Page. Without it, any .html file that has a sibling .xml qualifies, even
  ''' though the XML content is still read.
  ''' </summary>
  Private Function NeedsPageRegionFix(ByVal fileName As String, Optional ByVal checkPageType As Boolean = False) As Boolean
    If Not Path.HasExtension(fileName) OrElse Not StringUtils.InvariantUCase(Path.GetExtension(fileName)).Equals(StringUtils.InvariantUCase(".html")) Then
      Return False
    End If
    Dim xmlFile As String = Path.GetDirectoryName(fileName) & "\" & Path.GetFileNameWithoutExtension(fileName) & ".xml"
    If Not File.Exists(xmlFile) Then
      Return False
    End If
    Dim content As String = SharedUtils.GetFileContent(xmlFile)
    If checkPageType Then
      Return IsPageType("Page", content)
    End If
    Return True
  End Function
#End Region

#End Region

#End Region

End Class
#End Region

End Namespace
