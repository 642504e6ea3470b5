Imports System.Xml
Imports GalvaVik.Designer.ComponentDefinitions

Namespace Designer.CodeGenerator

    ''' <summary>
    ''' One GEN tag of a layout (IML) rendered as ASP.NET markup. The tag's NAME picks its compositor
    ''' in the component definition; the compositor's passthrough attributes become attributes of
    ''' the control, and "Child:Attr" passthroughs go to the child control named Child.
    ''' </summary>
    Public Class ImlComponent

        Friend m_Element As XmlElement
        Friend m_Definition As ComponentDefinition
        Private m_Attributes As ComponentAttributeGroup
        Friend m_Writer As BaseClasses.Web.AspxTextWriter
        Private m_BaseClassType As String

        ''' <summary>Designer settings kept in a compositor's passthroughs that are not control attributes.</summary>
        Private Shared ReadOnly DesignerOnlyPassthroughs As String() = { _
            "Consumers", "ParentIdField", "ParentControlName", "ChildIdField", "ChildControlName", _
            "DataReaderSortBy", "DataReaderAlwaysSortBy", "VirtualId", "RedirectURL", "RedirectArgument", _
            "PaginationCurrentPage", "PaginationTotalItems", "PaginationTotalPages", "PaginationPageSize", _
            "HtmlEncodeWhiteSpace", "Field", "Table", "PageSize"}

        Public Sub New()
        End Sub

        ''' <summary>The ASP.NET control class the tag becomes (written as asp:BaseClassType).</summary>
        Public Property BaseClassType() As String
            Get
                Return m_BaseClassType
            End Get
            Set(ByVal value As String)
                m_BaseClassType = value
            End Set
        End Property

        Public Sub InitializeState(ByVal layoutElement As XmlElement, ByVal definition As ComponentDefinition)
            m_Element = layoutElement
            m_Definition = definition
            If definition IsNot Nothing AndAlso definition.IsCompositorExisting(ComponentName) Then
                m_Attributes = definition.GetCompositor(ComponentName)
            Else
                m_Attributes = New ComponentAttributeGroup(ComponentName, Nothing)
            End If
        End Sub

        Protected ReadOnly Property uiWriter() As BaseClasses.Web.AspxTextWriter
            Get
                Return m_Writer
            End Get
        End Property

        Protected ReadOnly Property cdfAttributes() As ComponentAttributeGroup
            Get
                Return m_Attributes
            End Get
        End Property

        ''' <summary>The NAME of the tag ("" when it has none).</summary>
        Protected ReadOnly Property ComponentName() As String
            Get
                For Each attr As XmlAttribute In m_Element.Attributes
                    If attr.LocalName = "NAME" Then Return attr.Value
                Next
                Return ""
            End Get
        End Property

        Protected ReadOnly Property controlId() As String
            Get
                Return ComponentName
            End Get
        End Property

        Protected ReadOnly Property ImlTagPrefix() As String
            Get
                Return m_Element.Prefix
            End Get
        End Property

        Protected ReadOnly Property ImlTagType() As String
            Get
                Return m_Element.LocalName
            End Get
        End Property

        Protected ReadOnly Property Exclusions() As String()
            Get
                Return DesignerOnlyPassthroughs
            End Get
        End Property

        Protected Function GetFinalExlusions(ByVal ParamArray more As String()) As String()
            Dim list As New ArrayList(DesignerOnlyPassthroughs)
            If more IsNot Nothing Then list.AddRange(more)
            Return CType(list.ToArray(GetType(String)), String())
        End Function

        Friend ReadOnly Property G10NRoutines() As ImlLocalizer
            Get
                Return New ImlLocalizer
            End Get
        End Property

        ''' <summary>
        ''' The prefix of the ID another control of this tag uses to point at a child control. The
        ''' children are written in the same naming container, so their own ID is enough.
        ''' </summary>
        Protected Function GetControlNamePrefix() As String
            Return ""
        End Function

        Friend Function GetTableLoader() As TableDefinitionLoader
            Return New TableDefinitionLoader()
        End Function

        Public Overridable Function IsBindingExisting() As Boolean
            Return m_Definition IsNot Nothing AndAlso m_Definition.IsCompositorExisting(ComponentName)
        End Function

        ''' <summary>Writes the tag: a start comment, the control, an end comment.</summary>
        Public Overridable Sub RenderTags(ByVal writer As BaseClasses.Web.AspxTextWriter)
            m_Writer = writer
            RenderStartComment()
            RenderPrimaryTag()
            RenderEndComment()
        End Sub

        Protected Overridable Sub RenderStartComment()
            If ComponentName <> "" Then uiWriter.Write("<%-- Begin " & ImlTagType & " " & ComponentName & " --%>")
        End Sub

        Protected Overridable Sub RenderEndComment()
            If ComponentName <> "" Then uiWriter.Write("<%-- End " & ImlTagType & " " & ComponentName & " --%>")
        End Sub

        ''' <summary>By default the tag becomes one asp:BaseClassType control with its passthrough attributes.</summary>
        Protected Overridable Sub RenderPrimaryTag()
            AddIdAndRunat(controlId)
            ProcessPrimaryTagPassthroughAttributes(Exclusions, Nothing)
            uiWriter.RenderBeginAndEndTags("asp:" & BaseClassType, True)
        End Sub

        Protected Sub AddIdAndRunat(ByVal id As String)
            uiWriter.AddAttribute("ID", id, False)
            uiWriter.AddAttribute("runat", "server", False)
        End Sub

        ''' <summary>Adds the compositor's own passthroughs (names without ":") except the excluded ones, then extra (name to value).</summary>
        Protected Sub ProcessPrimaryTagPassthroughAttributes(ByVal excluded As String(), ByVal extra As IDictionary)
            For Each entry As DictionaryEntry In cdfAttributes.PassthroughList
                Dim name As String = CStr(entry.Key)
                If name.IndexOf(":"c) >= 0 OrElse IsExcluded(name, excluded) Then Continue For
                uiWriter.AddAttribute(name, CType(entry.Value, PassthroughValue).GetResolvedValue(False), True)
            Next
            AddExtra(extra)
        End Sub

        ''' <summary>Adds the passthroughs written "childName:Attr" as Attr, except the excluded ones, then extra.</summary>
        Protected Sub ProcessPassthroughAttributes(ByVal childName As String, Optional ByVal excluded As String() = Nothing, Optional ByVal extra As IDictionary = Nothing)
            Dim prefix As String = childName & ":"
            For Each entry As DictionaryEntry In cdfAttributes.PassthroughList
                Dim name As String = CStr(entry.Key)
                If Not name.StartsWith(prefix, StringComparison.OrdinalIgnoreCase) Then Continue For
                name = name.Substring(prefix.Length)
                If IsExcluded(name, excluded) Then Continue For
                uiWriter.AddAttribute(name, CType(entry.Value, PassthroughValue).GetResolvedValue(False), True)
            Next
            AddExtra(extra)
        End Sub

        Private Sub AddExtra(ByVal extra As IDictionary)
            If extra Is Nothing Then Return
            For Each entry As DictionaryEntry In extra
                uiWriter.AddAttribute(CStr(entry.Key), CStr(entry.Value), True)
            Next
        End Sub

        Private Shared Function IsExcluded(ByVal name As String, ByVal excluded As String()) As Boolean
            If excluded Is Nothing Then Return False
            For Each e As String In excluded
                If e IsNot Nothing AndAlso String.Equals(e, name, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function

        ''' <summary>Writes the tag's content: text as it stands, each GEN tag through its own component.</summary>
        Protected Sub RenderChildTags()
            For Each child As XmlNode In m_Element.ChildNodes
                If TypeOf child Is XmlElement Then
                    Dim component As ImlComponent = ImlComponentFactory.GetImlComponent(CType(child, XmlElement), m_Definition)
                    If component IsNot Nothing Then component.RenderTags(uiWriter)
                ElseIf child.NodeType = XmlNodeType.Text OrElse child.NodeType = XmlNodeType.Whitespace OrElse child.NodeType = XmlNodeType.SignificantWhitespace Then
                    uiWriter.Write(child.Value)
                End If
            Next
        End Sub

    End Class

    ''' <summary>
    ''' Localized texts for generated markup, from the application's resources (set Resources), else
    ''' from the resource library (ProjectTemplates\Resources) in the application's message culture;
    ''' "{name}" in a text is replaced by the value of name. A key without a text gives the key.
    ''' </summary>
    Friend Class ImlLocalizer
        Friend Shared Resources As System.Resources.ResourceManager

        Friend Function GetLocalizedString(ByVal key As String, ByVal replacements As Hashtable) As String
            Dim text As String = Nothing
            If Resources IsNot Nothing Then text = Resources.GetString(key) Else text = BaseClasses.Resources.ResxResourceManager.Create("ProjectTemplate", SharedUtils.GetCombinedPath("ProjectTemplates\Resources", "", ""), Nothing).GetString(key, New Globalization.CultureInfo(AppInfoSettings.Current.GetOptionString("UICulture", Nothing, "")))
            If text Is Nothing Then Return key
            If replacements IsNot Nothing Then
                For Each entry As DictionaryEntry In replacements
                    text = text.Replace("{" & CStr(entry.Key) & "}", CStr(entry.Value))
                Next
            End If
            Return text
        End Function
    End Class

    ''' <summary>A panel (page, user control, menu …): its content is its child tags.</summary>
    Public Class ImlBasePanelComponent
        Inherits ImlComponent

        Public Sub New()
            MyBase.New()
        End Sub

        Protected Overrides Sub RenderPrimaryTag()
            RenderChildTags()
        End Sub

        Protected Overrides Sub RenderStartComment()
        End Sub

        Protected Overrides Sub RenderEndComment()
        End Sub

        ''' <summary>The extension of the markup file the panel is written to.</summary>
        Protected Overridable Function GetCodeInFrontExtension() As String
            Return ".ascx"
        End Function

        ''' <summary>
        ''' Writes the panel's markup beside its layout file (Orders.html gives Orders.ascx, or
        ''' Orders.aspx for a page) and reports the file written.
        ''' </summary>
        Protected Overridable Sub CreateCodeInFront(ByVal messages As IList, ByVal messageDelegate As SectionHandler)
            Dim target As String = IO.Path.ChangeExtension(InstanceDefinition.GetLayoutPath(), GetCodeInFrontExtension())
            Using text As New IO.StringWriter
                Using writer As New BaseClasses.Web.AspxTextWriter(text)
                    RenderTags(writer)
                End Using
                IO.File.WriteAllText(target, text.ToString())
            End Using
            Dim message As String = "Generated " & target
            If messages IsNot Nothing Then messages.Add(message)
            If messageDelegate IsNot Nothing Then messageDelegate.Invoke(Me, New StatusMessageEventArgs(message, MessageHub.MessageLevel.Information, MessageHub.MessagePriority.Normal))
        End Sub

    End Class

    ''' <summary>The root panel of a page; written to an .aspx file.</summary>
    Public Class ImlPageComponent
        Inherits ImlBasePanelComponent

        Protected Overrides Function GetCodeInFrontExtension() As String
            Return ".aspx"
        End Function
    End Class

    ''' <summary>A record panel: a server container holding the record's controls.</summary>
    Public Class ImlRecordComponent
        Inherits ImlComponent

        Public Sub New()
            MyBase.New()
            BaseClassType = "Panel"
        End Sub

        Protected Overrides Sub RenderPrimaryTag()
            AddIdAndRunat(controlId)
            ProcessPrimaryTagPassthroughAttributes(Exclusions, Nothing)
            uiWriter.RenderBeginTag("asp:" & BaseClassType, True)
            RenderChildTags()
            uiWriter.RenderEndTag(True)
        End Sub
    End Class

    ''' <summary>The value of a field, shown in a Literal; a TextBox where its FieldDisplayStyle is TextBox.</summary>
    Public Class ImlFieldValueComponent
        Inherits ImlComponent

        Public Sub New()
            MyBase.New()
            BaseClassType = "Literal"
        End Sub

        Protected Overrides Sub RenderPrimaryTag()
            If cdfAttributes.GetAttribute("FieldDisplayStyle") = "TextBox" Then BaseClassType = "TextBox"
            MyBase.RenderPrimaryTag()
        End Sub
    End Class

End Namespace

Namespace Designer

    ''' <summary>
    ''' A table panel: a Repeater whose item template holds the row's controls. Also reads the
    ''' field references of filter operands, written Alias.Field (either part may be in brackets).
    ''' </summary>
    Public Class ImlTableComponent
        Inherits CodeGenerator.ImlComponent

        Public Sub New()
            MyBase.New()
            BaseClassType = "Repeater"
        End Sub

        Protected Overrides Sub RenderPrimaryTag()
            AddIdAndRunat(controlId)
            ProcessPrimaryTagPassthroughAttributes(Exclusions, Nothing)
            uiWriter.RenderBeginTag("asp:" & BaseClassType, True)
            uiWriter.RenderBeginTag("ItemTemplate", False)
            RenderChildTags()
            uiWriter.RenderEndTag(True)
            uiWriter.RenderEndTag(True)
        End Sub

        Private Shared Function SplitOperand(ByVal operandValue As String) As String()
            Dim value As String = If(operandValue, "")
            Dim dot As Integer = value.LastIndexOf("."c)
            If value.EndsWith("]") AndAlso value.LastIndexOf("[") > 0 Then dot = value.LastIndexOf("[") - 1
            If dot < 0 Then Return New String() {"", value.Trim("["c, "]"c)}
            Return New String() {value.Substring(0, dot).Trim("["c, "]"c), value.Substring(dot + 1).Trim("["c, "]"c)}
        End Function

        ''' <summary>"Orders.OrderDate" gives "Orders".</summary>
        Public Shared Function ExtractUniqueFieldValueAliasFromOperandValue(ByVal operandValue As String) As String
            Return SplitOperand(operandValue)(0)
        End Function

        ''' <summary>"Orders.OrderDate" gives "OrderDate".</summary>
        Public Shared Function ExtractFieldValueFromOperandValue(ByVal operandValue As String) As String
            Return SplitOperand(operandValue)(1)
        End Function

    End Class

    ''' <summary>The component definition and layout file code is being generated for.</summary>
    Friend Class InstanceDefinition
        Friend Shared CdfPath As String = ""
        Friend Shared LayoutPath As String = ""

        Friend Shared Function GetCdfPath() As String
            Return CdfPath
        End Function

        Friend Shared Function GetLayoutPath() As String
            Return LayoutPath
        End Function
    End Class

End Namespace
