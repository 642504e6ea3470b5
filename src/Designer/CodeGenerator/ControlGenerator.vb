Imports System.IO
Imports System.Xml
Imports GalvaVik.Designer.ComponentDefinitions

Namespace Designer.CodeGenerator

    ''' <summary>
    ''' Generates one GEN tag of a layout: its ASP.NET markup (Render) and, for a whole page or user
    ''' control, its files (markup, code-behind, safe class). Built by ComponentGenerator2 and set
    ''' up with Init. The markup rules are those of ImlComponent, and generators call its members by
    ''' their names; the older names some generators still use (m_Type, aspxWriter,
    ''' controlIDPrefix, RenderControlID …) are kept as names of the same things.
    ''' </summary>
    Friend Class ControlGenerator
        Inherits ImlComponent

        ''' <summary>Added to a control's name to give the ID of its control in a grid column.</summary>
        Friend Const GRID_COLUMN_EXTENSION As String = ""

        Private m_OutputPath As String
        Private m_Output As StringWriter

        Friend Sub New()
            MyBase.New()
        End Sub

        Friend Sub Init(ByVal element As XmlElement, ByVal definition As ComponentDefinition)
            InitializeState(element, definition)
        End Sub

#Region "Names of the control, its type, writer and attributes"

        Friend Property m_Type() As String
            Get
                Return BaseClassType
            End Get
            Set(ByVal value As String)
                BaseClassType = value
            End Set
        End Property

        Friend Property mHtmlControl() As String
            Get
                Return BaseClassType
            End Get
            Set(ByVal value As String)
                BaseClassType = value
            End Set
        End Property

        ''' <summary>The GEN tag's type, upper case (e.g. SEARCHFILTER).</summary>
        Friend ReadOnly Property ControlType() As String
            Get
                Return ImlTagType.ToUpperInvariant()
            End Get
        End Property

        Friend Property aspxWriter() As BaseClasses.Web.AspxTextWriter
            Get
                Return m_Writer
            End Get
            Set(ByVal value As BaseClasses.Web.AspxTextWriter)
                m_Writer = value
            End Set
        End Property

        Friend Property AspxTextWriter() As BaseClasses.Web.AspxTextWriter
            Get
                Return m_Writer
            End Get
            Set(ByVal value As BaseClasses.Web.AspxTextWriter)
                m_Writer = value
            End Set
        End Property

        Friend ReadOnly Property writer() As BaseClasses.Web.AspxTextWriter
            Get
                Return m_Writer
            End Get
        End Property

        Friend ReadOnly Property mWriter() As BaseClasses.Web.AspxTextWriter
            Get
                Return m_Writer
            End Get
        End Property

        Friend ReadOnly Property attributes() As ComponentAttributeGroup
            Get
                Return cdfAttributes
            End Get
        End Property

        Friend ReadOnly Property m_PropertyTable() As ComponentAttributeGroup
            Get
                Return cdfAttributes
            End Get
        End Property

        Friend ReadOnly Property mControlDefinition() As ComponentAttributeGroup
            Get
                Return cdfAttributes
            End Get
        End Property

        ''' <summary>The compositor of this control; Nothing when the definition has none for it.</summary>
        Friend ReadOnly Property ControlBean() As ComponentAttributeGroup
            Get
                If Not IsBindingExisting() Then Return Nothing
                Return cdfAttributes
            End Get
        End Property

        Friend ReadOnly Property controlIDPrefix() As String
            Get
                Return controlId
            End Get
        End Property

        Friend ReadOnly Property m_CodeBehindWebControlID() As String
            Get
                Return controlId
            End Get
        End Property

        Friend ReadOnly Property ID() As String
            Get
                Return controlId
            End Get
        End Property

        Friend ReadOnly Property ComponentId() As String
            Get
                Return controlId
            End Get
        End Property

        Friend ReadOnly Property GetCurrentControlContext() As String
            Get
                Return controlId
            End Get
        End Property

#End Region

#Region "Markup"

        Friend Function GetControlIDPrefix() As String
            Return GetControlNamePrefix()
        End Function

        Friend Function GetTableProvider() As TableDefinitionLoader
            Return GetTableLoader()
        End Function

        Friend Overridable Function GetPrimaryContext() As TableDefinitionLoader
            Return GetTableLoader()
        End Function

        Friend Function CreateOneDimensionalStringArray(ByVal ParamArray values As String()) As String()
            Return values
        End Function

        Friend Function GetExcludedProperties(ByVal more As String()) As String()
            Return GetFinalExlusions(more)
        End Function

        ''' <summary>Writes the control with its passthroughs, leaving out excluded.</summary>
        Friend Sub WriteControlTag(ByVal excluded As String())
            AddIdAndRunat(controlId)
            ProcessPrimaryTagPassthroughAttributes(GetFinalExlusions(excluded), Nothing)
            m_Writer.RenderBeginAndEndTags("asp:" & BaseClassType, True)
        End Sub

        Friend Sub RenderID(ByVal id As String)
            AddIdAndRunat(id)
        End Sub

        Friend Sub RenderControlID(ByVal id As String)
            AddIdAndRunat(id)
        End Sub

        Friend Sub AddId(ByVal extension As String)
            AddIdAndRunat(controlId & extension)
        End Sub

        Friend Sub RenderStandardAttributes(ByVal excluded As String(), ByVal extra As IDictionary)
            ProcessPrimaryTagPassthroughAttributes(GetFinalExlusions(excluded), extra)
        End Sub

        Friend Sub RenderStandardAttributes(ByVal childName As String, ByVal excluded As String(), ByVal extra As IDictionary)
            ProcessPassthroughAttributes(childName, excluded, extra)
        End Sub

        Friend Sub RenderPropertiesGeneral(ByVal excluded As String(), ByVal extra As IDictionary)
            ProcessPrimaryTagPassthroughAttributes(excluded, extra)
        End Sub

        Protected Sub RenderPanelContents()
            RenderChildTags()
        End Sub

        ''' <summary>Creates a writer for the control's markup when none is set.</summary>
        Protected Sub PrepareOutput()
            If m_Writer Is Nothing Then
                m_Output = New StringWriter
                m_Writer = New BaseClasses.Web.AspxTextWriter(m_Output)
            End If
        End Sub

        ''' <summary>Writes the control: opening comment, content, closing comment.</summary>
        Friend Overridable Sub Render(ByVal writer As BaseClasses.Web.AspxTextWriter)
            m_Writer = writer
            If Not ShouldRender() Then Return
            WriteOpeningTag()
            WriteContent()
            WriteClosingTag()
        End Sub

        Friend Overridable Function ShouldRender() As Boolean
            Return True
        End Function

        Friend Overridable Function IsContainer() As Boolean
            Return False
        End Function

        Protected Overridable Sub WriteOpeningTag()
            RenderStartComment()
        End Sub

        Protected Overridable Sub WriteClosingTag()
            RenderEndComment()
        End Sub

        ''' <summary>A container writes its children, a control itself.</summary>
        Protected Overridable Sub WriteContent()
            If IsContainer() Then
                WriteChildren()
            Else
                RenderControl()
            End If
        End Sub

        Protected Overridable Sub WriteChildren()
            RenderChildTags()
        End Sub

        Protected Overridable Sub RenderControl()
            Render()
        End Sub

        ''' <summary>The control alone: asp:BaseClassType with its ID and passthroughs; nothing when it has no type.</summary>
        Protected Overridable Sub Render()
            If BaseClassType Is Nothing Then Return
            AddId(GRID_COLUMN_EXTENSION)
            RenderPropertiesGeneral(Exclusions, Nothing)
            m_Writer.RenderBeginAndEndTags("asp:" & BaseClassType, True)
        End Sub

        ''' <summary>The control as a container: asp:BaseClassType around its children (the children alone when it has no type).</summary>
        Protected Sub GenerateAspxTag()
            If BaseClassType Is Nothing Then
                RenderChildTags()
                Return
            End If
            AddIdAndRunat(controlId)
            ProcessPrimaryTagPassthroughAttributes(Exclusions, Nothing)
            m_Writer.RenderBeginTag("asp:" & BaseClassType, True)
            RenderChildTags()
            m_Writer.RenderEndTag(True)
        End Sub

        ''' <summary>The search button of a search filter, with its "Button:" passthroughs.</summary>
        Protected Sub GenerateSearchFilterRow()
            AddIdAndRunat(controlId & "Button")
            m_Writer.AddAttribute("CommandName", "Search", False)
            ProcessPassthroughAttributes("Button", New String() {"CommandName"}, Nothing)
            m_Writer.RenderBeginAndEndTags("asp:Button", True)
        End Sub

        Protected Overridable Sub RenderSeparatorAndLabel()
            RenderPanelContents()
        End Sub

        ''' <summary>The label of a category filter showing the chosen category ("Display:" passthroughs).</summary>
        Protected Sub RenderCategoryDisplay()
            AddIdAndRunat(controlId & "Display")
            ProcessPassthroughAttributes("Display", Nothing, Nothing)
            m_Writer.RenderBeginAndEndTags("asp:Label", True)
        End Sub

        ''' <summary>Writes the roles the control needs ("RequiredRoles") as its server-side comment.</summary>
        Protected Sub RenderAccessPermissions()
            Dim roles As String = cdfAttributes.GetPropertyString("RequiredRoles", True)
            If roles <> "" Then m_Writer.WriteLine("<%-- " & controlId & " requires roles: " & roles & " --%>")
        End Sub

        ''' <summary>The field's input control (asp:BaseClassType, a TextBox by default), with an optional client event script.</summary>
        Protected Sub RenderFieldValueControlTag(ByVal clientEvent As String, ByVal script As String)
            AddIdAndRunat(controlId)
            If clientEvent <> "" Then m_Writer.AddAttribute(clientEvent, script, False)
            ProcessPrimaryTagPassthroughAttributes(GetFinalExlusions(clientEvent), Nothing)
            m_Writer.RenderBeginAndEndTags("asp:" & If(BaseClassType, "TextBox"), True)
        End Sub

        Protected Sub RenderListControl(ByVal listType As String)
            AddIdAndRunat(controlId)
            ProcessPrimaryTagPassthroughAttributes(GetFinalExlusions("Text"), Nothing)
            m_Writer.RenderBeginAndEndTags("asp:" & listType, True)
        End Sub

        ''' <summary>The validator of the field's value (ID name + "FieldValueValidator").</summary>
        Protected Sub RenderFieldValueValidator()
            Dim validatorId As String = controlId & "FieldValueValidator"
            AddIdAndRunat(validatorId)
            m_Writer.AddAttribute("ControlToValidate", GetControlNamePrefix() & controlId, False)
            ProcessPassthroughAttributes(validatorId, New String() {"ControlToValidate"}, Nothing)
            m_Writer.RenderBeginAndEndTags("BaseClasses:FieldValueValidator", True)
        End Sub

#End Region

#Region "Place in the layout"

        Friend Function FindComponentElement(ByVal name As String) As XmlElement
            For Each node As XmlNode In m_Element.OwnerDocument.GetElementsByTagName("*")
                Dim e As XmlElement = CType(node, XmlElement)
                For Each attr As XmlAttribute In e.Attributes
                    If attr.LocalName = "NAME" AndAlso String.Equals(attr.Value, name, StringComparison.OrdinalIgnoreCase) Then Return e
                Next
            Next
            Return Nothing
        End Function

        Friend Function CreateFromElement(ByVal element As XmlElement) As ControlGenerator
            Return ComponentGenerator2.CreateComponent(element, m_Definition)
        End Function

        ''' <summary>True when a record or table tag holds this one.</summary>
        Friend Function IsContainedInPanel() As Boolean
            Dim parent As XmlNode = m_Element.ParentNode
            While TypeOf parent Is XmlElement
                Select Case parent.LocalName.ToUpperInvariant()
                    Case "RECORD", "TABLE"
                        Return True
                End Select
                parent = parent.ParentNode
            End While
            Return False
        End Function

        ''' <summary>True for a table: its tag, or its compositor's Type.</summary>
        Friend Function IsMultiRecord() As Boolean
            If m_Element.LocalName.ToUpperInvariant() = "TABLE" Then Return True
            Select Case cdfAttributes.GetAttribute("Type")
                Case "Table", "ReportTable", "ActionTable"
                    Return True
            End Select
            Return False
        End Function

        ''' <summary>True for a record or table section, whose controls get a class of their own.</summary>
        Friend Function IsComponentSectionLevel() As Boolean
            Return IsMultiRecord() OrElse m_Element.LocalName.ToUpperInvariant() = "RECORD" OrElse cdfAttributes.GetAttribute("Type") = "Record"
        End Function

        ''' <summary>The names of the enclosing named tags and this one, joined with "." (the definition's Name for the root).</summary>
        Friend Function GetFullyResolvedComponentPathName() As String
            If m_Element.ParentNode Is Nothing OrElse TypeOf m_Element.ParentNode Is XmlDocument Then
                Return GeneratedFileHelper.NormalizeName(m_Definition.GetSelfAttribute("Name"))
            End If
            Dim names As New ArrayList
            Dim node As XmlNode = m_Element
            While TypeOf node Is XmlElement AndAlso Not TypeOf node.ParentNode Is XmlDocument
                For Each attr As XmlAttribute In node.Attributes
                    If attr.LocalName = "NAME" Then names.Insert(0, GeneratedFileHelper.NormalizeName(attr.Value))
                Next
                node = node.ParentNode
            End While
            Return String.Join(".", CType(names.ToArray(GetType(String)), String()))
        End Function

        ''' <summary>The generator of the page or user control this tag belongs to.</summary>
        Friend Overridable Function ResolveRoot() As ComponentCodeGenerator
            Return CType(ComponentGenerator2.CreateComponent(m_Element.OwnerDocument.DocumentElement, m_Definition), ComponentCodeGenerator)
        End Function

#End Region

#Region "Files"

        Protected Overridable Property OutputPath() As String
            Get
                Return m_OutputPath
            End Get
            Set(ByVal value As String)
                m_OutputPath = value
            End Set
        End Property

        ''' <summary>The application namespace generated classes go in.</summary>
        Friend ReadOnly Property ApplicationClassName() As String
            Get
                Return XslCodeGenerator.ApplicationNamespace
            End Get
        End Property

        ''' <summary>The layout file (.html) the control is generated from.</summary>
        Friend Function GetAspxFileName() As String
            Return InstanceDefinition.GetLayoutPath()
        End Function

        ''' <summary>A file named name (with the generated file's extension) beside the layout file.</summary>
        Friend Function GetAspxFileName(ByVal name As String) As String
            Return Path.Combine(Path.GetDirectoryName(GetAspxFileName()), name & GetFileExtension())
        End Function

        Friend Overridable Function GetFileExtension() As String
            Return ".ascx"
        End Function

        Friend Overridable Function GetFilePath() As String
            Return GetAspxFileName(OutputPath)
        End Function

        ''' <summary>The markup file generated for the layout: .aspx for a page, .ascx otherwise.</summary>
        Friend Function GetComponentFileName() As String
            Dim root As ComponentCodeGenerator = TryCast(Me, ComponentCodeGenerator)
            Dim isPage As Boolean = root IsNot Nothing AndAlso root.GetComponentFileType() = GeneratedFileHelper.GeneratedFileType.Page
            Return Path.ChangeExtension(GetAspxFileName(), If(isPage, ".aspx", ".ascx"))
        End Function

        Private Function GetCodeFileName(ByVal generator As XslCodeGenerator, ByVal suffix As String) As String
            Dim extension As String = If(generator.LanguageValue = System.Management.CodeLanguage.VB, ".vb", ".cs")
            Return GetComponentFileName() & suffix & extension
        End Function

        Friend Function CodeFilesExist() As Boolean
            Return File.Exists(GetComponentFileName())
        End Function

        Private Sub WriteGeneratedFile(ByVal fileName As String, ByVal content As String, ByVal files As IList, ByVal messageDelegate As MessageHandler)
            File.WriteAllText(fileName, content)
            files.Add(fileName)
            If messageDelegate IsNot Nothing Then messageDelegate.Invoke(Me, New StatusMessageEventArgs("Generated " & fileName, MessageHub.MessageLevel.Information, MessageHub.MessagePriority.Low))
        End Sub

        ''' <summary>Writes the control's markup file.</summary>
        Protected Sub GenerateMarkupFile(ByVal files As IList, ByVal generator As XslCodeGenerator, ByVal messageDelegate As MessageHandler, ByVal incrementDelegate As GenerationUtilities.ProgressIncrementHandler)
            Using text As New StringWriter
                Dim markup As New BaseClasses.Web.AspxTextWriter(text)
                ' A page or user control begins with its directive, naming its code-behind class.
                Dim root As ComponentCodeGenerator = TryCast(Me, ComponentCodeGenerator)
                If root IsNot Nothing Then
                    Dim directive As New System.Text.StringBuilder(If(root.GetComponentFileType() = GeneratedFileHelper.GeneratedFileType.Page, root.DesignerFiles(), root.GetControlDirective()))
                    directive.Replace("${CodeLanguage}", If(generator.LanguageValue = System.Management.CodeLanguage.VB, "VB", "C#")).Replace("${CodeBehindFile}", Path.GetFileName(GetCodeFileName(generator, "")))
                    directive.Replace("${CultureName}", AppInfoSettings.Current.GetOptionString("Culture", Nothing, "en-US")).Replace("${AppNameSpace}", XslCodeGenerator.ApplicationNamespace).Replace("${SafeClassName}", generator.PageClassNameValue)
                    markup.AddDirective(directive.ToString())
                    ' The BaseClasses controls of the layout (the page's BasePageSettings) have their tag prefix;
                    ' those the generator writes asp: (a page size's NumberValidator) have asp too.
                    markup.AddDirective(WebMarkupConstants.PageDirectiveTemplates.BaseClassesRegister)
                    markup.AddDirective(WebMarkupConstants.PageDirectiveTemplates.BaseClassesAspRegister)
                End If
                Render(markup)
                WriteGeneratedFile(GetComponentFileName(), text.ToString(), files, messageDelegate)
            End Using
            ' One page generated: its code-behind files are not counted apart.
            If incrementDelegate IsNot Nothing Then incrementDelegate.Invoke(1)
        End Sub

        ''' <summary>Writes the code-behind class made by the code template from the definition.</summary>
        Protected Sub GenerateCodeBehindFile(ByVal files As IList, ByVal generator As XslCodeGenerator, ByVal messageDelegate As MessageHandler, ByVal incrementDelegate As GenerationUtilities.ProgressIncrementHandler)
            WriteGeneratedFile(GetCodeFileName(generator, ""), generator.CodeFunctions(m_Definition), files, messageDelegate)
        End Sub

        ''' <summary>Writes the declarations of the controls (the "safe" class) beside the code-behind.</summary>
        Protected Sub GenerateSafeClassFile(ByVal files As IList, ByVal generator As XslCodeGenerator, ByVal messageDelegate As MessageHandler, ByVal incrementDelegate As GenerationUtilities.ProgressIncrementHandler)
            WriteGeneratedFile(GetCodeFileName(generator, ".Controls"), generator.RenderPageControlsSafe(m_Definition), files, messageDelegate)
        End Sub

        ''' <summary>Reports the files the page depends on: the user controls its USE tags name.</summary>
        Protected Sub GenerateDependentFiles(ByVal files As IList, ByVal messageDelegate As MessageHandler, ByVal incrementDelegate As GenerationUtilities.ProgressIncrementHandler)
            For Each node As XmlNode In m_Element.OwnerDocument.GetElementsByTagName("*")
                If node.LocalName.ToUpperInvariant() <> "USE" Then Continue For
                For Each attr As XmlAttribute In node.Attributes
                    If attr.LocalName = "FILE" AndAlso messageDelegate IsNot Nothing Then
                        messageDelegate.Invoke(Me, New StatusMessageEventArgs("Uses " & attr.Value, MessageHub.MessageLevel.Information, MessageHub.MessagePriority.Trace))
                    End If
                Next
            Next
        End Sub

        ''' <summary>Adds the messages of generating this control (none by default).</summary>
        Protected Overridable Sub GenerateMessages(ByVal messages As IList, ByVal codeBehindGenerator As XslCodeGenerator, ByVal messageDelegate As MessageHandler, ByVal incrementDelegate As GenerationUtilities.ProgressIncrementHandler)
        End Sub

        ''' <summary>Checks the control before generation; a tag that names no compositor is reported.</summary>
        Protected Overridable Sub ValidateMessages(ByVal messages As IList, ByVal messageDelegate As MessageHandler, ByVal incrementDelegate As GenerationUtilities.ProgressIncrementHandler)
            If ComponentName <> "" AndAlso Not IsBindingExisting() Then
                messages.Add("The " & ImlTagType & " " & ComponentName & " has no entry in " & m_Definition.GetCdfPath() & ".")
            End If
        End Sub

#End Region

    End Class

End Namespace

Namespace Designer.ComponentDefinitions.Generated

    ''' <summary>A record panel: a server Panel around the record's controls.</summary>
    Friend Class GenRecord
        Inherits CodeGenerator.ControlGenerator

        Friend Sub New()
            MyBase.New()
            BaseClassType = "Panel"
        End Sub

        Protected Overrides Sub WriteContent()
            GenerateAspxTag()
        End Sub

        Friend Overrides Function IsContainer() As Boolean
            Return True
        End Function
    End Class

    ''' <summary>The text box of a search filter.</summary>
    Friend Class GenSearchFilter
        Inherits CodeGenerator.ControlGenerator

        Friend Sub New()
            MyBase.New()
            BaseClassType = "TextBox"
        End Sub
    End Class

    ''' <summary>The check box that selects a row.</summary>
    Friend Class GenSelection
        Inherits CodeGenerator.ControlGenerator

        Friend Sub New()
            MyBase.New()
            BaseClassType = "CheckBox"
        End Sub
    End Class

End Namespace

Namespace Designer

    ''' <summary>
    ''' A table: a Repeater around the row's controls. Also splits qualified field names written
    ''' Table.Field (either part may be in brackets).
    ''' </summary>
    Friend Class NameEncoder
        Inherits CodeGenerator.ControlGenerator

        Friend Sub New()
            MyBase.New()
            BaseClassType = "Repeater"
        End Sub

        Protected Overrides Sub WriteContent()
            AddIdAndRunat(controlId)
            ProcessPrimaryTagPassthroughAttributes(Exclusions, Nothing)
            m_Writer.RenderBeginTag("asp:" & BaseClassType, True)
            m_Writer.RenderBeginTag("ItemTemplate", False)
            RenderChildTags()
            m_Writer.RenderEndTag(True)
            m_Writer.RenderEndTag(True)
        End Sub

        ''' <summary>"[Orders].[OrderDate]" gives "OrderDate".</summary>
        Friend Shared Function GetFieldNameFromQualifiedFieldName(ByVal fieldName As String) As String
            Return ImlTableComponent.ExtractFieldValueFromOperandValue(fieldName)
        End Function

        ''' <summary>"[Orders].[OrderDate]" gives "Orders".</summary>
        Friend Shared Function GetUnqualifiedTableNameFromFieldName(ByVal fieldName As String) As String
            Return ImlTableComponent.ExtractUniqueFieldValueAliasFromOperandValue(fieldName)
        End Function

    End Class

End Namespace
