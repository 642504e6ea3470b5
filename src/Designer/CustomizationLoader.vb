' Loads one XML customization file into a CodeCustomization object, and provides helpers that
' apply its contents to the current application. The constructor reads the file through
' DesignerCache and checks it against the designer's Customization.xsd. It then parses the file
' with external resolution turned off and fills the context strings, the Code and HTML fragments
' and the substitutions from fixed paths under the CodeCustomization root. Code and HTML
' fragments, and Bindings fragments when those are read, are kept only when their language and
' framework match the current application settings or are left blank. HasCustomization is a
' lighter shared check that needs no instance, and the remaining helpers find the bin folder, copy
' files into it and drive the project file update.
Imports System.Xml
Imports System.Management
Imports BaseClasses.Utils
Imports GalvaVik.DesignerUI.Editing

Namespace Designer

    Partial Class CodeCustomization

        'This is the constant, represents the default context type
        Friend Const CodeCustomizationNode As String = "CodeCustomization"
        ''' <summary>
        ''' Names of direct children of the CodeCustomization root. GetContextValue and the Read
        ''' helpers build their XPath as "/CodeCustomization/" followed by one of these, so changing
        ''' a constant changes which element is read. CodeNode, HtmlNode and BindingsNode are
        ''' instead compared with the LocalName of children of the Customizations element.
        ''' </summary>
        Friend Const ControlNameNode As String = "ControlName"
        Friend Const ProviderNode As String = "Provider"
        Friend Const ToolDescriptionNode As String = "ToolDescription"
        Friend Const VersionNode As String = "Version"
        Friend Const TypeNode As String = "Type"
        Friend Const ClassNode As String = "Class"
        Friend Const DescriptionNode As String = "Description"
        Friend Const FinishDescriptionNode As String = "FinishDescription"
        Friend Const CustomizationsNode As String = "Customizations"
        Friend Const CodeNode As String = "Code"
        Friend Const SubstitutionsNode As String = "Substitutions"
        Friend Const HtmlNode As String = "HTML"
        Friend Const BindingsNode As String = "Bindings"
        Friend Const AppliesToNode As String = "AppliesTo"
        Friend Const DllNode As String = "DLL"
        Friend Const ResourcesNode As String = "Resources"
        Friend Const StylesNode As String = "Styles"

        ''' <summary>
        ''' Holds the parsed document built by the constructor. It is assigned only after validation
        ''' and parsing have both succeeded.
        ''' </summary>
        Friend _configDocument As XmlDocument

        ''' <summary>
        ''' Opening and closing marks of a substitution token. The only replacement made in this
        ''' file, "${Application Name}" in ReadCodeItems, has this shape.
        ''' </summary>
        Friend Const SubstitutionStart As String = "${"
        Friend Const SubstitutionEnd As String = "}"

        ''' <summary>
        ''' The folder that holds the customization file. It is taken from the FileInfo in the
        ''' constructor and exposed read-only through BaseDirectory.
        ''' </summary>
        Friend _baseDirectory As String
        ''' <summary>
        ''' The constructor does not assign _tokens, _controlBindings, _codeEntries, _classMap,
        ''' _bindingItems, _resources, _styles, _dllMap or _dataMap, so each stays Nothing until it
        ''' is set through its property.
        ''' </summary>
        Friend _tokens As Hashtable
        Friend _controlBindings As Hashtable
        Friend _codeEntries As ArrayList
        Friend _classMap As Hashtable
        Friend _controlName As String
        Friend _provider As String
        Friend _toolDescription As String
        Friend _version As String
        Friend _typeName As String
        Friend _className As String
        Friend _description As String
        Friend _finishDescription As String
        Friend _customizations As ArrayList
        Friend _substitutions As ArrayList
        Friend _htmlItems As ArrayList
        Friend _bindingItems As ArrayList
        ''' <summary>
        ''' Not read from the file, so it stays zero unless DisplayOrder is set.
        ''' </summary>
        Friend _displayOrder As Integer
        Friend _resources As ArrayList
        Friend _styles As ArrayList
        Friend _dllMap As Hashtable
        Friend _appliesTo As String
        Friend _dataMap As Hashtable

        Friend _filePath As String
        ''' <summary>
        ''' Unlike the other collections, these start as empty objects rather than Nothing, so
        ''' callers can add to them straight away.
        ''' </summary>
        Friend _selectedFiles As New ArrayList
        Friend _selectedFileTypes As New Hashtable

        'Reads the customization file: its context values, its Code customizations and its substitutions.
        'A file that is not well formed or fails the schema throws, so the caller can leave it out.
        Friend Sub New(ByVal fileInfo As IO.FileInfo)
            ' Every step below may throw and nothing here catches, so a file that cannot be read,
            ' validated or parsed never yields a partly loaded object.
            _filePath = fileInfo.FullName
            _baseDirectory = fileInfo.DirectoryName

            ' The content is read once and used twice, first for validation through a text reader
            ' and then for the DOM, so both steps see the same text.
            Dim content As String = DesignerCache.ReadCachedFile(fileInfo.FullName)
            ' Validation runs before parsing, so schema errors surface as an
            ' InvalidOperationException carrying the validator's message. If the schema file is
            ' absent, ValidateXml returns False without checking, and this result is not examined,
            ' so only LoadXml below can still reject the text.
            ValidateXml(New XmlTextReader(New IO.StringReader(content)))

            Dim dom As New XmlDocument
            ' With no resolver, the document does not fetch external DTDs or entities while it
            ' loads.
            dom.XmlResolver = Nothing
            dom.LoadXml(content)
            _configDocument = dom

            ' Each context value is the inner text of the matching root child, or an empty string
            ' when that element is missing, so none of these fields is Nothing after construction.
            _controlName = GetContextValue(ControlNameNode, dom)
            _provider = GetContextValue(ProviderNode, dom)
            _toolDescription = GetContextValue(ToolDescriptionNode, dom)
            _version = GetContextValue(VersionNode, dom)
            _typeName = GetContextValue(TypeNode, dom)
            _className = GetContextValue(ClassNode, dom)
            _description = GetContextValue(DescriptionNode, dom)
            _finishDescription = GetContextValue(FinishDescriptionNode, dom)
            _appliesTo = GetContextValue(AppliesToNode, dom)
            ' Code and HTML fragments come from the same Customizations element. ReadCodeItems
            ' keeps only Code children and ReadHtmlItems keeps only HTML children, each filtered
            ' for the current language and framework.
            _customizations = ReadCodeItems(CustomizationsNode, dom)
            _htmlItems = ReadHtmlItems(CustomizationsNode, dom)
            ' Always yields a list, empty when the file has no substitutions, so
            ' GetCodeSubstitution can loop over it right after construction.
            _substitutions = ReadSubstitutionsContext(dom)
        End Sub

        'The full path of the customization file this was read from.
        Friend ReadOnly Property FilePath() As String
            Get
                Return _filePath
            End Get
        End Property

        'The files the user picked for file substitutions, each full path once.
        Friend ReadOnly Property SelectedFiles() As ArrayList
            Get
                ' Returns the field itself, so callers add picked files through this list.
                Return _selectedFiles
            End Get
        End Property

        'The file type of each picked file, keyed by its full path.
        Friend ReadOnly Property SelectedFileTypes() As Hashtable
            Get
                Return _selectedFileTypes
            End Get
        End Property

        'Returns the substitution of the given name, or Nothing when there is none.
        Friend Function GetCodeSubstitution(ByVal name As String) As CodeSubstitution
            ' A linear scan in file order, so when two substitutions share a name the first one
            ' read wins.
            For Each substitution As CodeSubstitution In _substitutions
                If substitution.NameParam = name Then
                    Return substitution
                End If
            Next
            Return Nothing
        End Function

        'Returns the hash code of the given name qualified by the application name
        Friend Shared Function ComputeKeyHash(ByVal paramString As String, ByVal appName As String) As Integer
            ' The name is qualified as appName, a dot, then paramString. For example, appName
            ' "Shop" and "Orders" hash the string "Shop.Orders", so the same name under two
            ' applications normally gives different keys.
            Dim dllNameSpaceClassTableControl As String = String.Concat(appName, ".", paramString)
            ' String.GetHashCode values are not guaranteed to match across runtime versions or
            ' processes.
            Return dllNameSpaceClassTableControl.GetHashCode()
        End Function

        ''' <summary>
        ''' Has no setter; the value is fixed by the constructor.
        ''' </summary>
        Friend ReadOnly Property BaseDirectory() As String
            Get
                Return _baseDirectory
            End Get
        End Property

        Friend Property Tokens() As Hashtable
            Get
                Return _tokens
            End Get
            Set(ByVal value As Hashtable)
                _tokens = value
            End Set
        End Property

        Friend Property ControlBindings() As Hashtable
            Get
                Return _controlBindings
            End Get
            Set(ByVal value As Hashtable)
                _controlBindings = value
            End Set
        End Property

        Friend Property CodeEntries() As ArrayList
            Get
                Return _codeEntries
            End Get
            Set(ByVal value As ArrayList)
                _codeEntries = value
            End Set
        End Property

        Friend Property ClassMap() As Hashtable
            Get
                Return _classMap
            End Get
            Set(ByVal value As Hashtable)
                _classMap = value
            End Set
        End Property

        Friend Property ControlName() As String
            Get
                Return _controlName
            End Get
            Set(ByVal value As String)
                _controlName = value
            End Set
        End Property

        Friend Property Provider() As String
            Get
                Return _provider
            End Get
            Set(ByVal value As String)
                _provider = value
            End Set
        End Property

        Friend Property ToolDescription() As String
            Get
                Return _toolDescription
            End Get
            Set(ByVal value As String)
                _toolDescription = value
            End Set
        End Property

        Friend Property Version() As String
            Get
                Return _version
            End Get
            Set(ByVal value As String)
                _version = value
            End Set
        End Property

        ''' <summary>
        ''' Backed by _typeName, which the constructor reads from the Type element.
        ''' </summary>
        Friend Property CustomizationType() As String
            Get
                Return _typeName
            End Get
            Set(ByVal value As String)
                _typeName = value
            End Set
        End Property

        Friend Property ClassName() As String
            Get
                Return _className
            End Get
            Set(ByVal value As String)
                _className = value
            End Set
        End Property

        Friend Property Description() As String
            Get
                Return _description
            End Get
            Set(ByVal value As String)
                _description = value
            End Set
        End Property

        Friend Property FinishDescription() As String
            Get
                Return _finishDescription
            End Get
            Set(ByVal value As String)
                _finishDescription = value
            End Set
        End Property

        Friend Property Customizations() As ArrayList
            Get
                Return _customizations
            End Get
            Set(ByVal value As ArrayList)
                _customizations = value
            End Set
        End Property

        Friend Property Substitutions() As ArrayList
            Get
                Return _substitutions
            End Get
            Set(ByVal value As ArrayList)
                _substitutions = value
            End Set
        End Property

        Friend Property HtmlItems() As ArrayList
            Get
                Return _htmlItems
            End Get
            Set(ByVal value As ArrayList)
                _htmlItems = value
            End Set
        End Property

        Friend Property BindingItems() As ArrayList
            Get
                Return _bindingItems
            End Get
            Set(ByVal value As ArrayList)
                _bindingItems = value
            End Set
        End Property

        Friend Property DisplayOrder() As Integer
            Get
                Return _displayOrder
            End Get
            Set(ByVal value As Integer)
                _displayOrder = value
            End Set
        End Property

        Friend Property Resources() As ArrayList
            Get
                Return _resources
            End Get
            Set(ByVal value As ArrayList)
                _resources = value
            End Set
        End Property

        Friend Property Styles() As ArrayList
            Get
                Return _styles
            End Get
            Set(ByVal value As ArrayList)
                _styles = value
            End Set
        End Property

        Friend Property DllMap() As Hashtable
            Get
                Return _dllMap
            End Get
            Set(ByVal value As Hashtable)
                _dllMap = value
            End Set
        End Property

        Friend Property AppliesTo() As String
            Get
                Return _appliesTo
            End Get
            Set(ByVal value As String)
                _appliesTo = value
            End Set
        End Property

        Friend Property DataMap() As Hashtable
            Get
                Return _dataMap
            End Get
            Set(ByVal value As Hashtable)
                _dataMap = value
            End Set
        End Property

        'This function checks if the given file is a Codehook file
        Friend Shared Function HasCustomization(ByVal fileInfo As IO.FileInfo) As Boolean
            ' A missing file gives False before any read is tried.
            If fileInfo.Exists = False Then
                Return False
            End If

            Dim strCodeHookData As String
            Dim dom As XmlDocument

            Try
                ' Any failure while reading or parsing, including malformed XML, makes the method
                ' answer False instead of throwing. Unlike the constructor, this check does no
                ' schema validation.
                strCodeHookData = DesignerCache.ReadCachedFile(fileInfo.FullName)

                'Load the xml string into a dom object
                dom = New XmlDocument
                dom.XmlResolver = Nothing
                dom.LoadXml(strCodeHookData)
            Catch ex As Exception
                Return False
            Finally
            End Try

            'navigate to the customizations node and see if it has languages
            Dim nodeCustomization As XmlNode
            ' Only a Customizations element with children can hold Code or HTML entries; a missing
            ' or empty one leads to the final False.
            Dim strQueryXPath As String = "/CodeCustomization/Customizations"
            nodeCustomization = dom.SelectSingleNode(strQueryXPath)
            If (Not nodeCustomization Is Nothing) AndAlso (nodeCustomization.HasChildNodes) Then
                'get the code language of the current application
                Dim appCodeLanguage As String = _
                    System.Enum.GetName(GetType(CodeLanguage), _
                    AppInfoSettings.Current.GetCodeLanguageFromString())

                'Go thru the child nodes, pick the code or HTML nodes and look inside to see if they are meant for the current app
                Dim nodeCustHook As XmlNode
                ' Returns True at the first Code or HTML child whose Language child is missing or
                ' whose text equals the current language name. A child whose Language differs is
                ' passed over. Framework is not compared here, unlike ReadCodeItems and
                ' ReadHtmlItems, so a file can pass this check even if the constructor later keeps
                ' none of its fragments.
                For Each nodeCustHook In nodeCustomization.ChildNodes
                    'If this is a code or HTML node, then check inside and if it is meant for the current app then return true
                    If nodeCustHook.LocalName = CodeNode Or _
                       nodeCustHook.LocalName = HtmlNode Then

                        'First check if this is a language specific node, if not then an empty node maps to the current lang
                        Dim nodeLangSel As XmlNode
                        ' The relative path looks only at a direct Language child of this entry,
                        ' not at deeper descendants.
                        nodeLangSel = nodeCustHook.SelectSingleNode("./Language")

                        If (nodeLangSel Is Nothing) OrElse (nodeLangSel.InnerText = appCodeLanguage) Then
                            'No lang given or it is meant for the curr lang
                            Return True
                        End If
                    End If
                Next
            End If

            Return False
        End Function

        'This function receives a codehook xml source as a reader and 
        '   a) checks the xml and if is a valid codehook xml 
        '   b) return true, otherwise throws an exception describing the syntax errors.
        Private Function ValidateXml(ByVal textReader As XmlTextReader) As Boolean
            Dim customizationSchemaFilePath As String
            ' XmlValidatingReader validates as it reads, so nothing is checked until the loop
            ' below pulls the nodes through.
            Dim validatingReader As New XmlValidatingReader(textReader)
            validatingReader.ValidationType = ValidationType.Schema
            'read it to verify if it is wellformed
            customizationSchemaFilePath = SharedUtils.GetDesignerPath("XML", "Customization.xsd")

            ' Without the schema file nothing is validated and False is returned. The constructor
            ' ignores this result, so loading continues unvalidated.
            If IO.File.Exists(customizationSchemaFilePath) = False Then Return False

            ' The schema is added outside the Try, so an error while loading the schema itself
            ' reaches the caller as it is, not wrapped in InvalidOperationException.
            validatingReader.Schemas.Add("http://tempuri.org/XMLFile1.xsd", customizationSchemaFilePath)

            Try
                ' Reading every node to the end is what drives validation; the first
                ' well-formedness or schema error raises an exception.
                While (validatingReader.Read())
                    Dim nodeName As String = validatingReader.Name
                End While
            Catch ex As Exception
                Dim errorString As String = ex.Message
                ' Only the message is carried over; the new exception does not wrap the original
                ' one.
                Throw New InvalidOperationException(errorString)
            Finally
                ' Closes the validating reader on both success and failure.
                validatingReader.Close()
            End Try
            Return True
        End Function

        'This function returns the value from a context Node 
        'in the DOM object as a string if it exists, otherwise returns an empty string
        Private Shared Function GetContextValue(ByVal strNode As String, ByVal dom As XmlDocument) As String
            Dim node As XmlNode
            ' For example, strNode "Version" queries "/CodeCustomization/Version". Only the first
            ' match counts, and its InnerText joins the text of all its descendants.
            Dim strQueryXPath As String = "/CodeCustomization/" + strNode
            node = dom.SelectSingleNode(strQueryXPath)
            If Not node Is Nothing Then
                Return node.InnerText
            End If
            Return String.Empty
        End Function

        'this function reads the substitutions context from the XmlDocument object passed
        Private Function ReadSubstitutionsContext(ByVal dom As XmlDocument) As ArrayList
            ' The array list contains objects of type 'CodeSubstitution'

            Dim substitution As CodeSubstitution
            Dim substitutionNode As XmlNode
            Dim substitutions As ArrayList
            Dim substitutionsNode As XmlNode
            Dim substitutionsQuery As String = "/CodeCustomization/Substitutions"
            substitutionsNode = dom.SelectSingleNode(substitutionsQuery)

            substitutions = New ArrayList
            ' Every direct child node of Substitutions, comments included, is passed to
            ' ReadSubstitution with two empty strings. Only results other than Nothing are kept,
            ' in document order.
            If (Not substitutionsNode Is Nothing) AndAlso substitutionsNode.HasChildNodes Then
                For Each substitutionNode In substitutionsNode.ChildNodes
                    substitution = ReadSubstitution(substitutionNode, "", "")
                    If Not IsNothing(substitution) Then
                        substitutions.Add(substitution)
                    End If
                Next
            End If
            Return substitutions
        End Function

        'Reads a xml node that encloses the culture specific values of a customization.
        'Returns the value for the current culture, otherwise the default value.
        Private Shared Function ReadCustomizationString(ByVal codeHookParentNode As XmlNode) As String
            ' A missing parent gives an empty string rather than throwing.
            If IsNothing(codeHookParentNode) Then Return String.Empty

            Dim currentCultureName As String
            Dim cultureString As String
            Dim defaultCultureString As String = String.Empty

            ' Culture names are compared exactly with CurrentCulture.Name, so a current culture of
            ' "en-US" does not match a child marked "en", and no parent-culture fallback is tried.
            currentCultureName = System.Globalization.CultureInfo.CurrentCulture.Name

            For Each cultureNode As XmlNode In codeHookParentNode.ChildNodes
                ' A child without a Value element, such as a comment, is skipped.
                Dim valueNode As XmlElement = cultureNode("Value")
                If IsNothing(valueNode) Then Continue For
                Dim cultureNameNode As XmlNode = cultureNode("Culture")
                If Not IsNothing(cultureNameNode) Then
                    'This node contains the culture name.
                    If cultureNameNode.InnerText = currentCultureName Then
                        'Get the value of the string and return it.
                        cultureString = valueNode.InnerText
                        ' An exact culture match returns at once, so later children are not
                        ' examined.
                        Return cultureString
                    ElseIf cultureNameNode.InnerText = "Default" Then
                        ' A child marked Default replaces any earlier default, while a child with
                        ' no Culture fills the default only when none is set yet. For example,
                        ' with no culture match, a culture-less child A followed by a Default
                        ' child B gives B, and B followed by A also gives B.
                        defaultCultureString = valueNode.InnerText
                    End If
                Else
                    'A node without a culture is used as the default value.
                    If defaultCultureString = String.Empty Then
                        defaultCultureString = valueNode.InnerText
                    End If
                End If
            Next

            ' With neither a culture match nor any default, the result is an empty string.
            Return defaultCultureString
        End Function

        'Reads the child values of the given node into a table keyed by their upper case names.
        Private Shared Function ReadNameTable(ByVal parentNodeName As String, ByVal dom As XmlDocument) As Hashtable
            Dim table As Hashtable
            Dim node As XmlNode
            Dim xpath As String = "/CodeCustomization/" & parentNodeName
            node = dom.SelectSingleNode(xpath)
            table = New Hashtable
            Dim childNode As XmlNode
            Dim entry As NameKey
            ' Each child's inner text becomes a NameKey, and its Key, upper-cased through
            ' StringUtils.InvariantUCase, is stored as both key and value. Duplicate names
            ' therefore collapse into one entry, and lookups must use the upper-cased form.
            If Not node Is Nothing AndAlso node.HasChildNodes Then
                For Each childNode In node.ChildNodes
                    entry = New NameKey(childNode.InnerText)
                    table(StringUtils.InvariantUCase(entry.Key)) = StringUtils.InvariantUCase(entry.Key)
                Next
            End If
            Return table
        End Function

        'This function retrieves the file name from the given path.
        Friend Function GetFileName(ByVal controlName As String) As String
            Dim TempUniqueId As String = String.Empty

            ' Nothing or an empty string gives an empty result.
            If Not IsNothing(controlName) AndAlso controlName <> "" Then
                Dim workInStr As String
                Dim indexOfLastSlash As Integer = -1
                Dim slashStr As String

                workInStr = controlName
                slashStr = "\"

                ' Upper-casing both sides leaves the backslash where it was, so the index found is
                ' applied to the original string.
                indexOfLastSlash = StringUtils.InvariantUCase(workInStr). _
                    LastIndexOf(StringUtils.InvariantUCase(slashStr))

                ' For example, "C:\lib\Tools.dll" gives "Tools.dll". Both "C:\lib\" (backslash at
                ' the end) and "Tools.dll" (no backslash) give an empty string, and only
                ' backslashes count as separators.
                If indexOfLastSlash >= 0 AndAlso indexOfLastSlash + 1 < controlName.Length Then
                    TempUniqueId = controlName.Substring(indexOfLastSlash + 1)
                End If
            End If

            Return TempUniqueId
        End Function

        'Returns the path to the bin folder of the current application.
        Friend Function GetBinDirectory() As String
            Dim deployedProjectPath As String = String.Empty
            deployedProjectPath = SharedUtils.GetApplicationDirectory()

            Dim dllPath As String
            Dim slashStr As String = "\"
            dllPath = String.Empty

            ' The result ends with a backslash; for example, an application directory
            ' "D:\Apps\Shop" gives "D:\Apps\Shop\bin\". A bare file name can therefore be appended
            ' directly, as CopyToBin does.
            dllPath = deployedProjectPath + slashStr + "bin" + slashStr
            Return dllPath
        End Function

        'This function applies the customization in the given file to the project.
        Friend Function ProcessFile(ByVal itemsToCreate As String, ByVal Provider As String, ByVal appAdmin As Boolean) As Boolean
            Dim ret As Boolean = False
            ' The work runs only when both DesignerContext checks are False; otherwise nothing is
            ' changed and the result is False.
            If Not DesignerContext.IsFrameworkVersionTwo() AndAlso Not DesignerContext.FrameworkInfo() Then
                Dim wizAuto As New VsProjectFile
                ' The named item is created only when HasNamedItem reports it. Customize is then
                ' called with itemsToCreate as both of its first two arguments.
                If wizAuto.HasNamedItem(itemsToCreate) Then
                    wizAuto.Create(itemsToCreate)
                End If

                ret = wizAuto.Customize(itemsToCreate, itemsToCreate, Provider, True)

                ' And, unlike AndAlso, always evaluates WriteCodehooks, so code hooks are written
                ' even when Customize returned False. The result is True only if both calls
                ' succeeded.
                ret = ret And wizAuto.WriteCodehooks(True, False)

            End If
            Return ret
        End Function

        'This function checks if the project file has been saved
        Friend Function LoadSavedFile(ByVal projectFile As String) As Boolean
            Dim ret As Boolean

            Try

                ' The reference is added only after CheckIfSaveSuccess confirms the save, and its
                ' result becomes the return value. Any exception from either call yields False.
                If MigrationHelpers.CheckIfSaveSuccess(projectFile, False, True, "saved") Then

                    ret = ApplicationProjectBuilder.AddReferenceToRsp(projectFile)
                Else
                    ret = False
                End If

            Catch ex As Exception
                ret = False
            End Try

            Return ret
        End Function

        'Copies the given file into the bin folder of the current application.
        Friend Function CopyToBin(ByVal sourceFile As String) As Boolean
            Dim ret As Boolean = False
            ' Only the part after the last backslash is used, so a source path without one, or
            ' ending in one, returns False without touching the disk.
            Dim fileName As String = GetFileName(sourceFile)
            If Not IsNothing(fileName) AndAlso fileName <> "" Then
                Dim binDirectory As String = GetBinDirectory()
                Dim targetFile As String = String.Concat(binDirectory, fileName)
                ' An existing file of the same name in bin is left as it is and still counts as
                ' success, so a different source never replaces it.
                If Not IO.File.Exists(targetFile) Then
                    Try
                        ' Any copy error, such as a missing source or denied access, is caught and
                        ' reported as False.
                        IO.File.Copy(sourceFile, targetFile, True)
                        ret = True
                    Catch ex As Exception
                        ret = False
                    End Try
                Else
                    ret = True
                End If
            End If
            Return ret
        End Function

        'Splits the given text into its trimmed, non-empty lines.
        Private Shared Function SplitLines(ByVal text As String) As String()
            Dim lines As ArrayList
            Dim line As String
            ' Splitting on both the carriage return and line feed characters turns each CRLF into
            ' an empty piece, which the trim-and-skip below drops. For example, "a" CRLF "  b "
            ' CRLF gives {"a", "b"}, and text made only of blanks gives an empty array.
            Dim parts() As String = text.Split(vbCrLf.ToCharArray())
            lines = New ArrayList
            For Each line In parts
                line = Trim(line)
                If line <> "" Then
                    lines.Add(line)
                End If
            Next
            Return CType(lines.ToArray(GetType(String)), String())
        End Function

        'Returns the Code customizations that apply to the language and framework of the current application.
        Private Shared Function ReadCodeItems(ByVal parentNodeName As String, ByVal dom As XmlDocument) As ArrayList
            Dim items As ArrayList
            Dim node As XmlNode
            Dim xpath As String = "/CodeCustomization/" & parentNodeName
            node = dom.SelectSingleNode(xpath)
            items = New ArrayList

            ' A missing or childless parent gives an empty list, never Nothing.
            If Not node Is Nothing AndAlso node.HasChildNodes Then
                Dim framework As String
                'Read the language specific substitutions
                Dim language As String = System.Enum.GetName(GetType(CodeLanguage), _
                    AppInfoSettings.Current.GetCodeLanguageFromString())
                framework = AppInfoSettings.Current.GetFrameworkFromString().ToString()

                For Each curNode As XmlNode In node.ChildNodes
                    ' Only Code children are kept here; HTML and other children of the same parent
                    ' are left to the other readers.
                    If curNode.LocalName = CodeNode Then
                        Dim customizationContent As New CodeFragment(curNode)

                        'A node without a language or framework applies to all of them.
                        If Not IsNothing(customizationContent.Language) Then
                            If customizationContent.Language = String.Empty Then
                                'No processing required.
                            ElseIf customizationContent.Language = language Then
                                'No processing required.
                            Else
                                Continue For
                            End If
                        End If

                        If Not IsNothing(customizationContent.Framework) Then
                            If customizationContent.Framework = String.Empty Then
                                'No processing required.
                            ElseIf customizationContent.Framework = framework Then
                                'No processing required.
                            Else
                                Continue For
                            End If
                        End If

                        'Perform variable substitution
                        Dim variable As String = "${Application Name}"

                        ' Every occurrence of the literal "${Application Name}" is replaced with
                        ' DesignerContext.GetApplicationShortName(); other ${...} tokens are left
                        ' unchanged here.
                        customizationContent.ContentParam = customizationContent.ContentParam.Replace(variable, DesignerContext.GetApplicationShortName())

                        ' Kept fragments stay in their file order.
                        items.Add(customizationContent)
                    End If
                Next
            End If

            Return items
        End Function

        'Returns the HTML customizations that apply to the language and framework of the current application.
        Private Shared Function ReadHtmlItems(ByVal parentNodeName As String, ByVal dom As XmlDocument) As ArrayList
            Dim items As ArrayList
            Dim node As XmlNode
            Dim xpath As String = "/CodeCustomization/" & parentNodeName
            node = dom.SelectSingleNode(xpath)
            items = New ArrayList

            If Not node Is Nothing AndAlso node.HasChildNodes Then
                Dim framework As String
                'Read the language specific substitutions
                Dim language As String = System.Enum.GetName(GetType(CodeLanguage), _
                    AppInfoSettings.Current.GetCodeLanguageFromString())
                framework = AppInfoSettings.Current.GetFrameworkFromString().ToString()

                For Each curNode As XmlNode In node.ChildNodes
                    ' Filters HTML children the same way ReadCodeItems filters Code children, but
                    ' makes no application name replacement, so HTML content keeps any
                    ' "${Application Name}" token as written.
                    If curNode.LocalName = HtmlNode Then
                        Dim customizationContent As New CodeFragment(curNode)

                        'A node without a language or framework applies to all of them.
                        If Not IsNothing(customizationContent.Language) Then
                            If customizationContent.Language = String.Empty Then
                                'No processing required.
                            ElseIf customizationContent.Language = language Then
                                'No processing required.
                            Else
                                Continue For
                            End If
                        End If

                        If Not IsNothing(customizationContent.Framework) Then
                            If customizationContent.Framework = String.Empty Then
                                'No processing required.
                            ElseIf customizationContent.Framework = framework Then
                                'No processing required.
                            Else
                                Continue For
                            End If
                        End If

                        items.Add(customizationContent)
                    End If
                Next
            End If

            Return items
        End Function

        'Returns the Bindings customizations that apply to the framework of the current application.
        Private Shared Function ReadBindingItems(ByVal parentNodeName As String, ByVal dom As XmlDocument) As ArrayList
            Dim items As ArrayList
            Dim node As XmlNode
            Dim xpath As String = "/CodeCustomization/" & parentNodeName
            node = dom.SelectSingleNode(xpath)
            items = New ArrayList

            If Not node Is Nothing AndAlso node.HasChildNodes Then
                Dim framework As String
                Dim language As String = System.Enum.GetName(GetType(CodeLanguage), _
                    AppInfoSettings.Current.GetCodeLanguageFromString())
                framework = AppInfoSettings.Current.GetFrameworkFromString().ToString()

                For Each curNode As XmlNode In node.ChildNodes
                    ' Only the framework filters Bindings entries; their language is not compared,
                    ' so an entry for any language is kept when its framework matches or is blank.
                    If curNode.LocalName = BindingsNode Then
                        Dim customizationContent As New CodeFragment(curNode)

                        'Add logic for filtering on framework.
                        If Not IsNothing(customizationContent.Framework) Then
                            If customizationContent.Framework = String.Empty Then
                                'No processing required.
                            ElseIf customizationContent.Framework = framework Then
                                'No processing required.
                            Else
                                Continue For
                            End If
                        End If

                        items.Add(customizationContent)
                    End If
                Next
            End If

            Return items
        End Function

        'Reads the Name and Value pairs below the given node.
        Private Shared Function ReadNameValuePairs(ByVal parentNodeName As String, ByVal dom As XmlDocument) As ArrayList
            Dim node As XmlNode
            Dim pairs As ArrayList
            Dim xpath As String = "/CodeCustomization/" & parentNodeName
            node = dom.SelectSingleNode(xpath)
            pairs = New ArrayList
            Dim nameNode, childNode, valueNode As XmlNode
            Dim pair As NameValuePair2
            If Not node Is Nothing AndAlso node.HasChildNodes Then
                For Each childNode In node.ChildNodes
                    ' Name and Value are looked up as direct children. An entry lacking either
                    ' one, or with an empty Name, is left out, while an empty Value is kept.
                    nameNode = childNode.SelectSingleNode("./Name")
                    valueNode = childNode.SelectSingleNode("./Value")
                    ' An exception while building one pair is swallowed, so only that entry is
                    ' dropped and the rest are still read.
                    Try
                        If Not IsNothing(nameNode) AndAlso Not IsNothing(valueNode) Then
                            pair = New NameValuePair2(nameNode.InnerText, valueNode.InnerText)
                            If nameNode.InnerText <> "" Then
                                pairs.Add(pair)
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Next
            End If
            Return pairs
        End Function

        'Reads the left to right and right to left styles of the named entry below the given node.
        Friend Shared Function LoadStylePairs(ByVal fileName As String, ByVal parentNodeName As String, ByVal styleName As String, _
                                              Optional ByVal dom As XmlDocument = Nothing) As ArrayList
            Dim content As String = Nothing
            Dim stylePairs As New ArrayList
            Dim node As XmlNode
            Dim xpath As String = "/CodeCustomization/" & parentNodeName

            ' The file is read and parsed only when no document was passed; a passed document is
            ' used as it is, and fileName is then ignored.
            If IsNothing(dom) AndAlso IO.File.Exists(fileName) Then
                Dim reader As New IO.StreamReader(fileName)
                If Not reader Is Nothing Then
                    Try
                        content = reader.ReadToEnd()
                    Catch ex As Exception
                    Finally
                        reader.Close()
                    End Try
                End If
                ' Parsing here is outside any Try, so malformed file content throws to the caller.
                dom = New XmlDocument
                dom.XmlResolver = Nothing
                dom.LoadXml(content)
            End If

            ' With no document passed and no file on disk, the result is an empty list.
            If IsNothing(dom) Then
                Return stylePairs
            End If

            node = dom.SelectSingleNode(xpath)
            If Not node Is Nothing AndAlso node.HasChildNodes Then
                For Each childNode As XmlNode In node.ChildNodes
                    Dim nameNode As XmlNode
                    nameNode = childNode.SelectSingleNode("./Name")
                    ' An exception while reading one entry drops only that entry's pair.
                    Try
                        If Not IsNothing(nameNode) Then
                            Dim name As String = nameNode.InnerText
                            ' Names are compared after upper-casing both sides, so "Header"
                            ' matches "HEADER". Each matching entry adds its own StylePair, so
                            ' duplicate names give several pairs in file order.
                            If StringUtils.InvariantUCase(name).Equals(StringUtils.InvariantUCase(styleName)) Then
                                Dim leftToRightContent As String = ""
                                Dim rightToLeftContent As String = ""
                                Dim stylePair As StylePair
                                For Each styleNode As XmlNode In childNode.ChildNodes
                                    ' Within a matching entry, only children named style in any
                                    ' case are read, and each one needs both a Type and a Content
                                    ' child.
                                    If StringUtils.InvariantUCase(styleNode.Name).Equals(StringUtils.InvariantUCase("style")) Then
                                        Dim contentNode As XmlNode
                                        Dim typeNode As XmlNode = styleNode.SelectSingleNode("./Type")
                                        contentNode = styleNode.SelectSingleNode("./Content")
                                        If Not IsNothing(typeNode) AndAlso Not IsNothing(contentNode) Then
                                            ' Type must be leftToRight or rightToLeft in any case,
                                            ' and other types are ignored. A later style of the
                                            ' same type overwrites an earlier one.
                                            If StringUtils.InvariantUCase(typeNode.InnerText).Equals(StringUtils.InvariantUCase("leftToRight")) Then
                                                leftToRightContent = contentNode.InnerText
                                            ElseIf StringUtils.InvariantUCase(typeNode.InnerText).Equals(StringUtils.InvariantUCase("rightToLeft")) Then
                                                rightToLeftContent = contentNode.InnerText
                                            End If
                                        End If
                                    End If
                                Next
                                ' A direction with no style stays an empty string, so a pair is
                                ' produced even when the entry has no styles at all.
                                stylePair = New StylePair(leftToRightContent, rightToLeftContent)
                                stylePairs.Add(stylePair)
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Next
            End If

            Return stylePairs
        End Function

    End Class
End Namespace
