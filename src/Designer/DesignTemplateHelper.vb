#Region "Imports statements"

Imports BaseClasses.Utils
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.IO

#End Region 'Imports statements

Namespace Designer

    Partial Friend Class DesignTemplateHelper

#Region "Public Constants"
        Friend Const KilimanjaroTheme As String = "Kilimanjaro"
        Friend Const NoImageFileName As String = "NoImageAvailable.gif"
        Friend Const NoImageSmallFileName As String = "NoImageAvailable.small.gif"
        ''' <summary>
        ''' Each extension is upper case, includes its dot and sits in brackets, so a lookup of "["
        ''' plus the upper-cased extension plus "]" matches only a whole extension: ".htm" becomes
        ''' "[.HTM]" and is found, while ".HT" becomes "[.HT]" and is not, because the closing
        ''' bracket must follow at once. IsPanelFile and LoadPageTemplates both look up extensions
        ''' this way, so callers must upper-case before searching.
        ''' </summary>
        Friend Const PageFileExtensions As String = "[.HTML],[.HTM],[.ASPX],[.ASCX],[.XML],[.XSL]"
        Friend Const GeneratedControlTag As String = "GEN:CONTROL"
        Friend Const ControlTag As String = "CONTROL"
        ''' <summary>
        ''' Serves both as the description key under which AddBlankTemplate stores the blank page
        ''' and as the file stem GetBlankPageTemplate loads ("Blank Page.html"); ReadTemplate's
        ''' file-name fallback for descriptions turns that file back into this exact text.
        ''' </summary>
        Friend Const BlankPageName As String = "Blank Page"

#End Region

#Region "Private variables"

        ''' <summary>
        ''' Filled once by FindPageDefinitionPath from the second child node of PageDefinitions.xml
        ''' and kept for the life of the process; ClearCaches does not reset it, so a changed
        ''' definitions file is not read again.
        ''' </summary>
        Friend Shared PageDefinitionRoot As XmlNode

        ''' <summary>
        ''' Serves only as the SyncLock target in GetThemeTemplates, which fills TemplatesByTheme
        ''' while holding it.
        ''' </summary>
        Friend Shared CacheLock As String = ""

        ' Caching themes is very costly operation (fairly big). The following hashtable is used to
        ' cache the templates of each theme.
        Friend Shared TemplatesByTheme As New Hashtable(10)

        ' The templates registered for a specific application are cached in the 
        ' following hashtable.
        Friend Shared TemplatesByDirectory As New Hashtable(10)

        Friend Shared ImageCache As New Hashtable(100)

#End Region

#Region "Cache clearing functions "

        ''' <summary>
        ''' Empties both template caches, so the next GetThemeTemplates rescans the theme folders
        ''' and every application's registered templates are dropped; PageDefinitionRoot and
        ''' ImageCache keep their contents.
        ''' </summary>
        Friend Shared Sub ClearCaches()
            ClearTemplatesByTheme()
            ClearTemplatesByDirectory()
        End Sub

        Friend Shared Sub ClearTemplatesByTheme()
            TemplatesByTheme.Clear()
        End Sub

        ''' <summary>
        ''' With this empty, AddBlankTemplate falls back to the current theme's blank page until
        ''' RegisterTemplate runs again for the application directory.
        ''' </summary>
        Friend Shared Sub ClearTemplatesByDirectory()
            TemplatesByDirectory.Clear()
        End Sub

#End Region

#Region "Template Access functions "

        ''' <summary>
        ''' Reads the file and, only when it is a recognized template, appends it to the array
        ''' stored for the current application directory and returns it; an unreadable or
        ''' unrecognized file returns Nothing and leaves the cache as it was.
        ''' </summary>
        Friend Shared Function RegisterTemplate(ByVal templatePath As String) As ButtonActionCatalog
            Dim aTemplate As ButtonActionCatalog = ReadTemplate(templatePath)

            If Not aTemplate Is Nothing AndAlso IsRecognizedTemplate(aTemplate) Then
                ' Add the new entry
                Dim application As String = StringUtils.InvariantUCase(SharedUtils.GetApplicationDirectory())
                ' The key is the InvariantUCase form of the application directory, so every lookup
                ' must use the same form, as AddBlankTemplate does; a missing key yields Nothing
                ' from the Hashtable, which the CType passes through.
                Dim templateArray As ButtonActionCatalog() = CType(TemplatesByDirectory.Item(application), ButtonActionCatalog())
                Dim templateList As ArrayList

                ' Arrays cannot grow, so the existing entries are copied into a list one larger,
                ' the new template is appended, and a new array replaces the old one. Registering
                ' the same file twice adds it twice, since nothing checks for duplicates.
                If IsNothing(templateArray) Then
                    templateList = New ArrayList(1)
                Else
                    templateList = New ArrayList(templateArray.Length + 1)
                    Dim appTemplate As ButtonActionCatalog
                    For Each appTemplate In templateArray
                        templateList.Add(appTemplate)
                    Next
                End If

                templateList.Add(aTemplate)
                ' Hashtable.Add throws on a key that is already present, so the old entry is
                ' removed first; Remove on an absent key does nothing.
                TemplatesByDirectory.Remove(application)
                ' ToArray with the element type gives a typed ButtonActionCatalog array, which the
                ' CType on the next registration relies on to read the entry back.
                templateArray = CType(templateList.ToArray(GetType(ButtonActionCatalog)), ButtonActionCatalog())

                TemplatesByDirectory.Add(application, templateArray)

                Return aTemplate
            End If

            ' Not a template
            Return Nothing
        End Function

        ''' <summary>
        ''' Double-checked caching: the first test answers repeat calls without taking the lock, and
        ''' the second, inside the lock, stops two threads that both missed from scanning twice and
        ''' from the second Add throwing on a duplicate key. Keys are upper-cased, so "Default" and
        ''' "DEFAULT" share one entry.
        ''' </summary>
        Friend Shared Function GetThemeTemplates(ByVal theme As String) As ButtonActionCatalog()
            If TemplatesByTheme.Contains(StringUtils.InvariantUCase(theme)) = True Then
                Return CType(TemplatesByTheme.Item(StringUtils.InvariantUCase(theme)), ButtonActionCatalog())
            End If

            SyncLock CacheLock
                If TemplatesByTheme.Contains(StringUtils.InvariantUCase(theme)) = True Then
                    Return CType(TemplatesByTheme.Item(StringUtils.InvariantUCase(theme)), ButtonActionCatalog())
                End If

                Dim templateList As New ArrayList(10)

                Dim currentThemePath As String = SharedUtils.GetDesignThemesPath(theme, "")
                ' A theme without its own folder returns an empty array that is not cached, so the
                ' folder is checked again on every call, and in that case the Common,
                ' page-definition and toolbox folders are not loaded either.
                If Not System.IO.Directory.Exists(currentThemePath) Then
                    Return CType(templateList.ToArray(GetType(ButtonActionCatalog)), ButtonActionCatalog())
                End If

                ' Folders are scanned in a fixed order (theme, Common, page definitions, toolbox
                ' controls) into one list; files from different folders each add their own entry,
                ' and the sort below sets the final order.
                LoadPageTemplates(theme, currentThemePath, templateList)

                Dim commonThemePath As String = SharedUtils.GetDesignThemesPath("Common", "")
                LoadPageTemplates(theme, commonThemePath, templateList)

                LoadPageTemplates(theme, DesignerUtilities.GetPageDefinitionsPath("", ""), templateList)
                LoadPageTemplates(theme, DesignerUtilities.GetToolboxControlsPath("", ""), templateList)

                ' The first template is cast to IComparer and used as the comparer for the whole
                ' list, so the order is whatever that type's comparison defines; an empty list
                ' skips the sort because it has no element to supply one.
                If templateList.Count > 0 Then
                    Dim template As ButtonActionCatalog = CType(templateList.Item(0), ButtonActionCatalog)
                    templateList.Sort(CType(template, IComparer))
                End If

                TemplatesByTheme.Add(StringUtils.InvariantUCase(theme), CType(templateList.ToArray(GetType(ButtonActionCatalog)), ButtonActionCatalog()))
            End SyncLock

            ' Read back from the cache outside the lock; the entry exists because either the first
            ' check found it or the code above just added it.
            Return CType(TemplatesByTheme.Item(StringUtils.InvariantUCase(theme)), ButtonActionCatalog())
        End Function

        ''' <summary>
        ''' Throws when the file is missing, then turns the full path into one relative to the
        ''' current theme folder and resolves it again through GetThemeTemplate, so LoadTemplate's
        ''' rules apply: an .xsl or .xml name may end up read from a different folder than the one
        ''' passed in.
        ''' </summary>
        Friend Shared Function GetTemplateFromFile(ByVal templateFilePath As String) As ButtonActionCatalog
            If Not File.Exists(templateFilePath) Then
                Throw New InvalidOperationException("The the template [" & templateFilePath & "] file does not exist.")
            End If

            Dim themeDir As String = SharedUtils.GetDesignThemesPath(CStr(AppInfoSettings.Current.GetOptionValue("Theme", Nothing)), "")
            Dim templateRelativeFilePath As String = FileUtils.GetRelativePathFromFullPath(themeDir, templateFilePath)

            Return GetThemeTemplate(templateRelativeFilePath)
        End Function

        Friend Shared Function GetThemeTemplate(ByVal templateName As String) As ButtonActionCatalog
            ' Uses the Theme option from AppInfoSettings and the theme-folder lookup (useTheme
            ' True).
            Return LoadTemplate(CStr(AppInfoSettings.Current.GetOptionValue("Theme", Nothing)), templateName, True)
        End Function

        ''' <summary>
        ''' Resolves a relative name to a full path and reads it. With useTheme, .xsl names go to
        ''' the designer's CodeGenerator\PageTemplates folder and every other name to the theme
        ''' folder, where .xml names prefer a copy in the page-definitions folder; the resolved file
        ''' must exist or InvalidOperationException is thrown. Without useTheme the name is used as
        ''' the path unchecked, and a missing file makes GetTemplate return Nothing instead.
        ''' </summary>
        Friend Shared Function LoadTemplate(ByVal theme As String, ByVal templateRelativeFilePath As String, Optional ByVal useTheme As Boolean = True) As ButtonActionCatalog
            If templateRelativeFilePath Is Nothing OrElse templateRelativeFilePath.Trim() = "" Then
                Throw New ArgumentException("The relative filename cannot be nothing or empty.")
            End If

            Dim templateFilePath As String

            If useTheme = True Then
                ' XSL templates are read from the Designer folder; all other templates
                ' are loaded from the theme folder.

                Dim templateNameSplitArray(-1) As String
                ' Split on backslashes so the last two parts (folder and file) can be taken below;
                ' the EndsWith tests that follow are case-sensitive, so ".XSL" and ".XML" names
                ' take the plain theme-folder path.
                templateNameSplitArray = templateRelativeFilePath.Split("\"c)

                If templateRelativeFilePath.EndsWith(".xsl") Then
                    If templateRelativeFilePath.Contains("\CodeGenerator\PageTemplates\") Then
                        ' A name that already contains the PageTemplates folder is cut to its last
                        ' two parts so the folder is not doubled:
                        ' "Designer\CodeGenerator\PageTemplates\Panels\Grid.xsl" becomes
                        ' "Panels\Grid.xsl".
                        templateRelativeFilePath = templateNameSplitArray.GetValue(templateNameSplitArray.Length - 2).ToString & "\" & templateNameSplitArray.GetValue(templateNameSplitArray.Length - 1).ToString
                    End If
                    templateFilePath = SharedUtils.GetDesignerPath("\CodeGenerator\PageTemplates\", templateRelativeFilePath)
                Else 'check if the file is in the theme folder
                    templateFilePath = SharedUtils.GetDesignThemesPath(theme, templateRelativeFilePath)

                    If templateRelativeFilePath.EndsWith(".xml") Then
                        ' Takes the last two parts as folder and file, so an .xml name must
                        ' contain at least one backslash: with a single part, index Length - 2 is
                        ' -1 and GetValue throws. The page-definitions copy replaces the theme
                        ' path only when that file exists.
                        Dim tempXMLPath As String = DesignerUtilities.GetPageDefinitionsPath(templateNameSplitArray.GetValue(templateNameSplitArray.Length - 2).ToString, templateNameSplitArray.GetValue(templateNameSplitArray.Length - 1).ToString)
                        If File.Exists(tempXMLPath) Then
                            'template exists here
                            templateFilePath = tempXMLPath
                        End If
                    End If
                End If
                ' Checked after resolution, so the message names the path actually tried, not the
                ' name passed in.
                If File.Exists(templateFilePath) = False Then
                    Throw New InvalidOperationException("The the template [" & templateFilePath & "] file does not exist.")
                End If
            Else
                templateFilePath = templateRelativeFilePath
            End If

            ' GetTemplate reads the file as it stands and returns Nothing only when the file
            ' cannot be read.
            Return GetTemplate(templateFilePath, theme)
        End Function

        ''' <summary>
        ''' Takes a full path, checks it exists, and reads it with the current Theme option; no
        ''' folder lookup is done.
        ''' </summary>
        Friend Shared Function GetThemeTemplateFile(ByVal templateFilePath As String) As ButtonActionCatalog
            If File.Exists(templateFilePath) = False Then
                Throw New InvalidOperationException("The the template [" & templateFilePath & "] file does not exist.")
            End If

            Return GetTemplate(templateFilePath, CStr(AppInfoSettings.Current.GetOptionValue("Theme", Nothing)))
        End Function

        ''' <summary>
        ''' The theme index keyed by description, with the "Blank Page" entry then overwritten or
        ''' added by AddBlankTemplate. GetDesignPath with Nothing returns the application directory
        ''' unchanged, so AddBlankTemplate looks under the same key RegisterTemplate used.
        ''' </summary>
        Friend Shared Function GetThemeIndex() As SortedList
            Dim templateList As SortedList = BuildThemeIndex(CStr(AppInfoSettings.Current.GetOptionValue("Theme", Nothing)))

            AddBlankTemplate(GetDesignPath(SharedUtils.GetApplicationDirectory(), Nothing), templateList)

            Return templateList
        End Function

        ''' <summary>
        ''' A SortedList of the theme's templates keyed by description; when two templates share a
        ''' description, the one earlier in the cached, sorted array is kept.
        ''' </summary>
        Friend Shared Function BuildThemeIndex(ByVal theme As String) As SortedList
            Dim templateList As New SortedList(50)
            LoadTemplates(GetThemeTemplates(theme), templateList)

            Return templateList
        End Function

#End Region

#Region "Blank Application and Blank Page related functions "

        ''' <summary>
        ''' The default theme's Page.html, resolved in that theme's folder; LoadTemplate throws when
        ''' the file is missing.
        ''' </summary>
        Friend Shared Function GetDefaultTemplate() As ButtonActionCatalog
            Return GetBlankApplicationPageTemplate(SharedUtils.GetDefaultThemeName())
        End Function

        ''' <summary>
        ''' The default theme's "Blank Page.html"; throws when the file is missing.
        ''' </summary>
        Friend Shared Function GetDefaultTemplateInfo() As ButtonActionCatalog
            Return GetBlankPageTemplate(SharedUtils.GetDefaultThemeName())
        End Function

        ''' <summary>
        ''' Every template of kind "Page" in the default theme, in the cached order.
        ''' </summary>
        Friend Shared Function GetDefaultTemplateList() As ButtonActionCatalog()
            Return GetBlankApplicationPageTemplates(SharedUtils.GetDefaultThemeName())
        End Function

        ''' <summary>
        ''' The default theme's blank page and blank panels, picked from its cached templates.
        ''' </summary>
        Friend Shared Function GetDefaultThemeTemplates() As ButtonActionCatalog()
            Return GetBlankPageTemplates(SharedUtils.GetDefaultThemeName())
        End Function

        ''' <summary>
        ''' The default theme's blank templates; GetPageTemplates is given no table-specific theme,
        ''' so a table only adds the default theme's field-supporting panels after them.
        ''' </summary>
        Friend Shared Function GetTemplatesOfKind(ByVal table As GalvaVik.Designer.Schema.TableDefinition2) As ButtonActionCatalog()
            Dim blankTemplates As ButtonActionCatalog() = GetDefaultThemeTemplates()
            Return GetPageTemplates(table, blankTemplates, Nothing)
        End Function

        ''' <summary>
        ''' Takes the page name from the last segment of a path written with either slash and drops
        ''' ".xml": "Pages/Orders/Edit.xml" gives "Edit". Replace removes every occurrence and is
        ''' case-sensitive, so "Edit.XML" keeps its extension and the lookup uses "Edit.XML".
        ''' </summary>
        Friend Shared Function GetPageDefinitionPath(ByVal pagePath As String, ByVal removePageName As Boolean) As String
            Dim normalizedPath As String = pagePath.Replace("/"c, "\"c)
            Dim pathParts As String() = normalizedPath.Split("\"c)
            Dim pageName As String = pathParts(pathParts.Length - 1).Replace(".xml", "")

            Return FindPageDefinitionPath(pageName, removePageName)
        End Function

        ''' <summary>
        ''' Loads the definitions file on first use only; XmlResolver is Nothing so no external
        ''' resource such as a DTD is fetched while loading. ChildNodes.Item(1) takes the second
        ''' top-level node, which is the root element when the file starts with an XML declaration.
        ''' </summary>
        Friend Shared Function FindPageDefinitionPath(ByVal pageName As String, ByVal removePageName As Boolean) As String
            If IsNothing(PageDefinitionRoot) = True Then

                Dim dom As XmlDocument = New XmlDocument()
                dom.XmlResolver = Nothing
                dom.Load(SharedUtils.GetDesignerPath("", "PageDefinitions.xml"))
                PageDefinitionRoot = dom.ChildNodes.Item(1)
            End If

            If removePageName Then
                ' Strips "/" plus the page name from the found path, as in "Orders/Edit" becoming
                ' "Orders"; Replace removes every such occurrence, not only the last.
                Return iGetPageTemplatePath(pageName, PageDefinitionRoot, "").Replace("/" & pageName, "")
            End If

            Return iGetPageTemplatePath(pageName, PageDefinitionRoot, "")
        End Function

        ''' <summary>
        ''' Recursive walk whose result depends on the node kind. An XMLPath node compares its inner
        ''' text with the page name, exactly and case-sensitively, and gives "/Edit" or "". A
        ''' PageDefinition node returns the first child result ending in "/Edit" with its leading
        ''' slash dropped, so "/Edit" becomes "Edit". Any other node returns the first child result
        ''' ending in "/Edit" prefixed with "/" and its own Name attribute, so a child result of
        ''' "/Edit" under Name="Orders" becomes "/Orders/Edit". The first match in document order
        ''' wins, and a node that prefixes a result must carry a Name attribute, since GetNamedItem
        ''' would otherwise give Nothing.
        ''' </summary>
        Private Shared Function iGetPageTemplatePath(ByVal pageName As String, ByVal currentNode As XmlNode, ByVal aCurrentFolder As String) As String
            ' Find the specified page name in the page definitions XML file.
            ' When the name of the page has been found, return the structure of folder names under which
            ' the page name has been found.
            If currentNode.Name = "XMLPath" Then
                If (pageName = currentNode.InnerText) Then
                    Return "/" & pageName
                Else
                    Return ""
                End If
            ElseIf currentNode.Name = "PageDefinition" Then
                Dim temp As String
                For Each XnChild As XmlNode In currentNode.ChildNodes
                    temp = iGetPageTemplatePath(pageName, XnChild, aCurrentFolder)
                    If temp.EndsWith("/" & pageName) Then
                        Return temp.Substring(1, temp.Length - 1)
                    End If
                Next
                Return ""
            End If

            Dim tempFolder As String

            For Each XnChild As XmlNode In currentNode.ChildNodes
                tempFolder = iGetPageTemplatePath(pageName, XnChild, aCurrentFolder)
                If tempFolder.EndsWith("/" & pageName) Then
                    Return "/" & currentNode.Attributes.GetNamedItem("Name").Value & tempFolder
                End If
            Next

            Return ""
        End Function

        Friend Shared Function GetDefaultPanelTemplate() As ButtonActionCatalog
            ' The default theme's "Blank Panel.html"; throws when the file is missing.
            Return GetBlankPanelTemplate(SharedUtils.GetDefaultThemeName())
        End Function

        ''' <summary>
        ''' True for a file whose extension is in PageFileExtensions; .xml files must also hold a
        ''' code customization or be a page definition. A blank name throws ArgumentException, and a
        ''' file without an extension gives "" from GetExtension, so "[]" is not found and the
        ''' answer is False.
        ''' </summary>
        Friend Shared Function IsPanelFile(ByVal panelFile As String, ByVal templatePath As String) As Boolean
            If (panelFile Is Nothing) OrElse (panelFile.Trim() = "") Then
                Throw New ArgumentException("Panel file cannot be nothing or empty string.")
            End If

            ' Check that the extension of the file is one of the following:
            '   .HTML, .HTM, .ASPX, .ASCX, .XML, .XSL
            Dim pageExtension As String = Path.GetExtension(panelFile)

            If (pageExtension Is Nothing) OrElse (PageFileExtensions.IndexOf("[" & StringUtils.InvariantUCase(pageExtension) & "]", StringComparison.InvariantCulture) < 0) Then
                Return False
            End If

            ' If the extension of the file is .xml, then check that the file is a customization
            ' or a page definition file.
            If pageExtension = ".xml" Then
                ' Reached only for a lower-case ".xml" extension, because the test above is
                ' case-sensitive; a ".XML" file passed the extension check and is accepted without
                ' these content checks. Either check alone is enough.
                If Not CodeCustomization.HasCustomization(New FileInfo(panelFile)) AndAlso Not GalvaVik.DesignerUI.PageDesignerHelpers.IsPageDefinitionFile(New FileInfo(panelFile)) Then
                    Return False
                End If
            End If

            Return True
        End Function

#End Region

#Region "Private functions "

        ''' <summary>
        ''' Finds NAME= in upperTemplateString, which must be the InvariantUCase copy of
        ''' templateString with the same length, since indexes found in one are used on the other.
        ''' The name must start before endIndex; the search for the closing quote begins one
        ''' character past the "=" so the opening quote is skipped. For text GEN:TYPE="Page" at
        ''' index i, the name is 9 characters long, the closing quote is found at i+14, and
        ''' Substring(i+9, 5) gives a quote followed by Page, which the trims reduce to Page.
        ''' Because only the name is matched upper-cased, the value keeps its own case.
        ''' </summary>
        Private Shared Function GetTagName(ByVal templateString As String, ByVal upperTemplateString As String, ByVal startIndex As Integer, ByVal endIndex As Integer, ByVal tagName As String) As String
            ' Given a string (XML's InnerXml property), find the value of the specified tag. Also, when looking
            ' for the tag, make sure that the index (in the string XML) of the tag (after the = sign) is less 
            ' than the specified index.
            Dim tagNameString As String
            ' Stays "" when startIndex is negative, when the name is missing or starts at or
            ' beyond endIndex, or when no quote follows; spaces around the "=" also prevent a
            ' match, since the search is for NAME= written together.
            Dim tagValue As String = ""

            ' Build the string that will identify the beginning of the tag
            tagNameString = StringUtils.InvariantUCase(tagName & "=")

            If startIndex > -1 Then
                ' Find the index of the tag name
                Dim tagValueIndex As Integer = upperTemplateString.IndexOf(tagNameString, startIndex, StringComparison.InvariantCulture)

                If (tagValueIndex > -1) AndAlso (tagValueIndex < endIndex) Then
                    Dim tagValueIndex2 As Integer = upperTemplateString.IndexOf("""", tagValueIndex + tagNameString.Length + 1, StringComparison.InvariantCulture)

                    ' If we find the double quote after the equal sign, then we are interested in it
                    If tagValueIndex2 > -1 Then
                        tagValue = templateString.Substring(tagValueIndex + tagNameString.Length, tagValueIndex2 - tagValueIndex - tagNameString.Length)
                        tagValue = tagValue.Trim()
                        tagValue = tagValue.Trim(""""c)
                    End If
                End If
            End If

            Return tagValue
        End Function

        ''' <summary>
        ''' Returns the text between the first "&lt;tag&gt;" and the first "&lt;/tag&gt;", matched
        ''' case-insensitively but cut from the original string: "&lt;Title&gt;Orders&lt;/Title&gt;"
        ''' gives an opening index of 0, content starting at 7 and the close at 13, so the result is
        ''' "Orders". The opening tag must be written exactly, so "&lt;Title class=...&gt;" is not
        ''' found. Nothing for either argument returns the template unchanged; a missing tag, a
        ''' close before the open, or empty content gives "".
        ''' </summary>
        Friend Shared Function ExtractElementContent(ByVal templateXMLString As String, ByVal tagName As String) As String
            If (IsNothing(templateXMLString)) OrElse (IsNothing(tagName)) Then
                Return templateXMLString
            End If

            Dim openTagName As String = "<" & tagName & ">"
            Dim closeTagName As String = "</" & tagName & ">"

            ' Look for the open tag and make sure that the close tag is after the open tag.
            If (StringUtils.InvariantUCase(templateXMLString).IndexOf(StringUtils.InvariantUCase(openTagName), StringComparison.InvariantCulture) >= 0) Then
                Dim openTagIndex As Integer = StringUtils.InvariantUCase(templateXMLString).IndexOf(StringUtils.InvariantUCase(openTagName), StringComparison.InvariantCulture)
                ' The close is searched from the start of the text, not from the opening tag, so a
                ' "</tag>" earlier in the text makes the close come first and the result "".
                Dim closeTagIndex As Integer = StringUtils.InvariantUCase(templateXMLString).IndexOf(StringUtils.InvariantUCase(closeTagName), StringComparison.InvariantCulture)

                ' Considered it a match when the beginning tag is found before the end tag
                If closeTagIndex > openTagIndex Then
                    Dim newOpenTagIndex As Integer = openTagIndex + StringUtils.InvariantUCase(openTagName).Length
                    Dim tagValueLength As Integer = closeTagIndex - newOpenTagIndex
                    If tagValueLength > 0 Then
                        Return templateXMLString.Substring(newOpenTagIndex, tagValueLength)
                    Else
                        Return ""
                    End If
                Else
                    Return ""
                End If
            Else
                Return ""
            End If
        End Function

        ''' <summary>
        ''' Sets the content of the first element named tagName. Three cases: with "&lt;tag&gt;" and
        ''' a later "&lt;/tag&gt;", the content between them is replaced, or inserted when empty;
        ''' with only "&lt;tag" (attributes or self-closing), the span up to the next "/&gt;"
        ''' becomes "&lt;tag&gt;value&lt;/tag&gt;" and its attributes are dropped; with no such tag
        ''' and a startPosition of 0 or more, a CRLF and the new element are inserted there. A
        ''' Nothing argument returns the text unchanged.
        ''' </summary>
        Friend Shared Function SetElementValue(ByVal templateXMLString As String, ByVal tagName As String, ByVal tagValue As String, Optional ByVal startPosition As Integer = -1) As String
            If (IsNothing(templateXMLString)) OrElse (IsNothing(tagName)) OrElse (IsNothing(tagValue)) Then Return templateXMLString
            Dim beginTagName As String = "<" & tagName & ">"
            Dim endTagName As String = "</" & tagName & ">"

            ' Look for the beginning tag and make sure the end tag follows the beginning tag.
            If (StringUtils.InvariantUCase(templateXMLString).IndexOf(StringUtils.InvariantUCase(beginTagName), StringComparison.InvariantCulture) >= 0) Then
                Dim beginTagIndex As Integer = StringUtils.InvariantUCase(templateXMLString).IndexOf(StringUtils.InvariantUCase(beginTagName), StringComparison.InvariantCulture)
                Dim endTagIndex As Integer = StringUtils.InvariantUCase(templateXMLString).IndexOf(StringUtils.InvariantUCase(endTagName), StringComparison.InvariantCulture)

                ' Considered it a match when the beginning tag is found before the end tag
                If endTagIndex > beginTagIndex Then
                    ' Remove the old tag value and insert the new tag
                    Dim newIndexStart As Integer = beginTagIndex + StringUtils.InvariantUCase(beginTagName).Length
                    ' Despite its name, this is the length of the old content: the close index
                    ' minus the index just after the opening tag.
                    Dim newIndexEnd As Integer = endTagIndex - newIndexStart
                    If newIndexEnd > 0 Then
                        templateXMLString = templateXMLString.Remove(newIndexStart, newIndexEnd)
                        templateXMLString = templateXMLString.Insert(newIndexStart, tagValue)
                    Else
                        templateXMLString = templateXMLString.Insert(newIndexStart, tagValue)
                    End If
                End If
            Else
                ' "<tag" is a prefix match, so for tagName "Title" it also finds "<TitleBar". For
                ' "<Title x="1"/>" starting at 3, "/>" is at 15, and the length 15 + 1 - 3 + 1 =
                ' 14 removes indexes 3 to 16, the whole tag through its ">".
                Dim strBeginTagName As String = "<" & tagName
                Dim strIndxStart As Integer = StringUtils.InvariantUCase(templateXMLString).IndexOf(StringUtils.InvariantUCase(strBeginTagName), StringComparison.InvariantCulture)
                If strIndxStart >= 0 Then
                    Dim strEndOfTagName As String = "/>"
                    Dim strIndxEnd As Integer = StringUtils.InvariantUCase(templateXMLString).IndexOf(StringUtils.InvariantUCase(strEndOfTagName), strIndxStart, StringComparison.InvariantCulture)
                    If strIndxEnd > strIndxStart Then
                        Dim strNewTag As String = beginTagName & tagValue & endTagName
                        Dim strIndxLength As Integer = strIndxEnd + 1 - strIndxStart + 1
                        templateXMLString = templateXMLString.Remove(strIndxStart, strIndxLength)
                        templateXMLString = templateXMLString.Insert(strIndxStart, strNewTag)
                    End If
                ElseIf startPosition >= 0 Then
                    ' The tag is missing; insert it at the caller's start position.
                    Dim newTag As String = vbCrLf & beginTagName & tagValue & endTagName
                    templateXMLString = templateXMLString.Insert(startPosition, newTag)
                End If
            End If

            Return templateXMLString
        End Function

        ''' <summary>
        ''' Matches "&lt;", optional spaces, the tag name, any attributes, "&gt;", then anything up
        ''' to the last matching close tag, because [\w\W]* is greedy; the content is the text
        ''' between the match's first "&gt;" and its last "&lt;". For &lt;td
        ''' class="x"&gt;Hi&lt;/td&gt;, the first "&gt;" is at 13 and the last "&lt;" at 16, so the
        ''' result is "Hi". Over "&lt;td&gt;a&lt;/td&gt;&lt;td&gt;b&lt;/td&gt;" the result is
        ''' "a&lt;/td&gt;&lt;td&gt;b". tagName is inserted into the pattern without escaping, and a
        ''' longer name with the same start (such as "&lt;tdx&gt;") also matches. Empty content
        ''' gives "".
        ''' </summary>
        Friend Shared Function GetElementInnerText(ByVal templateValue As String, ByVal tagName As String) As String
            If (IsNothing(templateValue)) OrElse (IsNothing(tagName)) OrElse templateValue.Equals("") OrElse tagName.Equals("") Then
                Return ""
            End If
            Dim regexString As String = _
            "<[\s]*" & tagName & _
            "[^>]*>[\w\W]*<[\s]*/[\s]*" & tagName & "[\s]*>"

            Dim regularExp As Regex = _
              New Regex(regexString, _
            RegexOptions.IgnoreCase _
              Or RegexOptions.Multiline _
              Or RegexOptions.CultureInvariant)

            If regularExp.IsMatch(templateValue) Then
                Dim firstGroupExpression As String = regularExp.Match(templateValue).Value
                Dim startIndex As Integer = -1
                Dim length As Integer = -1
                startIndex = StringUtils.InvariantUCase(firstGroupExpression).IndexOf(StringUtils.InvariantUCase(">"), StringComparison.InvariantCulture) + 1
                length = StringUtils.InvariantUCase(firstGroupExpression).LastIndexOf(StringUtils.InvariantUCase("<"), StringComparison.InvariantCulture) - startIndex
                If ((startIndex >= 0) AndAlso (length > 0)) Then
                    Return firstGroupExpression.Substring(startIndex, length)
                End If
            Else
                Return ""
            End If
            Return ""
        End Function

        ''' <summary>
        ''' Replaces the content of a paired element, or turns a self-closing "&lt;tag .../&gt;"
        ''' into a paired one that keeps its attributes. Unlike SetElementValue, a Nothing or empty
        ''' template or tag name returns "" rather than the input, and a Nothing tagValue makes
        ''' String.Insert throw when a match is found.
        ''' </summary>
        Friend Shared Function ReplaceElementContent(ByVal templateValue As String, ByVal tagName As String, ByVal tagValue As String) As String
            If (IsNothing(templateValue)) OrElse (IsNothing(tagName)) OrElse templateValue.Equals("") OrElse tagName.Equals("") Then
                Return ""
            End If
            Dim regexString As String = _
            "<[\s]*" & tagName & _
            "[^>]*>[\w\W]*<[\s]*/[\s]*" & tagName & "[\s]*>"
            Dim regularExp As Regex = _
              New Regex(regexString, _
            RegexOptions.IgnoreCase _
              Or RegexOptions.Multiline _
              Or RegexOptions.CultureInvariant)
            Dim strTmp As String

            ' Look for an open and close tag
            strTmp = templateValue

            ' Uses the same greedy pattern as GetElementInnerText, so the span runs from the first
            ' opening tag to the last close. An element with empty content has length 0 and is
            ' left unchanged.
            If regularExp.IsMatch(templateValue) Then
                Dim firstGroupExpression As String = regularExp.Match(templateValue).Value
                Dim startIndex As Integer = -1
                Dim length As Integer = -1
                startIndex = StringUtils.InvariantUCase(firstGroupExpression).IndexOf(StringUtils.InvariantUCase(">"), StringComparison.InvariantCulture) + 1
                length = StringUtils.InvariantUCase(firstGroupExpression).LastIndexOf(StringUtils.InvariantUCase("<"), StringComparison.InvariantCulture) - startIndex

                ' Remove the old tag value and insert the new tag
                If ((startIndex >= 0) AndAlso (length > 0)) Then
                    firstGroupExpression = firstGroupExpression.Remove(startIndex, length)
                    firstGroupExpression = firstGroupExpression.Insert(startIndex, tagValue)
                    ' The rebuilt text is used as a Regex replacement pattern, so each "$" is
                    ' doubled to keep it literal.
                    strTmp = regularExp.Replace(templateValue, firstGroupExpression.Replace("$", "$$"))
                End If
            Else
                ' Look for a replaceable tag
                ' This regular expression finds the start tag name followed by any characters
                ' not equal to a "/" or ">" and ending with a "/>".
                regexString = "<[\s]*" & tagName & _
                "[^/>]*/>"
                regularExp = New Regex(regexString, _
                RegexOptions.IgnoreCase _
                  Or RegexOptions.Multiline _
                  Or RegexOptions.CultureInvariant)
                If regularExp.IsMatch(templateValue) Then
                    Dim firstGroupExpression As String = regularExp.Match(templateValue).Value
                    Dim tagEndingName As String = ">" & tagValue & "</" & tagName & ">"
                    Dim startIndex As Integer = -1
                    Dim length As Integer = -1
                    ' The pattern excludes slashes before "/>", so the last "/" in the match is
                    ' always the one of "/>" and length is 2: <Title x="1"/> becomes <Title
                    ' x="1">value</Title>.
                    startIndex = StringUtils.InvariantUCase(firstGroupExpression).LastIndexOf(StringUtils.InvariantUCase("/"), StringComparison.InvariantCulture)
                    length = firstGroupExpression.Length - startIndex
                    If ((startIndex >= 0) AndAlso (length > 0)) Then
                        firstGroupExpression = firstGroupExpression.Remove(startIndex, length)
                        firstGroupExpression = firstGroupExpression & tagEndingName
                        ' As in the paired branch, "$" is doubled so the rebuilt tag stays literal
                        ' when used as the replacement, and every match of the pattern is replaced
                        ' by the same text.
                        strTmp = regularExp.Replace(templateValue, firstGroupExpression.Replace("$", "$$"))
                    End If
                End If
            End If
            Return strTmp
        End Function

        ''' <summary>
        ''' Removes name="value" from the first "&lt;tag": for &lt;img src="a.gif" alt="x"/&gt; with
        ''' "img" and "alt", the result is &lt;img src="a.gif" /&gt;, with the spaces around the
        ''' removed text left in place. A Nothing or empty argument returns the text unchanged.
        ''' GetAttributeValue and SetAttributeValue locate the tag the same way.
        ''' </summary>
        Friend Shared Function ClearAttributeValue(ByVal templateValue As String, ByVal tagName As String, ByVal attributeName As String) As String
            If templateValue Is Nothing OrElse tagName Is Nothing OrElse attributeName Is Nothing Then
                Return templateValue
            End If
            If tagName = "" OrElse attributeName = "" Then
                Return templateValue
            End If

            Dim beginTagName As String = "<" & tagName
            Dim tagNameIndex As Integer = StringUtils.InvariantUCase(templateValue).IndexOf(StringUtils.InvariantUCase(beginTagName), StringComparison.InvariantCulture)

            If tagNameIndex >= 0 Then
                Dim strForwardSlashGreaterThan As String = "/>"
                Dim strOpeningBeginEndNames As String = "></" & tagName
                Dim tagEndIndex As Integer = 0
                Dim forwardSlashGreaterIndex As Integer = StringUtils.InvariantUCase(templateValue).IndexOf(StringUtils.InvariantUCase(strForwardSlashGreaterThan), tagNameIndex, StringComparison.InvariantCulture)
                Dim beginEndNamesIndex As Integer = StringUtils.InvariantUCase(templateValue).IndexOf(StringUtils.InvariantUCase(strOpeningBeginEndNames), tagNameIndex, StringComparison.InvariantCulture)

                ' The tag ends at whichever comes first of "/>" and "></tag", each searched from
                ' the tag's start; a missing one (-1) gives way to the other. An element with
                ' content has no "></tag" right after its opening, so with no "/>" later in the
                ' text both are -1 and nothing changes.
                If forwardSlashGreaterIndex < 0 Then
                    tagEndIndex = beginEndNamesIndex
                ElseIf beginEndNamesIndex < 0 Then
                    tagEndIndex = forwardSlashGreaterIndex
                ElseIf forwardSlashGreaterIndex < beginEndNamesIndex Then
                    tagEndIndex = forwardSlashGreaterIndex
                Else
                    tagEndIndex = beginEndNamesIndex
                End If

                If tagEndIndex > tagNameIndex Then
                    ' The search window holds tagEnd - tagStart + 2 characters from the tag's
                    ' start, so it ends one character past the start of the end marker. The
                    ' attribute name is matched as plain text anywhere inside it, tag name
                    ' included, so a short name can match inside a longer word.
                    Dim doubleQouteStartIndex2 As Integer = tagEndIndex + 1 - tagNameIndex + 1
                    Dim strDoubleQoute As String = """"
                    Dim doubleQouteStartIndex As Integer = StringUtils.InvariantUCase(templateValue).IndexOf(StringUtils.InvariantUCase(attributeName), tagNameIndex, doubleQouteStartIndex2, StringComparison.InvariantCulture)
                    If doubleQouteStartIndex > 0 Then
                        Dim ctr As Integer = 0
                        Dim eofCompare As Boolean = False
                        Dim doubleQouteEndtIndex As Integer = doubleQouteStartIndex
                        ' Scans from the start of the name until the second double quote, so the
                        ' span covers name="value" through the closing quote; when fewer than two
                        ' quotes remain before the end of the text, the loop stops without setting
                        ' eofCompare and nothing is removed.
                        While eofCompare = False AndAlso doubleQouteEndtIndex < templateValue.Length
                            Dim val As String = templateValue.Substring(doubleQouteEndtIndex, 1)
                            If StringUtils.InvariantUCase(val).Equals(StringUtils.InvariantUCase(strDoubleQoute)) Then
                                ctr = ctr + 1
                            End If
                            If ctr > 1 Then
                                eofCompare = True
                            Else
                                doubleQouteEndtIndex = doubleQouteEndtIndex + 1
                            End If
                        End While
                        If eofCompare = True Then
                            Dim strLength As Integer = doubleQouteEndtIndex + 1 - doubleQouteStartIndex
                            Dim strNewVal As String = ""
                            templateValue = templateValue.Remove(doubleQouteStartIndex, strLength)
                            templateValue = templateValue.Insert(doubleQouteStartIndex, strNewVal)
                        End If
                    End If
                End If
            End If
            Return templateValue
        End Function

        ''' <summary>
        ''' Locates the tag and the name="value" span as ClearAttributeValue does, then returns the
        ''' text between the span's first and last quote: in src="a.gif" the quotes are at 4 and 10,
        ''' so Substring(5, 5) gives "a.gif". Every miss, a Nothing or empty argument, and an empty
        ''' value all give "".
        ''' </summary>
        Friend Shared Function GetAttributeValue(ByVal templateValue As String, ByVal tagName As String, ByVal attributeName As String) As String
            If (templateValue Is Nothing) OrElse (tagName Is Nothing) OrElse (attributeName Is Nothing) Then
                Return ""
            End If
            If tagName = "" OrElse attributeName = "" Then
                Return ""
            End If
            Dim strTagVal As String = ""
            Dim beginTagName As String = "<" & tagName
            Dim tagNameIndex As Integer = StringUtils.InvariantUCase(templateValue).IndexOf(StringUtils.InvariantUCase(beginTagName), StringComparison.InvariantCulture)

            If tagNameIndex >= 0 Then
                Dim strForwardSlashGreaterThan As String = "/>"
                Dim strOpeningBeginEndNames As String = "></" & tagName
                Dim tagEndIndex As Integer = 0
                Dim forwardSlashGreaterIndex As Integer = StringUtils.InvariantUCase(templateValue).IndexOf(StringUtils.InvariantUCase(strForwardSlashGreaterThan), tagNameIndex, StringComparison.InvariantCulture)
                Dim beginEndNamesIndex As Integer = StringUtils.InvariantUCase(templateValue).IndexOf(StringUtils.InvariantUCase(strOpeningBeginEndNames), tagNameIndex, StringComparison.InvariantCulture)

                If forwardSlashGreaterIndex < 0 Then
                    tagEndIndex = beginEndNamesIndex
                ElseIf beginEndNamesIndex < 0 Then
                    tagEndIndex = forwardSlashGreaterIndex
                ElseIf forwardSlashGreaterIndex < beginEndNamesIndex Then
                    tagEndIndex = forwardSlashGreaterIndex
                Else
                    tagEndIndex = beginEndNamesIndex
                End If
                If tagEndIndex > tagNameIndex Then
                    Dim doubleQouteStartIndex2 As Integer = tagEndIndex + 1 - tagNameIndex + 1
                    Dim strDoubleQoute As String = """"
                    Dim doubleQouteStartIndex As Integer = StringUtils.InvariantUCase(templateValue).IndexOf(StringUtils.InvariantUCase(attributeName), tagNameIndex, doubleQouteStartIndex2, StringComparison.InvariantCulture)
                    If doubleQouteStartIndex > 0 Then
                        Dim counter As Integer = 0
                        Dim eofCompare As Boolean = False
                        Dim doubleQouteEndtIndex As Integer = doubleQouteStartIndex
                        While eofCompare = False AndAlso doubleQouteEndtIndex < templateValue.Length
                            Dim val As String = templateValue.Substring(doubleQouteEndtIndex, 1)
                            If StringUtils.InvariantUCase(val).Equals(StringUtils.InvariantUCase(strDoubleQoute)) Then
                                counter = counter + 1
                            End If
                            If counter > 1 Then
                                eofCompare = True
                            Else
                                doubleQouteEndtIndex = doubleQouteEndtIndex + 1
                            End If
                        End While
                        If eofCompare = True Then
                            Dim strLength As Integer = doubleQouteEndtIndex + 1 - doubleQouteStartIndex
                            Dim strDefaultVal As String = ""
                            strDefaultVal = templateValue.Substring(doubleQouteStartIndex, strLength)
                            Dim dpqIndx As Integer = strDefaultVal.IndexOf(strDoubleQoute, StringComparison.InvariantCulture)
                            Dim l_dpqIndx As Integer = strDefaultVal.LastIndexOf(strDoubleQoute, StringComparison.InvariantCulture)
                            ' The span starts with the name, so the first quote is never at index
                            ' 0; the value needs a second quote after it and at least one
                            ' character between them.
                            If dpqIndx > 0 Then
                                If l_dpqIndx > dpqIndx Then
                                    Dim strpStartIndex As Integer = dpqIndx + 1
                                    Dim strpLength As Integer = l_dpqIndx - dpqIndx - 1
                                    If strpLength > 0 Then
                                        strTagVal = strDefaultVal.Substring(strpStartIndex, strpLength)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            Return strTagVal
        End Function

        ''' <summary>
        ''' Sets tagKey="tagValue" on the first "&lt;tag". An existing name="value" span is
        ''' replaced, written with tagKey as passed; otherwise the pair, padded with a space on each
        ''' side, is inserted at the end marker. For &lt;img src="a.gif"/&gt; and "alt", "/&gt;" is
        ''' at 16, giving &lt;img src="a.gif" alt="x" /&gt;; for "&lt;td&gt;&lt;/td&gt;" the insert
        ''' goes at the "&gt;" at 3, giving &lt;td alt="x" &gt;&lt;/td&gt;. A Nothing argument or an
        ''' empty tag name or key returns the text unchanged.
        ''' </summary>
        Friend Shared Function SetAttributeValue(ByVal templateValue As String, ByVal tagName As String, ByVal tagKey As String, ByVal tagValue As String) As String
            If templateValue Is Nothing Then Return templateValue
            If (tagName Is Nothing) OrElse (tagKey Is Nothing) OrElse (tagValue Is Nothing) Then Return templateValue
            If tagName = "" OrElse tagKey = "" Then Return templateValue

            ' Look for an open/close tag.
            Dim beginTagName As String = "<" & tagName
            Dim beginTagIndex As Integer = StringUtils.InvariantUCase(templateValue).IndexOf(StringUtils.InvariantUCase(beginTagName), StringComparison.InvariantCulture)
            If beginTagIndex >= 0 Then
                Dim forwardSlashGreaterThan As String = "/>"
                Dim closeTagName As String = "></" & tagName

                Dim temp As Integer = 0

                Dim forwardSlashGreaterIndex As Integer = StringUtils.InvariantUCase(templateValue).IndexOf(StringUtils.InvariantUCase(forwardSlashGreaterThan), beginTagIndex, StringComparison.InvariantCulture)
                Dim closeTagNameIndex As Integer = StringUtils.InvariantUCase(templateValue).IndexOf(StringUtils.InvariantUCase(closeTagName), beginTagIndex, StringComparison.InvariantCulture)

                If forwardSlashGreaterIndex < 0 Then
                    temp = closeTagNameIndex
                ElseIf closeTagNameIndex < 0 Then
                    temp = forwardSlashGreaterIndex
                ElseIf forwardSlashGreaterIndex < closeTagNameIndex Then
                    temp = forwardSlashGreaterIndex
                Else
                    temp = closeTagNameIndex
                End If

                ' temp is -1 when neither "/>" nor "></tag" follows the tag, and the text then
                ' comes back unchanged.
                If temp > beginTagIndex Then
                    Dim diff2 As Integer = temp + 1 - beginTagIndex + 1
                    Dim doubleQoute As String = """"
                    Dim doubleQouteStartIndex As Integer = StringUtils.InvariantUCase(templateValue).IndexOf(StringUtils.InvariantUCase(tagKey), beginTagIndex, diff2, StringComparison.InvariantCulture)
                    If doubleQouteStartIndex > 0 Then
                        Dim ctr As Integer = 0

                        Dim eofCompare As Boolean = False
                        Dim doubleQouteEndtIndex As Integer = doubleQouteStartIndex
                        While eofCompare = False AndAlso doubleQouteEndtIndex < templateValue.Length
                            Dim val As String = templateValue.Substring(doubleQouteEndtIndex, 1)

                            If StringUtils.InvariantUCase(val).Equals(StringUtils.InvariantUCase(doubleQoute)) Then
                                ctr = ctr + 1
                            End If

                            If ctr > 1 Then
                                eofCompare = True
                            Else
                                doubleQouteEndtIndex = doubleQouteEndtIndex + 1
                            End If
                        End While


                        If eofCompare = True Then
                            Dim repDiff As Integer = doubleQouteEndtIndex + 1 - doubleQouteStartIndex

                            Dim newTagName As String = String.Concat(tagKey, "=", doubleQoute, tagValue, doubleQoute)

                            templateValue = templateValue.Remove(doubleQouteStartIndex, repDiff)
                            templateValue = templateValue.Insert(doubleQouteStartIndex, newTagName)
                        End If
                    Else
                        Dim newTagName As String = String.Concat(" ", tagKey, "=", doubleQoute, tagValue, doubleQoute, " ")
                        templateValue = templateValue.Insert(temp, newTagName)
                    End If
                End If
            End If
            Return templateValue
        End Function

        ''' <summary>
        ''' True only for an existing .html or .htm file that has a file of the same base name with
        ''' ".xml" in its own folder and whose path has at least two backslashes after its fourth
        ''' character. A blank or missing path throws ArgumentNullException, with the message passed
        ''' as the parameter name.
        ''' </summary>
        Friend Shared Function HasCompanionXml(ByVal componentFilePath As String) As Boolean
            If (componentFilePath Is Nothing) OrElse (componentFilePath.Trim() = "") Then Throw New ArgumentNullException("The component file path cannot be nothing.")
            If Not File.Exists(componentFilePath) Then Throw New ArgumentNullException("The component file [" & componentFilePath & "] does not exist.")

            ' The component path must contain at least two folder separators after the fourth character
            If componentFilePath.IndexOf("\", 4, StringComparison.InvariantCulture) = componentFilePath.LastIndexOf("\", StringComparison.InvariantCulture) Then
                Return False
            End If

            ' Check that the extension of the file is either .HTML or .HTM
            Dim fileExtension As String = Path.GetExtension(componentFilePath)
            ' Upper-cases the bracketed extension and looks it up in the bracket list, so ".htm"
            ' and ".HTML" both pass; a file without an extension gives "[]", which is not found.
            If "[.HTML][.HTM]".IndexOf(StringUtils.InvariantUCase("[" & fileExtension & "]"), StringComparison.InvariantCulture) < 0 Then
                Return False
            End If

            ' Check that the file has a companion XML file
            Dim xmlFile As String = Path.GetDirectoryName(componentFilePath) & "\" & Path.GetFileNameWithoutExtension(componentFilePath) & ".xml"
            If Not File.Exists(xmlFile) Then
                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' The template's preview image, falling back to the shared no-image thumbnail, or Nothing
        ''' when neither file exists or the name is blank. Image.FromFile keeps the file open until
        ''' the image is disposed, so the caller owns the returned Image and should dispose it.
        ''' </summary>
        Friend Shared Function LoadPreviewImage(ByVal templateFile As String, Optional ByVal theme As String = "") As Image
            If (templateFile Is Nothing) OrElse (templateFile.Trim() = "") Then
                Return Nothing
            End If

            Dim normalThemeFilePath As String
            ' A blank theme is passed on as "", which makes GetThumbnailPath use the current Theme
            ' option for .xml and .xsl files.
            If (theme Is Nothing) OrElse (theme.Trim() = "") Then
                normalThemeFilePath = GetThumbnailPath(templateFile, "")
            Else
                normalThemeFilePath = GetThumbnailPath(templateFile, theme)
            End If

            If File.Exists(normalThemeFilePath) Then
                Return Image.FromFile(normalThemeFilePath)
            End If

            Dim noImageThumbnailPath As String = SharedUtils.GetNoImageThumbnailPath()
            If File.Exists(noImageThumbnailPath) Then
                Return Image.FromFile(noImageThumbnailPath)
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Prefers the prepared ".small.gif" thumbnail; otherwise it halves the full thumbnail. The
        ''' Using block disposes the source image once GetThumbnailImage has made a separate new
        ''' image, so the returned image does not hold the file open. CInt rounds halves to even, so
        ''' a width of 75 gives 38 and a width of 120 gives 60.
        ''' </summary>
        Friend Shared Function LoadThumbnailImage(ByVal templateFile As String) As Image
            Dim normalThemeFilePath As String = GetSmallThumbnailPath(templateFile)

            If File.Exists(normalThemeFilePath) Then
                Return Image.FromFile(normalThemeFilePath)
            End If

            normalThemeFilePath = GetThumbnailPath(templateFile, "")
            If File.Exists(normalThemeFilePath) Then
                Using thumbnailImage As Image = Image.FromFile(normalThemeFilePath)
                    ' GetThumbnailImage takes an abort callback and callback data, which are
                    ' passed as Nothing and IntPtr.Zero here.
                    Return thumbnailImage.GetThumbnailImage(CInt(thumbnailImage.Width / 2), CInt(thumbnailImage.Height / 2), Nothing, System.IntPtr.Zero)
                End Using
            End If

            Return Nothing
        End Function

#End Region

#Region "Template type functions "

        ''' <summary>
        ''' These predicates compare the InvariantUCase forms of both sides, so each is an exact
        ''' match that ignores case; "add one record" is recognized, "Add One Record " with a
        ''' trailing space is not. IsPage also decides in ReadTemplate whether a file becomes a
        ''' PageTemplate.
        ''' </summary>
        Friend Shared Function IsOneRecordPanel(ByVal panelType As String) As Boolean
            If StringUtils.InvariantUCase(panelType).Equals(StringUtils.InvariantUCase("Add One Record")) _
                OrElse StringUtils.InvariantUCase(panelType).Equals(StringUtils.InvariantUCase("Edit One Record")) _
                OrElse StringUtils.InvariantUCase(panelType).Equals(StringUtils.InvariantUCase("Show One Record")) Then
                Return True
            End If
            Return False
        End Function

        Friend Shared Function IsMultipleRecordsPanel(ByVal panelType As String) As Boolean
            If StringUtils.InvariantUCase(panelType).Equals(StringUtils.InvariantUCase("Edit Multiple Records")) _
                OrElse StringUtils.InvariantUCase(panelType).Equals(StringUtils.InvariantUCase("Show Multiple Records")) Then
                Return True
            End If
            Return False
        End Function

        Friend Shared Function IsBlankPanel(ByVal panelType As String) As Boolean
            If StringUtils.InvariantUCase(panelType).Equals(StringUtils.InvariantUCase("Blank Panel")) Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Covers only the kinds that accept input: the two one-record forms Add and Edit plus Edit
        ''' Multiple Records; the Show kinds are excluded.
        ''' </summary>
        Friend Shared Function IsEditablePanel(ByVal panelType As String) As Boolean
            If StringUtils.InvariantUCase(panelType).Equals(StringUtils.InvariantUCase("Add One Record")) _
                OrElse StringUtils.InvariantUCase(panelType).Equals(StringUtils.InvariantUCase("Edit One Record")) _
                OrElse StringUtils.InvariantUCase(panelType).Equals(StringUtils.InvariantUCase("Edit Multiple Records")) Then
                Return True
            End If
            Return False
        End Function

        Friend Shared Function IsInformationDisplay(ByVal panelType As String) As Boolean
            If StringUtils.InvariantUCase(panelType).Equals(StringUtils.InvariantUCase("Information Display")) Then
                Return True
            End If
            Return False
        End Function

        Friend Shared Function IsPage(ByVal panelType As String) As Boolean
            If StringUtils.InvariantUCase(panelType).Equals(StringUtils.InvariantUCase("Page")) Then
                Return True
            End If
            Return False
        End Function

        Friend Shared Function IsMenu(ByVal panelType As String) As Boolean
            If StringUtils.InvariantUCase(panelType).Equals(StringUtils.InvariantUCase("Menu")) Then
                Return True
            End If
            Return False
        End Function

        Friend Shared Function IsMultiLevelMenu(ByVal panelType As String) As Boolean
            If StringUtils.InvariantUCase(panelType).Equals(StringUtils.InvariantUCase("MultiLevelMenu")) Then
                Return True
            End If
            Return False
        End Function

        Friend Shared Function IsHeader(ByVal panelType As String) As Boolean
            If StringUtils.InvariantUCase(panelType).Equals(StringUtils.InvariantUCase("Header")) Then
                Return True
            End If
            Return False
        End Function

        Friend Shared Function IsFooter(ByVal panelType As String) As Boolean
            If StringUtils.InvariantUCase(panelType).Equals(StringUtils.InvariantUCase("Footer")) Then
                Return True
            End If
            Return False
        End Function

        Friend Shared Function IsSignInOrOut(ByVal panelType As String) As Boolean
            If StringUtils.InvariantUCase(panelType).Equals(StringUtils.InvariantUCase("Sign In")) _
                OrElse StringUtils.InvariantUCase(panelType).Equals(StringUtils.InvariantUCase("Sign Out")) Then
                Return True
            End If
            Return False
        End Function

        Friend Shared Function IsMultipleTemplates(ByVal panelType As String) As Boolean
            If StringUtils.InvariantUCase(panelType).Equals(StringUtils.InvariantUCase("Multiple Templates")) Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Or evaluates both menu comparisons, unlike OrElse; the orientation must also be
        ''' "Horizontal" in any case.
        ''' </summary>
        Friend Shared Function IsHorizontalMenu(ByVal panelType As String, ByVal orientation As String) As Boolean
            If (StringUtils.InvariantUCase(panelType).Equals(StringUtils.InvariantUCase("Menu")) Or StringUtils.InvariantUCase(panelType).Equals(StringUtils.InvariantUCase("MultiLevelMenu"))) _
                AndAlso StringUtils.InvariantUCase(orientation).Equals(StringUtils.InvariantUCase("Horizontal")) Then
                Return True
            End If
            Return False
        End Function

#End Region

#Region "Thumbnail functions "

        ''' <summary>
        ''' Defaults to a Thumbnails folder beside the template with the same base name and ".gif".
        ''' For lower-case .xsl and .xml names, it first tries the theme's copy in
        ''' &lt;theme&gt;\&lt;parent folder&gt;\Thumbnails, using the given theme or else the Theme
        ''' option, or the Common theme when the parent folder is named exactly "Panels";
        ''' "X\Panels\Grid.xsl" is looked up as the Common theme's Panels\Thumbnails\Grid.gif. That
        ''' copy is returned only when it exists.
        ''' </summary>
        Friend Shared Function GetThumbnailPath(ByVal templateFile As String, Optional ByVal theme As String = "") As String
            Dim thumbnailPath As String = Path.GetDirectoryName(templateFile) & "\Thumbnails\" & Path.GetFileNameWithoutExtension(templateFile) & ".gif"
            Dim themeName As String
            Dim pathParts As String()
            Dim themeThumbnailPath As String
            Dim currentTheme As String
            Dim currentThemeThumbnailPath As String

            If templateFile <> "" Then
                If templateFile.EndsWith(".xsl") OrElse templateFile.EndsWith(".xml") Then
                    ' The parent folder is the second-to-last part, so these names must contain a
                    ' backslash, or GetValue(-1) throws.
                    pathParts = templateFile.Split("\"c)
                    If (theme Is Nothing) OrElse (theme.Trim() = "") Then
                        themeName = CStr(AppInfoSettings.Current.GetOptionValue("Theme", Nothing))
                    Else
                        themeName = theme
                    End If
                    If pathParts.GetValue(pathParts.Length - 2).Equals("Panels") Then
                        themeName = "Common"
                    End If
                    themeThumbnailPath = SharedUtils.GetDesignThemesPath(themeName, CStr(pathParts.GetValue(pathParts.Length - 2))) & "\Thumbnails\" & Path.GetFileNameWithoutExtension(templateFile) & ".gif"
                    If File.Exists(themeThumbnailPath) Then
                        Return themeThumbnailPath
                    End If
                End If
            End If

            ' For lower-case .html files whose default thumbnail is missing, the current theme's
            ' path built from the file's folder is returned without checking that it exists, and
            ' the theme argument does not apply here.
            If Not File.Exists(thumbnailPath) AndAlso templateFile <> "" AndAlso templateFile.EndsWith(".html") Then
                currentTheme = CStr(AppInfoSettings.Current.GetOptionValue("Theme", Nothing))
                currentThemeThumbnailPath = SharedUtils.GetDesignThemesPath(currentTheme, Path.GetDirectoryName(templateFile)) & "\Thumbnails\" & Path.GetFileNameWithoutExtension(templateFile) & ".gif"
                Return currentThemeThumbnailPath
            End If

            Return thumbnailPath
        End Function

        ''' <summary>
        ''' The ".small.gif" counterpart of GetThumbnailPath's .xsl/.xml lookup, always using the
        ''' current Theme option (Common for a "Panels" parent). It has no .html fallback, so a
        ''' missing theme copy returns the path beside the template.
        ''' </summary>
        Friend Shared Function GetSmallThumbnailPath(ByVal templateFile As String) As String
            Dim thumbnailPath As String = Path.GetDirectoryName(templateFile) & "\Thumbnails\" & Path.GetFileNameWithoutExtension(templateFile) & ".small.gif"

            If templateFile <> "" Then
                If templateFile.EndsWith(".xsl") OrElse templateFile.EndsWith(".xml") Then
                    Dim themeName As String
                    Dim pathParts As String()
                    Dim themeThumbnailPath As String
                    pathParts = templateFile.Split("\"c)
                    themeName = CStr(AppInfoSettings.Current.GetOptionValue("Theme", Nothing))
                    If pathParts.GetValue(pathParts.Length - 2).Equals("Panels") Then
                        themeName = "Common"
                    End If
                    themeThumbnailPath = SharedUtils.GetDesignThemesPath(themeName, CStr(pathParts.GetValue(pathParts.Length - 2))) & "\Thumbnails\" & Path.GetFileNameWithoutExtension(templateFile) & ".small.gif"
                    If File.Exists(themeThumbnailPath) Then
                        Return themeThumbnailPath
                    End If
                End If
            End If

            Return thumbnailPath
        End Function

        Friend Shared Function GetDefaultButtonImages() As String()
            Return GetButtonImagePaths(SharedUtils.GetDefaultThemeName())
        End Function

        ''' <summary>
        ''' Full paths of the files in the theme's Thumbnails folder (not its sub-folders) whose
        ''' names start with "BUTTON" in any case; the match upper-cases the name, but the paths are
        ''' returned as found. A missing folder gives an empty array.
        ''' </summary>
        Friend Shared Function GetButtonImagePaths(ByVal theme As String) As String()
            Dim stringButtons As New ArrayList()

            Dim buttonsPath As String = SharedUtils.GetDesignThemesPath(theme, "Thumbnails")
            If System.IO.Directory.Exists(buttonsPath) Then
                Dim files() As String = System.IO.Directory.GetFiles(buttonsPath)
                Dim buttonFile As String
                For Each buttonFile In files
                    If System.IO.Path.GetFileName(StringUtils.InvariantUCase(buttonFile)).StartsWith("BUTTON") Then
                        stringButtons.Add(buttonFile)
                    End If
                Next
            End If

            Return CType(stringButtons.ToArray(GetType(String)), String())
        End Function

#End Region

#Region "Template reading and blank templates "

        ''' <summary>The attribute of a template file's first element naming its kind ("Page", "Show One Record" …).</summary>
        Friend Const TemplateTypeAttribute As String = "GEN:TYPE"
        ''' <summary>The attribute naming the template as the lists show it; the file name when absent.</summary>
        Friend Const TemplateDescriptionAttribute As String = "GEN:DESCRIPTION"

        ''' <summary>
        ''' Resolved by LoadTemplate in the theme folder, since GetBlankApplicationPageTemplate
        ''' leaves useTheme at True.
        ''' </summary>
        Friend Const ApplicationPageFileName As String = "Page.html"
        ''' <summary>
        ''' The stem of the blank panel file; IsBlankPanel compares panel kinds against the same
        ''' text, written as its own literal.
        ''' </summary>
        Friend Const BlankPanelName As String = "Blank Panel"

        ''' <summary>
        ''' Reads a template file: a PageTemplate when its kind is "Page", else a PanelTemplate of
        ''' its kind. Nothing when the file is missing or cannot be read.
        ''' </summary>
        Friend Shared Function ReadTemplate(ByVal templatePath As String) As ButtonActionCatalog
            ' Nothing for a Nothing path or a file that does not exist.
            If templatePath Is Nothing OrElse Not File.Exists(templatePath) Then Return Nothing

            Dim text As String
            ' Only I/O and access failures are turned into Nothing; any other exception reaches
            ' the caller.
            Try
                text = File.ReadAllText(templatePath)
            Catch ex As IOException
                Return Nothing
            Catch ex As UnauthorizedAccessException
                Return Nothing
            End Try

            Dim upperText As String = StringUtils.InvariantUCase(text)
            ' The whole text is searched from index 0, so the first "GEN:TYPE=" anywhere in the
            ' file gives the kind, and a file without it gives "".
            Dim kind As String = GetTagName(text, upperText, 0, text.Length, TemplateTypeAttribute)
            Dim description As String = GetTagName(text, upperText, 0, text.Length, TemplateDescriptionAttribute)
            ' A file without a description takes its base name: "Blank Page.html" becomes "Blank
            ' Page", which is the description AddBlankTemplate and GetBlankPageTemplates look for.
            If description = "" Then description = Path.GetFileNameWithoutExtension(templatePath)

            Dim template As ButtonActionCatalog
            ' Any kind other than "Page", including "", gives a PanelTemplate; an empty kind is
            ' later rejected by IsRecognizedTemplate.
            If IsPage(kind) Then
                template = New PageTemplate()
            Else
                Dim panel As New PanelTemplate()
                panel.PanelType = kind
                template = panel
            End If
            template.FilePath = templatePath
            template.Description = description
            Return template
        End Function

        ''' <summary>A page file of a known extension that names its kind.</summary>
        Friend Shared Function IsRecognizedTemplate(ByVal template As ButtonActionCatalog) As Boolean
            ' A page template is recognized whenever its file passes IsPanelFile; a panel template
            ' also needs a non-empty kind. The FilePath test comes first so IsPanelFile never sees
            ' a blank name, which would make it throw.
            If template Is Nothing OrElse template.FilePath = "" Then Return False
            If Not IsPanelFile(template.FilePath, "") Then Return False
            If TypeOf template Is PageTemplate Then Return True
            Return TypeOf template Is PanelTemplate AndAlso CType(template, PanelTemplate).PanelType <> ""
        End Function

        ''' <summary>
        ''' The template in the file. The theme names the page style the file belongs to; the file
        ''' is read as it is.
        ''' </summary>
        Friend Shared Function GetTemplate(ByVal templateFilePath As String, ByVal theme As String) As ButtonActionCatalog
            ' Each call reads the file from disk again; caching happens only in GetThemeTemplates
            ' and RegisterTemplate.
            Return ReadTemplate(templateFilePath)
        End Function

        ''' <summary>
        ''' Adds every recognized template under folderPath (sub-folders included) to templateList.
        ''' A missing folder adds nothing.
        ''' </summary>
        Friend Shared Sub LoadPageTemplates(ByVal theme As String, ByVal folderPath As String, ByVal templateList As ArrayList)
            ' A Nothing or missing folder adds nothing; otherwise every file in the folder tree is
            ' looked at.
            If folderPath Is Nothing OrElse Not Directory.Exists(folderPath) Then Return

            For Each templateFile As String In Directory.GetFiles(folderPath, "*", SearchOption.AllDirectories)
                Dim extension As String = Path.GetExtension(templateFile)
                ' Files are filtered by extension before being opened, so images and other files
                ' are never read; "Grid.ascx" becomes "[.ASCX]" and passes.
                If extension = "" OrElse PageFileExtensions.IndexOf("[" & StringUtils.InvariantUCase(extension) & "]", StringComparison.InvariantCulture) < 0 Then Continue For
                Dim template As ButtonActionCatalog = GetTemplate(templateFile, theme)
                ' Unrecognized files are skipped; recognized ones are appended in the order
                ' GetFiles returns them, and the caller sorts afterwards.
                If IsRecognizedTemplate(template) Then templateList.Add(template)
            Next
        End Sub

        ''' <summary>Indexes the templates by description; the first of a description wins.</summary>
        Friend Shared Sub LoadTemplates(ByVal templates As ButtonActionCatalog(), ByVal templateList As SortedList)
            ' A Nothing array adds nothing; a description already in the list keeps its earlier
            ' template, so earlier entries win over later ones.
            If templates Is Nothing Then Return
            For Each template As ButtonActionCatalog In templates
                If Not templateList.ContainsKey(template.Description) Then templateList.Add(template.Description, template)
            Next
        End Sub

        ''' <summary>The application directory, or the file fileName in it.</summary>
        Friend Shared Function GetDesignPath(ByVal applicationDirectory As String, ByVal fileName As String) As String
            ' Path.Combine returns fileName alone when it is an absolute path.
            If fileName Is Nothing OrElse fileName = "" Then Return applicationDirectory
            Return Path.Combine(applicationDirectory, fileName)
        End Function

        ''' <summary>
        ''' Indexes the blank page under BlankPageName: the one registered for the application
        ''' directory designPath when there is one, else the current theme's.
        ''' </summary>
        Friend Shared Sub AddBlankTemplate(ByVal designPath As String, ByVal templateList As SortedList)
            Dim blank As ButtonActionCatalog = Nothing
            ' If() turns a Nothing path into "", and the InvariantUCase form matches the key
            ' RegisterTemplate used for the application directory.
            Dim registered As ButtonActionCatalog() = CType(TemplatesByDirectory.Item(StringUtils.InvariantUCase(If(designPath, ""))), ButtonActionCatalog())
            If registered IsNot Nothing Then
                For Each template As ButtonActionCatalog In registered
                    ' The loop does not stop at a match, so when several registered templates are
                    ' described as "Blank Page" (in any case), the last one is used.
                    If String.Equals(template.Description, BlankPageName, StringComparison.OrdinalIgnoreCase) Then blank = template
                Next
            End If
            ' The fallback goes through LoadTemplate, which throws when the theme has no "Blank
            ' Page.html".
            If blank Is Nothing Then blank = GetBlankPageTemplate(CStr(AppInfoSettings.Current.GetOptionValue("Theme", Nothing)))

            ' The Item setter replaces an existing "Blank Page" entry from the theme index, or
            ' adds one when there is none.
            templateList.Item(BlankPageName) = blank
        End Sub

        ''' <summary>The theme's page layout (Page.html): header, menu and footer around the page.</summary>
        Friend Shared Function GetBlankApplicationPageTemplate(ByVal theme As String) As ButtonActionCatalog
            ' The optional useTheme stays True, so Page.html is looked up in the theme folder and
            ' must exist.
            Return LoadTemplate(theme, ApplicationPageFileName)
        End Function

        ''' <summary>The layout a page takes from its theme (the theme's Page.html).</summary>
        Friend Shared Function GetLayoutFromTheme(ByVal theme As String) As ButtonActionCatalog
            Return GetBlankApplicationPageTemplate(theme)
        End Function

        ''' <summary>The theme's empty page ("Blank Page.html").</summary>
        Friend Shared Function GetBlankPageTemplate(ByVal theme As String) As ButtonActionCatalog
            ' Resolved in the theme folder as "Blank Page.html"; throws when the file is missing.
            Return LoadTemplate(theme, BlankPageName & ".html")
        End Function

        ''' <summary>The theme's empty panel ("Blank Panel.html").</summary>
        Friend Shared Function GetBlankPanelTemplate(ByVal theme As String) As ButtonActionCatalog
            Return LoadTemplate(theme, BlankPanelName & ".html")
        End Function

        ''' <summary>Every page layout of the theme (the templates of kind "Page").</summary>
        Friend Shared Function GetBlankApplicationPageTemplates(ByVal theme As String) As ButtonActionCatalog()
            ' Filters the cached, sorted theme array, so the order matches GetThemeTemplates.
            Dim pages As New ArrayList()
            For Each template As ButtonActionCatalog In GetThemeTemplates(theme)
                If TypeOf template Is PageTemplate Then pages.Add(template)
            Next
            Return CType(pages.ToArray(GetType(ButtonActionCatalog)), ButtonActionCatalog())
        End Function

        ''' <summary>The theme's blank templates: the blank page and the blank panels.</summary>
        Friend Shared Function GetBlankPageTemplates(ByVal theme As String) As ButtonActionCatalog()
            Dim blanks As New ArrayList()
            For Each template As ButtonActionCatalog In GetThemeTemplates(theme)
                ' A template counts as blank when its description is "Blank Page" (in any case) or
                ' when it is a panel whose kind is "Blank Panel".
                If String.Equals(template.Description, BlankPageName, StringComparison.OrdinalIgnoreCase) _
                    OrElse (TypeOf template Is PanelTemplate AndAlso IsBlankPanel(CType(template, PanelTemplate).PanelType)) Then
                    blanks.Add(template)
                End If
            Next
            Return CType(blanks.ToArray(GetType(ButtonActionCatalog)), ButtonActionCatalog())
        End Function

        ''' <summary>
        ''' The templates a page for the table can start from: the blank ones, then, with a table,
        ''' the theme's record and table panels. A blank theme means the default one.
        ''' </summary>
        Friend Shared Function GetPageTemplates(ByVal table As GalvaVik.Designer.Schema.TableDefinition2, ByVal blankTemplates As ButtonActionCatalog(), ByVal theme As String) As ButtonActionCatalog()
            ' The blank templates come first, in the order given. The table is tested only for
            ' Nothing and its columns are not examined; with one, every theme panel whose
            ' AreFieldsSupported is true follows, so a blank panel that supports fields can appear
            ' twice.
            Dim templates As New ArrayList()
            If blankTemplates IsNot Nothing Then templates.AddRange(blankTemplates)

            If table IsNot Nothing Then
                If theme Is Nothing OrElse theme.Trim() = "" Then theme = SharedUtils.GetDefaultThemeName()
                For Each template As ButtonActionCatalog In GetThemeTemplates(theme)
                    If TypeOf template Is PanelTemplate AndAlso CType(template, PanelTemplate).AreFieldsSupported Then templates.Add(template)
                Next
            End If
            Return CType(templates.ToArray(GetType(ButtonActionCatalog)), ButtonActionCatalog())
        End Function

#End Region

    End Class

End Namespace
