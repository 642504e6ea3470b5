' Moves a project's older component and page folders into the Header & Footer, Menu Panels and
' Shared layout, and rewrites page markup and component definitions to use the current theme's
' templates. CopyOtherComponents relocates OtherComponents files according to the page type read
' from each component definition, strips the theme suffix from names, and returns old/new string
' pairs to its caller. It also stores the default menu location in AppInfoSettings, which
' ConvertPageTemplate later reads when it adds menu compositors. InsertTemplateComment runs
' ConvertPageTemplate on an HTML buffer, which picks record and table templates by layout name or,
' failing that, by each compositor's own properties. MigrateRedirectUrlScripts patches code-behind
' and button attributes in older projects. Under DeferWrites, conversion and button migration only
' queue XML files in PendingFiles.
#Region "Imports statements"

Imports System.Collections.Generic
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Web
Imports System.Xml

Imports GalvaVik.DesignerUI
Imports GalvaVik.Designer.Y
Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions

Imports BaseClasses
Imports BaseClasses.Utils
Imports System.Windows.Forms

#End Region

Namespace Designer

Partial Friend Class ProjectUpgrader

#Region "Constructors"

#End Region

#Region "Public Properties"

#End Region

#Region "Public Methods"

#End Region

#Region "Private and Protected Methods"

    ''' <summary>
    ''' Returns DictionaryEntry pairs of old and new strings: five for each relocated header, footer
    ''' or menu component, plus two for each distinct bare menu layout. Files placed in Shared add
    ''' none. htmlNames, filled by CollectHtmlNames, is the pool that MakeUniqueName checks new
    ''' names against.
    ''' </summary>
    Private Function CopyOtherComponents() As ArrayList
        Dim renameList As New ArrayList(5)
        Dim htmlNames As New ArrayList(100)
        Me.CollectHtmlNames(htmlNames)

        ' The theme is the suffix stripped from component names, e.g. with theme Blue the name
        ' Header-Blue becomes Header.
        Dim theme As String = CType(AppInfoSettings.Current.GetOptionValue("Theme", Nothing), String)

        ' The three destination folders are ensured before any file is moved into them.
        Dim headerFooterDir As String = Path.Combine(ProjectPath, "Header & Footer")
        If Not Directory.Exists(headerFooterDir) Then Directory.CreateDirectory(headerFooterDir)

        Dim menuPanelsDir As String = Path.Combine(ProjectPath, "Menu Panels")
        If Not Directory.Exists(menuPanelsDir) Then Directory.CreateDirectory(menuPanelsDir)

        Dim sharedDir As String = Path.Combine(ProjectPath, "Shared")
        If Not Directory.Exists(sharedDir) Then Directory.CreateDirectory(sharedDir)

        Dim otherCompsDir As String = Path.Combine(ProjectPath, "OtherComponents")
        ' The listing is taken once, before the loop. An entry already handled as another file's
        ' companion may no longer be on disk when it is reached, and the File.Exists check passes
        ' over such entries.
        Dim filelist As String() = Directory.GetFiles(otherCompsDir)

        For Each origFile As String In filelist
            If File.Exists(origFile) Then
                Dim xmlFile As String = ""
                Dim htmlFile As String = ""
                Dim relatedFile1 As String = ""
                Dim relatedFile2 As String = ""
                Dim relatedFile3 As String = ""
                Dim cdfContent As String = Nothing
                ' ResolveCompanionXml fills the xml, html and three related paths by reference and
                ' returns the definition text, which may be Nothing. Only that text decides which
                ' branch below handles the file.
                cdfContent = Me.ResolveCompanionXml(origFile, xmlFile, htmlFile, relatedFile1, relatedFile2, relatedFile3)

                Dim oldName As String
                Dim newName As String
                ' Themed html names get a collision-free new name. Example with theme Blue and
                ' htmlFile ...\OtherComponents\Menu-Blue.html: the file part Menu-Blue.html loses
                ' -Blue to give Menu.html. MakeUniqueName checks that against htmlNames, and both
                ' names are then cut to bare form: oldName Menu-Blue and newName Menu, or whatever
                ' unique form came back.
                If Not IsNothing(htmlFile) AndAlso htmlFile.Length > 0 AndAlso htmlFile.IndexOf("-" & theme, StringComparison.InvariantCulture) >= 0 Then
                    oldName = htmlFile.Substring(htmlFile.LastIndexOf("\", StringComparison.InvariantCulture) + 1).Replace("-" & theme, "")
                    newName = Me.MakeUniqueName(oldName, htmlNames)
                    oldName = Path.GetFileNameWithoutExtension(htmlFile)
                    newName = Path.GetFileNameWithoutExtension(newName)
                Else
                    ' Without a themed html file, the listed file's own base name is used and only
                    ' the theme suffix is dropped, with no uniqueness check.
                    oldName = Path.GetFileNameWithoutExtension(origFile)
                    newName = oldName.Replace("-" & theme, "")
                End If

                Dim newFile As String = ""
                Dim oldKey As String
                Dim newKey As String
                Dim entry As DictionaryEntry

                If cdfContent IsNot Nothing Then
                    ' Header and footer components go to Header & Footer. Each destination swaps
                    ' the folder segment and then replaces oldName with newName anywhere in the
                    ' full path, so the related files, the xml and the html are renamed
                    ' consistently.
                    If Me.IsPageType("Footer", cdfContent) OrElse Me.IsPageType("Header", cdfContent) Then
                        If File.Exists(relatedFile1) Then
                            newFile = relatedFile1.Replace("OtherComponents", "Header & Footer")
                            newFile = newFile.Replace(oldName, newName)
                            Me.BackupAndReplaceFile(relatedFile1, newFile)
                            Me.LogMoveAndRename(relatedFile1, newFile)
                        End If
                        If File.Exists(relatedFile2) Then
                            newFile = relatedFile2.Replace("OtherComponents", "Header & Footer")
                            newFile = newFile.Replace(oldName, newName)
                            Me.BackupAndReplaceFile(relatedFile2, newFile)
                            Me.LogMoveAndRename(relatedFile2, newFile)
                        End If
                        If File.Exists(relatedFile3) Then
                            newFile = relatedFile3.Replace("OtherComponents", "Header & Footer")
                            newFile = newFile.Replace(oldName, newName)
                            Me.BackupAndReplaceFile(relatedFile3, newFile)
                            Me.LogMoveAndRename(relatedFile3, newFile)
                        End If

                        ' Unlike the related files, the xml and html are moved without an
                        ' existence check, so whenever definition text comes back from
                        ' ResolveCompanionXml both paths are expected to be filled.
                        newFile = xmlFile.Replace("OtherComponents", "Header & Footer")
                        newFile = newFile.Replace(oldName, newName)
                        Me.BackupAndReplaceFile(xmlFile, newFile)
                        Me.LogMoveAndRename(xmlFile, newFile)

                        newFile = htmlFile.Replace("OtherComponents", "Header & Footer")
                        newFile = newFile.Replace(oldName, newName)
                        Me.BackupAndReplaceFile(htmlFile, newFile)
                        Me.LogMoveAndRename(htmlFile, newFile)

                        ' newFile here holds the html destination, the last one assigned. The
                        ' first pair maps folder\name of the listed file to folder\name of that
                        ' html, e.g. OtherComponents\Header-Blue to Header & Footer\Header. The
                        ' rest cover the name after a quote, as a \name.html path tail, inside a
                        ' Name element, and after a dot.
                        oldKey = Path.GetFileName(Path.GetDirectoryName(origFile)) & "\" & Path.GetFileNameWithoutExtension(origFile)
                        newKey = Path.GetFileName(Path.GetDirectoryName(newFile)) & "\" & Path.GetFileNameWithoutExtension(newFile)
                        entry = New DictionaryEntry(oldKey, newKey)
                        renameList.Add(entry)

                        oldKey = """" & oldName
                        newKey = """" & newName
                        entry = New DictionaryEntry(oldKey, newKey)
                        renameList.Add(entry)

                        oldKey = "\" & oldName & ".html"
                        newKey = "\" & newName & ".html"
                        entry = New DictionaryEntry(oldKey, newKey)
                        renameList.Add(entry)

                        oldKey = "<Name>" & oldName & "</Name>"
                        newKey = "<Name>" & newName & "</Name>"
                        entry = New DictionaryEntry(oldKey, newKey)
                        renameList.Add(entry)

                        oldKey = "." & oldName
                        newKey = "." & newName
                        entry = New DictionaryEntry(oldKey, newKey)
                        renameList.Add(entry)

                        ' Continue For keeps header and footer components out of the menu and
                        ' Shared handling below.
                        Continue For
                    End If
                End If

                If cdfContent IsNot Nothing AndAlso Me.IsPageType("Menu", cdfContent) Then
                    Dim isDefaultMenu As Boolean = False
                    ' Only the theme's own Menu-<theme>.xml is treated as the default menu, e.g.
                    ' ...\Menu-Blue.xml with theme Blue.
                    If xmlFile.EndsWith("\Menu-" & theme & ".xml", StringComparison.InvariantCulture) Then
                        isDefaultMenu = True
                    End If

                    ' Menu components follow the same move-and-rename steps as headers and
                    ' footers, with Menu Panels as the target folder.
                    If File.Exists(relatedFile1) Then
                        newFile = relatedFile1.Replace("OtherComponents", "Menu Panels")
                        newFile = newFile.Replace(oldName, newName)
                        Me.BackupAndReplaceFile(relatedFile1, newFile)
                        Me.LogMoveAndRename(relatedFile1, newFile)
                    End If
                    If File.Exists(relatedFile2) Then
                        newFile = relatedFile2.Replace("OtherComponents", "Menu Panels")
                        newFile = newFile.Replace(oldName, newName)
                        Me.BackupAndReplaceFile(relatedFile2, newFile)
                        Me.LogMoveAndRename(relatedFile2, newFile)
                    End If
                    If File.Exists(relatedFile3) Then
                        newFile = relatedFile3.Replace("OtherComponents", "Menu Panels")
                        newFile = newFile.Replace(oldName, newName)
                        Me.BackupAndReplaceFile(relatedFile3, newFile)
                        Me.LogMoveAndRename(relatedFile3, newFile)
                    End If

                    newFile = xmlFile.Replace("OtherComponents", "Menu Panels")
                    newFile = newFile.Replace(oldName, newName)
                    Me.BackupAndReplaceFile(xmlFile, newFile)
                    Me.LogMoveAndRename(xmlFile, newFile)

                    newFile = htmlFile.Replace("OtherComponents", "Menu Panels")
                    newFile = newFile.Replace(oldName, newName)
                    Me.BackupAndReplaceFile(htmlFile, newFile)
                    Me.LogMoveAndRename(htmlFile, newFile)

                    ' newFile now holds the html destination, so DefaultMenuLocation becomes that
                    ' html's path relative to the project. ConvertPageTemplate later prefixes it
                    ' with ..\ when creating Menu and MenuV compositors.
                    If isDefaultMenu Then
                        AppInfoSettings.Current.SetOptionValue("DefaultMenuLocation", FileUtils.GetRelativePathFromFullPath(ProjectPath, newFile), Nothing)
                    End If

                    oldKey = Path.GetFileName(Path.GetDirectoryName(origFile)) & "\" & Path.GetFileNameWithoutExtension(origFile)
                    newKey = Path.GetFileName(Path.GetDirectoryName(newFile)) & "\" & Path.GetFileNameWithoutExtension(newFile)
                    entry = New DictionaryEntry(oldKey, newKey)
                    renameList.Add(entry)

                    oldKey = """" & oldName
                    newKey = """" & newName
                    entry = New DictionaryEntry(oldKey, newKey)
                    renameList.Add(entry)

                    oldKey = "\" & oldName & ".html"
                    newKey = "\" & newName & ".html"
                    entry = New DictionaryEntry(oldKey, newKey)
                    renameList.Add(entry)

                    oldKey = "<Name>" & oldName & "</Name>"
                    newKey = "<Name>" & newName & "</Name>"
                    entry = New DictionaryEntry(oldKey, newKey)
                    renameList.Add(entry)

                    oldKey = "." & oldName
                    newKey = "." & newName
                    entry = New DictionaryEntry(oldKey, newKey)
                    renameList.Add(entry)

                    ' Layouts referenced by the menu's attribute groups are redirected to Shared.
                    ' Each distinct value, compared after upper-casing, that is a bare file name
                    ' gets two pairs. The FILE attribute pair uses the HTML-decoded value, while
                    ' the Layout element pair keeps the raw text, e.g. FILE="VMenu.html" becomes
                    ' FILE="../Shared/VMenu.html".
                    Dim menuCdf As New ComponentDefinition()
                    menuCdf.FromStrXml(cdfContent)
                    Dim addedLayouts As New Hashtable(50)
                    For Each group As ComponentAttributeGroup In menuCdf.GetAttributeGroups().Values
                        If group.IsAttributePresent("Layout") Then
                            Dim layout As String = group.GetAttribute("Layout")
                            If layout IsNot Nothing AndAlso layout.Trim() <> "" AndAlso Not addedLayouts.Contains(Utils.StringUtils.InvariantUCase(layout)) Then
                                addedLayouts.Add(Utils.StringUtils.InvariantUCase(layout), "Added")
                                ' Values that already contain a slash or backslash are treated as
                                ' paths and produce no pair.
                                If layout.IndexOf("\", StringComparison.InvariantCulture) < 0 AndAlso layout.IndexOf("/", StringComparison.InvariantCulture) < 0 Then
                                    oldKey = "FILE=""" & HttpUtility.HtmlDecode(layout) & """"
                                    newKey = "FILE=""../Shared/" & HttpUtility.HtmlDecode(layout) & """"
                                    entry = New DictionaryEntry(oldKey, newKey)
                                    renameList.Add(entry)

                                    oldKey = "<Layout>" & layout & "</Layout>"
                                    newKey = "<Layout>../Shared/" & layout & "</Layout>"
                                    entry = New DictionaryEntry(oldKey, newKey)
                                    renameList.Add(entry)
                                End If
                            End If
                        End If
                    Next
                Else
                    ' Everything else goes to Shared with the same name substitution, including
                    ' files whose definition text is Nothing. These files add no rename pairs and
                    ' get no per-file log line.
                    newFile = origFile.Replace("OtherComponents", "Shared")
                    newFile = newFile.Replace(oldName, newName)
                    Me.BackupAndReplaceFile(origFile, newFile)
                End If
            End If
        Next

        Me.LogMessage("Copied the content of " & otherCompsDir & " into " & sharedDir)

        ' The whole OtherComponents folder is deleted afterwards, so any file the loop did not
        ' carry over is removed with it.
        Me.DeleteDirectory(otherCompsDir, True)
        Me.LogMessage("Deleted the " & otherCompsDir & " directory.")

        Return renameList
    End Function

    'For the applications build with 498,adding Shares files
    'from Otherpages not in Othercomponents directory.
    Private Sub CopyOtherPagesToShared()

        Dim sharedDir As String = Path.Combine(ProjectPath, "Shared")
        If Not Directory.Exists(sharedDir) Then Directory.CreateDirectory(sharedDir)

        Dim otherPagesDir As String = Path.Combine(ProjectPath, "OtherPages")
        ' Each top-level file of OtherPages is carried into Shared under the same name, with the
        ' destination formed by swapping the folder segment in the full path. Directory.GetFiles
        ' does not list subfolders, and their contents go with the folder when it is deleted
        ' below.
        Dim filelist As String() = Directory.GetFiles(otherPagesDir)

        For Each origFile As String In filelist
            Dim file As String = origFile.Replace("OtherPages", "Shared")

            Me.BackupAndReplaceFile(origFile, file)

        Next
        Me.LogMessage("Copied the content of " & otherPagesDir & " to " & sharedDir)

        ' Unlike OtherComponents, this deletion is not logged.
        Me.DeleteDirectory(otherPagesDir, True)
    End Sub

    'Returns true if the given file is a html component'
    Private Function InsertTemplateComment(ByVal htmlFile As String, ByVal buffer As StringBuilder) As Boolean
        ' Returns False without touching the buffer when the extension is not exactly .html (the
        ' comparison is case-sensitive) or when no same-named .xml sits beside the file. Any other
        ' html component returns True, even when no tag is inserted.
        If Not Path.GetExtension(htmlFile).Equals(".html") Then
            Return False
        End If

        Dim cfile As String = Path.GetDirectoryName(htmlFile) _
                              & "\" _
                              & Path.GetFileNameWithoutExtension(htmlFile) _
                              & ".xml"
        If Not File.Exists(cfile) Then
            Return False
        End If

        Dim cdfContent As String = SharedUtils.GetFileContent(cfile)

        '////////////////////////////////////////'
        'Added to handle all new to old migration'
        Dim ispage As Boolean = Me.IsPageType("Page", cdfContent)
        ' Conversion runs before the insertion, so the tag added below goes at the head of the
        ' regenerated markup and stays out of ConvertPageTemplate's pass that strips Template
        ' nodes. Only Page components get the theme's page layout applied.
        Me.ConvertPageTemplate(htmlFile, cfile, buffer, ispage)

        If Me.IsPageType("Header", cdfContent) Then
            buffer.Insert(0, "<GEN:Template Type=""Header"" Description=""Standard header panel."" />" & ControlChars.NewLine)
        ElseIf Me.IsPageType("Footer", cdfContent) Then
            buffer.Insert(0, "<GEN:Template Type=""Footer"" Description=""Standard footer panel."" />" & ControlChars.NewLine)
        ElseIf Me.IsPageType("Menu", cdfContent) Then
            ' The menu tag points into Menu Panels using the theme's configured menu file name.
            ' E.g. if ThemeSettings gives Menus\VerticalMenu.html, the tag reads FILE="Menu
            ' Panels\VerticalMenu.html". An empty or missing setting falls back to HorizontalMenu.
            Dim tagToAdd As String = "<GEN:TEMPLATE DESCRIPTION=""Standard menu panel."" TYPE=""Menu"" FILE=""Menu Panels\{0}.html"" />" & ControlChars.NewLine
            Dim theme As String = CType(AppInfoSettings.Current.GetOptionValue("Theme", Nothing), String)
            ' A K2 theme setting is looked up as Everest, as the template helpers below also do.
            If theme = "K2" Then
                theme = "Everest"
            End If
            Dim menuFilePath As String = CType(ThemeSettings.Current.Menu(theme), String)
            If (Not menuFilePath Is Nothing) AndAlso (menuFilePath.Trim() <> "") Then
                menuFilePath = Path.GetFileNameWithoutExtension(menuFilePath)
            Else
                menuFilePath = "HorizontalMenu"
            End If

            buffer.Insert(0, String.Format(tagToAdd, menuFilePath))
        End If
        Return True
    End Function

    Private Sub ConvertPageTemplate(ByVal htmlfile As String, ByVal xmlfile As String, ByVal buffer As StringBuilder, ByVal addFrmTmplt As Boolean)
        ' In deferred mode nothing is converted. Only xml files that CheckIfSaveSuccess rejects are
        ' queued, and PendingFiles must already be assigned.
        If DeferWrites Then
            If Not GalvaVik.DesignerUI.Editing.MigrationHelpers.CheckIfSaveSuccess(xmlfile, False, False, "saved") Then
                PendingFiles.Add(xmlfile)
            End If
            Return
        End If

        Dim theme As String = CType(AppInfoSettings.Current.GetOptionValue("Theme", Nothing), String)
        If theme = "K2" Then theme = "Everest"

        '-----------------------------------------------------------'
        Dim cdf As ComponentDefinition = Nothing
        Dim doc As XmlElement = Nothing

        ' The buffer is parsed into a tree and serialized to an XmlElement so it can be searched
        ' with the GEN prefix. It is then edited together with the component definition from
        ' xmlfile, and both are written back at the end.
        Dim xtransformer As New MarkupLoader
        Try
            cdf = New ComponentDefinition
            cdf.FromStrXml(DesignerUtilities.ToDisplayPath(xmlfile))
            Dim isdroot As ImlParser.IsdRootElement = xtransformer.ParseDocument(buffer.ToString(), ".html")

            Dim isdserializer As New ImlParser.IsdXmlSerializer
            doc = CType(isdserializer.Visit(isdroot), XmlElement)

            Dim nsmgr As New XmlNamespaceManager(doc.OwnerDocument.NameTable)
            nsmgr.AddNamespace("GEN", ImlParser.IsdXmlSerializer.NameSpaceUri)

            ''='''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ''='''''''''''''''''''function mig start here'''''''''''''''''''
            ''='''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            Dim layoutType As String = ""
            ' The first Template node carrying GEN:TYPE sets layoutType, which selects the named
            ' record and table templates below. Every Template node is then removed from doc.
            Dim templatesList As XmlNodeList = Me.SelectGenNodes(doc, "Template", nsmgr, True)
            If templatesList.Count > 0 Then
                For Each templateNode As XmlElement In templatesList
                    If layoutType = "" AndAlso templateNode.HasAttribute("GEN:TYPE") Then
                        layoutType = templateNode.GetAttribute("GEN:TYPE")
                    End If
                    doc.RemoveChild(templateNode)
                Next
            End If

            Dim singleRecordComps As XmlNodeList = Me.SelectGenNodes(doc, "Record", nsmgr, True)

            ' addFrmTmplt is True only for Page components, which get the theme's layout applied
            ' to the whole document.
            If addFrmTmplt Then
                Dim layoutTemplate As ButtonActionCatalog = DesignTemplateHelper.GetLayoutFromTheme(theme)

                Me.ApplyTemplate(doc, layoutTemplate)
            End If

            ' Named templates come from layoutType. When it is empty or unrecognised they are
            ' Nothing, and the first node that yields a template from its own compositor sets the
            ' template reused for all later nodes of that kind. A missing named template file
            ' throws; the Catch absorbs it, leaving the buffer and xmlfile unchanged.
            Dim singleRecordCompNode As ButtonActionCatalog = Me.GetRecordTemplateByName(layoutType)
            Dim tableCompNode As ButtonActionCatalog = Me.GetTableTemplateByName(layoutType)

            For Each recCompNode As XmlElement In singleRecordComps
                If singleRecordCompNode Is Nothing Then
                    singleRecordCompNode = Me.GetRecordTemplate(recCompNode, cdf, nsmgr)
                End If

                Me.ApplyTemplate(recCompNode, singleRecordCompNode)
            Next

            Dim tableCompNodes As XmlNodeList = Me.SelectGenNodes(doc, "Table", nsmgr, True)
            For Each tableCompNode2 As XmlElement In tableCompNodes
                If tableCompNode Is Nothing Then
                    tableCompNode = Me.GetTableTemplate(tableCompNode2, cdf, nsmgr)
                End If

                Me.ApplyTemplate(tableCompNode2, tableCompNode)
            Next

            '************************************************************************************'
            'Migration code for cases where multiple compositors reside underneath a record compositor.
            'Assume the compositor on left hand side becomes the parent control for compositor(s) on the right side.

            For Each recCompNode As XmlElement In singleRecordComps
                ' Each table nested in a record whose compositor has a ParentIdField is linked to
                ' that record, e.g. record Orders containing table Lines gives Lines a
                ' ParentControlName of V_Orders.
                Dim parentName As String = recCompNode.GetAttribute("GEN:NAME")

                Dim tableNodes As XmlNodeList = Me.SelectGenNodes(recCompNode, "Table", nsmgr, False)
                For Each tableNode As XmlElement In tableNodes
                    Dim tableName As String = tableNode.GetAttribute("GEN:NAME")
                    If cdf.IsCompositorExisting(tableName) Then
                        Dim compInstance As ComponentAttributeGroup = cdf.GetCompositor(tableName)

                        If compInstance.IsPropertyExists("ParentIdField", False) Then
                            compInstance.CreateOrUpdatePassthroughAttribute("ParentControlName", "V_" & parentName)
                        End If
                    End If
                Next
            Next

            '************************************************************************************'

            Dim menudir As String = CType(AppInfoSettings.Current.GetOptionValue("DefaultMenuLocation", Nothing), String)

            ' Menu and MenuV elements get a compositor only when cdf lacks one. Its location is
            ' DefaultMenuLocation behind ..\, e.g. a setting of Menu Panels\Menu.html gives
            ' ..\Menu Panels\Menu.html.
            If Not Me.SelectGenElement(doc, "Menu", "Menu", nsmgr) Is Nothing Then
                If Not CompositorHelper.CompositorExists("Menu", cdf) Then
                    CompositorHelper.CreateMenuCompositor("Menu", "..\" & menudir, Nothing, False, cdf)
                End If
            End If

            If Not Me.SelectGenElement(doc, "Menu", "MenuV", nsmgr) Is Nothing Then
                If Not CompositorHelper.CompositorExists("MenuV", cdf) Then
                    CompositorHelper.CreateMenuCompositor("MenuV", "..\" & menudir, Nothing, False, cdf)
                End If
            End If

            Me.CollectGenNames(doc, cdf, nsmgr)

            ' The caller's buffer is overwritten in place only after every edit has succeeded, and
            ' the definition is saved afterwards. This in-place rewrite is how
            ' InsertTemplateComment receives the converted markup.
            buffer.Remove(0, buffer.Length)
            buffer.Append(isdserializer.GetImlDocument(doc))

            cdf.PrintToFile(xmlfile)

        Catch ex As Exception
            ' cannot do much, just cancel the refresh.
        End Try
    End Sub

    Private Function GetRecordTemplate(ByVal doc As XmlElement, ByVal cdf As ComponentDefinition, ByVal nsmgr As XmlNamespaceManager) As ButtonActionCatalog
        ' Chooses a template from the record's compositor: a VirtualId property selects AddRecord,
        ' otherwise HasListFieldStyle chooses EditRecord over ShowRecord. Returns Nothing when the
        ' element has no GEN:NAME or cdf has no compositor of that name, so ConvertPageTemplate
        ' tries again with the next record.
        If Not doc.HasAttribute("GEN:NAME") Then Return Nothing

        Dim compName As String = doc.GetAttribute("GEN:NAME")
        If Not cdf.IsCompositorExisting(compName) Then Return Nothing

        Dim theme As String = CType(AppInfoSettings.Current.GetOptionValue("Theme", Nothing), String)
        If theme = "K2" Then theme = "Everest"

        Dim compInstance As ComponentAttributeGroup = cdf.GetCompositor(compName)
        If compInstance.IsPropertyExists("VirtualId", False) Then
            Return DesignTemplateHelper.LoadTemplate(theme, ThemeSettings.Current.AddRecord(theme), True)
        Else
            Dim autoGen As Boolean = Me.HasListFieldStyle(doc, cdf, nsmgr)
            If autoGen Then
                Return DesignTemplateHelper.LoadTemplate(theme, ThemeSettings.Current.EditRecord(theme), True)
            Else
                Return DesignTemplateHelper.LoadTemplate(theme, ThemeSettings.Current.ShowRecord(theme), True)
            End If
        End If
    End Function

    Private Function GetTableTemplate(ByVal doc As XmlElement, ByVal cdf As ComponentDefinition, ByVal nsmgr As XmlNamespaceManager) As ButtonActionCatalog
        ' Follows the same rules as GetRecordTemplate without the VirtualId case:
        ' HasListFieldStyle selects EditTable, otherwise ShowTable.
        If Not doc.HasAttribute("GEN:NAME") Then Return Nothing

        Dim compName As String = doc.GetAttribute("GEN:NAME")

        If Not cdf.IsCompositorExisting(compName) Then Return Nothing

        Dim theme As String = CType(AppInfoSettings.Current.GetOptionValue("Theme", Nothing), String)
        If theme = "K2" Then theme = "Everest"

        Dim isAutoGen As Boolean = Me.HasListFieldStyle(doc, cdf, nsmgr)
        If isAutoGen Then
            Return DesignTemplateHelper.LoadTemplate(theme, ThemeSettings.Current.EditTable(theme), True)
        Else
            Return DesignTemplateHelper.LoadTemplate(theme, ThemeSettings.Current.ShowTable(theme), True)
        End If
    End Function

    'For pages not having template selection in the designer
    Private Function GetTableTemplateByName(ByVal layoutType As String) As ButtonActionCatalog
        ' Maps layout names to table templates: the two Show names give ShowTable, and the Edit
        ' and Add names give EditTable. Any other name returns Nothing, while a matching name
        ' whose template cannot be loaded throws InvalidOperationException.
        If layoutType Is Nothing OrElse layoutType.Trim() = "" Then Return Nothing

        Dim theme As String = CType(AppInfoSettings.Current.GetOptionValue("Theme", Nothing), String)
        If theme = "K2" Then theme = "Everest"

        Dim tempNode As ButtonActionCatalog = Nothing

        If (layoutType = "Show One Record" OrElse layoutType = "Show Multiple Records") Then
            tempNode = DesignTemplateHelper.LoadTemplate(theme, ThemeSettings.Current.ShowTable(theme), True)
            If tempNode Is Nothing Then Throw New InvalidOperationException("Unable to find template file " & ThemeSettings.Current.ShowTable(theme))
        ElseIf (layoutType = "Edit One Record" OrElse layoutType = "Add One Record" OrElse layoutType = "Edit Multiple Records") Then
            tempNode = DesignTemplateHelper.LoadTemplate(theme, ThemeSettings.Current.EditTable(theme), True)
            If tempNode Is Nothing Then Throw New InvalidOperationException("Unable to find template file " & ThemeSettings.Current.EditTable(theme))
        End If

        Return tempNode
    End Function

    'For pages not having template selection in the designer
    Private Function GetRecordTemplateByName(ByVal layoutType As String) As ButtonActionCatalog
        ' Unlike the table mapping, Add One Record gets its own AddRecord template here. The
        ' Nothing and throw rules are the same as for tables.
        If layoutType Is Nothing OrElse layoutType.Trim() = "" Then Return Nothing

        Dim theme As String = CType(AppInfoSettings.Current.GetOptionValue("Theme", Nothing), String)
        If theme = "K2" Then theme = "Everest"

        Dim tempNode As ButtonActionCatalog = Nothing

        If layoutType = "Show One Record" OrElse layoutType = "Show Multiple Records" Then
            tempNode = DesignTemplateHelper.LoadTemplate(theme, ThemeSettings.Current.ShowRecord(theme), True)
            If tempNode Is Nothing Then
                Throw New InvalidOperationException("Unable to find template file " & ThemeSettings.Current.ShowRecord(theme))
            End If
        ElseIf layoutType = "Add One Record" Then
            tempNode = DesignTemplateHelper.LoadTemplate(theme, ThemeSettings.Current.AddRecord(theme), True)
            If tempNode Is Nothing Then
                Throw New InvalidOperationException("Unable to find template file " & ThemeSettings.Current.AddRecord(theme))
            End If
        ElseIf layoutType = "Edit One Record" OrElse layoutType = "Edit Multiple Records" Then
            tempNode = DesignTemplateHelper.LoadTemplate(theme, ThemeSettings.Current.EditRecord(theme), True)
            If tempNode Is Nothing Then
                Throw New InvalidOperationException("Unable to find template files " & ThemeSettings.Current.EditRecord(theme))
            End If
        End If
        Return tempNode
    End Function

    Private Function ShouldIncludeMenu(ByVal pageName As String) As Boolean
        ' Returns False when OtherComponents holds Menu-<pageName>.html whose text contains
        ' left_nav in any case, or when pageName matches either of the two names below ignoring
        ' case. If the menu file is missing, only the name test applies.
        Dim menuFile As String = ProjectPath & "\OtherComponents\Menu-" & pageName & ".html"
        If File.Exists(menuFile) Then
            Dim content As String = DesignerUtilities.ToDisplayPath(menuFile)

            If Utils.StringUtils.InvariantUCase(content).IndexOf(Utils.StringUtils.InvariantUCase("left_nav"), StringComparison.InvariantCulture) > 0 Then
                Return False
            End If
        End If

        If Utils.StringUtils.InvariantUCase(pageName) = Utils.StringUtils.InvariantUCase("Kilimanjaro") OrElse _
        Utils.StringUtils.InvariantUCase(pageName) = Utils.StringUtils.InvariantUCase("McKinley") Then

            Return False
        Else
            Return True
        End If
    End Function

    Private Function IsTablelessMenu(ByVal pageName As String) As Boolean
        ' Returns True only when the menu file exists and its text contains no <table in any case;
        ' a missing file gives False.
        Dim menuFile As String = Me.ProjectPath & "\OtherComponents\Menu-" & pageName & ".html"
        If File.Exists(menuFile) Then
            Dim content As String = DesignerUtilities.ToDisplayPath(menuFile)
            If Utils.StringUtils.InvariantUCase(content).IndexOf(Utils.StringUtils.InvariantUCase("<table"), StringComparison.InvariantCulture) < 0 Then
                Return True
            End If
        End If
        Return False
    End Function

    Private Sub MigrateRedirectUrlScripts()
        ' Runs only for projects older than 2.1.3, e.g. 2.1.2 is migrated and 2.1.3 is not.
        Dim newversion As New Version(2, 1, 3)

        If (Me.ProjectVersion < newversion) Then

            Dim newGenerateFileList As ArrayList
            newGenerateFileList = New ArrayList(100)

            Me.CollectMigrationFiles(newGenerateFileList)

            ' In code-behind files ending in .SAFE.ASPX.VB or .SAFE.ASPX.CS, matched ignoring
            ' case, the ModifyRedirectUrl declaration changes from protected to public. The file
            ' is rewritten only when that declaration was found.
            For Each codeFile As String In newGenerateFileList
                Dim migFile As Boolean = False
                Dim fileContent As String = ""
                If codeFile.EndsWith(".SAFE.ASPX.VB", StringComparison.InvariantCultureIgnoreCase) Then
                    fileContent = DesignerUtilities.ToDisplayPath(codeFile)
                    If fileContent.IndexOf("Protected Overrides Sub ModifyRedirectUrl", StringComparison.InvariantCulture) >= 0 Then
                        fileContent = fileContent.Replace("Protected Overrides Sub ModifyRedirectUrl", "Public Overrides Sub ModifyRedirectUrl")
                        migFile = True
                    End If
                ElseIf codeFile.EndsWith(".SAFE.ASPX.CS", StringComparison.InvariantCultureIgnoreCase) Then
                    fileContent = DesignerUtilities.ToDisplayPath(codeFile)
                    If fileContent.IndexOf("protected override void ModifyRedirectUrl", StringComparison.InvariantCulture) >= 0 Then
                        fileContent = fileContent.Replace("protected override void ModifyRedirectUrl", "public override void ModifyRedirectUrl")
                        migFile = True
                    End If
                End If

                If migFile Then
                    Me.WriteFileText(codeFile, fileContent, False)
                    migFile = False
                    Me.LogMessage("Migrated file " & codeFile)
                End If

                Dim htmlComponent As String = Nothing
                ' An .html file, matched ignoring case, is paired with the same-named .xml beside
                ' it; html files without one get no button migration.
                If Utils.StringUtils.InvariantUCase(Path.GetExtension(codeFile)).Equals(".HTML") Then
                    htmlComponent = Path.GetDirectoryName(codeFile) & "\" & Path.GetFileNameWithoutExtension(codeFile) & ".xml"
                End If

                If htmlComponent IsNot Nothing AndAlso File.Exists(htmlComponent) Then
                    If DeferWrites Then
                        'No need of check out the xml files.  Instead trac the count of 
                        'components for which we run in to this method (number of missing attributes).
                        If Not GalvaVik.DesignerUI.Editing.MigrationHelpers.CheckIfSaveSuccess(htmlComponent, False, False, "saved") Then
                            PendingFiles.Add(htmlComponent)
                        End If

                        ' In deferred mode the component is only recorded, and the loop goes
                        ' on with the next file.
                        Continue For  'It is already checked out by now
                    End If

                    ' Outside deferred mode, the definition is loaded and its button attributes
                    ' updated. It is saved and logged only when UpdateButtonAttributes reports a
                    ' change.
                    Dim cdf As New ComponentDefinition(htmlComponent)
                    migFile = Me.UpdateButtonAttributes(cdf)
                    If migFile Then
                        cdf.PrintToFile(htmlComponent)
                        Me.LogMessage("Migrated file " & htmlComponent)
                    End If
                End If

            Next
        End If
    End Sub

#End Region

End Class

End Namespace
