Imports System.IO
Imports System.Xml
Imports GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes
Imports GalvaVik.Designer.ComponentDefinitions.Generated

Namespace Designer.ComponentDefinitions

    ''' <summary>
    ''' The component definition of a page or control (the .xml file beside its IML markup): the
    ''' definition's own attributes and event bindings ("Self"), an optional page definition text,
    ''' and the compositors, one attribute group per named component of the markup.
    ''' File form:
    ''' &lt;ComponentDefinition&gt;&lt;Self …/&gt;&lt;PageDefinition&gt;…&lt;/PageDefinition&gt;&lt;Compositor Name="…" Type="…"&gt;…&lt;/Compositor&gt;…&lt;/ComponentDefinition&gt;
    ''' </summary>
    Public Class ComponentDefinition

        Friend Const RootElementName As String = "ComponentDefinition"

        Private m_Self As New ComponentAttributeGroup(CType(Nothing, XmlElement))
        Private m_Groups As New Specialized.ListDictionary(StringComparer.OrdinalIgnoreCase)
        Private m_PageDefinition As String
        Private m_CdfPath As String = ""

        Public Sub New()
        End Sub

        ''' <summary>Loads the definition file at path; a path with no file yet gives an empty definition for it.</summary>
        Public Sub New(ByVal path As String)
            ' The path is kept even when no file exists yet, so GetCdfPath and the error text in
            ' GetRequiredCompositor report it before anything has been saved.
            m_CdfPath = path
            ' With no file the definition keeps its field initial values: no compositors, a Self
            ' group built from no element, and no page definition.
            If File.Exists(path) Then
                FromStrXml(File.ReadAllText(path))
            End If
        End Sub

#Region "Load and save"

        ''' <summary>
        ''' LoadXml throws on malformed text before Load runs, so bad input leaves the current
        ''' contents untouched. The root element's name is not checked.
        ''' </summary>
        Public Sub FromStrXml(ByVal xml As String)
            Dim doc As New XmlDocument
            doc.LoadXml(xml)
            Load(doc.DocumentElement)
        End Sub

        Private Sub Load(ByVal root As XmlElement)
            ' All three parts are reset before reading, so nothing from an earlier load survives.
            ' The path in m_CdfPath is kept.
            m_Groups.Clear()
            m_Self = New ComponentAttributeGroup(CType(Nothing, XmlElement))
            m_PageDefinition = Nothing
            ' Only element children count; comments, text and whitespace are skipped, and elements
            ' with other names are ignored, so ToXmlDocument will not write them back. If Self
            ' appears twice, the last one wins.
            For Each child As XmlNode In root.ChildNodes
                Dim e As XmlElement = TryCast(child, XmlElement)
                If e Is Nothing Then Continue For
                Select Case e.Name
                    Case "Self"
                        m_Self = New ComponentAttributeGroup(e)
                    Case "PageDefinition"
                        m_PageDefinition = e.InnerText
                    Case "Compositor"
                        ' Compositors are keyed by their Name attribute. A later compositor with
                        ' the same name, compared without case, replaces an earlier one, and one
                        ' with no Name attribute is stored under "".
                        m_Groups(e.GetAttribute("Name")) = New ComponentAttributeGroup(e)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Builds a new document each time. Self is always written, PageDefinition only when it is
        ''' not Nothing, and then one "Compositor" element per group. The dictionary key itself is
        ''' not written, so on reload each group is keyed by its own Name attribute.
        ''' </summary>
        Public Function ToXmlDocument() As XmlDocument
            Dim doc As New XmlDocument
            doc.AppendChild(doc.CreateXmlDeclaration("1.0", "utf-8", Nothing))
            Dim root As XmlElement = doc.CreateElement(RootElementName)
            doc.AppendChild(root)
            root.AppendChild(m_Self.ToElement(doc, "Self"))
            If m_PageDefinition IsNot Nothing Then
                Dim p As XmlElement = doc.CreateElement("PageDefinition")
                p.InnerText = m_PageDefinition
                root.AppendChild(p)
            End If
            For Each entry As DictionaryEntry In m_Groups
                root.AppendChild(CType(entry.Value, ComponentAttributeGroup).ToElement(doc, "Compositor"))
            Next
            Return doc
        End Function

        Public Function ToStrXml() As String
            Using sw As New StringWriter
                ' Only the root element is written, so the text has no XML declaration. Clone and
                ' GetCompDefFromXMLStr read this form back.
                Using xw As XmlWriter = XmlWriter.Create(sw, New XmlWriterSettings With {.Indent = True, .OmitXmlDeclaration = True})
                    ToXmlDocument().DocumentElement.WriteTo(xw)
                End Using
                Return sw.ToString()
            End Using
        End Function

        ''' <summary>Writes the definition to path, which becomes its path.</summary>
        Public Sub PrintToFile(ByVal path As String)
            ' UTF8Encoding(False) writes no byte order mark; the declaration added by
            ' ToXmlDocument still names utf-8.
            Dim settings As New XmlWriterSettings With {.Indent = True, .Encoding = New System.Text.UTF8Encoding(False)}
            Using xw As XmlWriter = XmlWriter.Create(path, settings)
                ToXmlDocument().Save(xw)
            End Using
            ' The path is updated only after a successful write, so a failed save keeps the
            ' previous path.
            m_CdfPath = path
        End Sub

        Public Function GetCdfPath() As String
            Return m_CdfPath
        End Function

        ''' <summary>
        ''' Does not use this instance. The returned definition has an empty path.
        ''' </summary>
        Public Function GetCompDefFromXMLStr(ByVal xml As String) As ComponentDefinition
            Dim def As New ComponentDefinition
            def.FromStrXml(xml)
            Return def
        End Function

        ''' <summary>The compositors of another definition given as XML text, by name.</summary>
        Public Function GetSubComponentAttributeGroups(ByVal xml As String) As IDictionary
            ' Returns the live dictionary of a temporary definition, so changes to it do not reach
            ' this one.
            Return GetCompDefFromXMLStr(xml).GetAttributeGroups()
        End Function

        Public Function Clone() As ComponentDefinition
            ' The copy is rebuilt from text, so it shares no group objects with this definition. A
            ' compositor is keyed in the copy by its Name attribute, which may differ from its key
            ' here (see AddCompositor).
            Dim def As ComponentDefinition = GetCompDefFromXMLStr(ToStrXml())
            ' The path is not carried in the XML, so it is copied by hand.
            def.m_CdfPath = m_CdfPath
            Return def
        End Function

#End Region

#Region "Self"

        Public Function GetSelfAttribute(ByVal name As String) As String
            Return m_Self.GetAttribute(name)
        End Function

        Public Function IsSelfAttributeExisting(ByVal name As String) As Boolean
            Return m_Self.IsAttributePresent(name)
        End Function

        Public Sub CreateOrUpdateSelfAttribute(ByVal name As String, ByVal value As String)
            m_Self.CreateOrUpdateAttribute(name, value)
        End Sub

        Public Sub UpdateSelfAttribute(ByVal name As String, ByVal value As String)
            m_Self.UpdateAttribute(name, value)
        End Sub

        Public Sub RemoveSelfAttribute(ByVal name As String)
            m_Self.RemoveAttribute(name)
        End Sub

        Public Function GetEventBindingsForSelf() As ArrayList
            ' The live list is returned, so changes to it change Self directly.
            Return m_Self.eventBindings
        End Function

        Public Sub setEventBindingsInSelf(ByVal bindings As ICollection)
            m_Self.eventBindings = AsArrayList(bindings)
        End Sub

        ''' <summary>A list of bindings as the ArrayList the groups keep: an ArrayList itself, else a copy (of an array).</summary>
        Private Shared Function AsArrayList(ByVal bindings As ICollection) As ArrayList
            ' An ArrayList is stored by reference and stays shared with the caller, another
            ' collection such as an array is copied into a new ArrayList, and Nothing passes
            ' through as Nothing.
            If bindings Is Nothing OrElse TypeOf bindings Is ArrayList Then Return CType(bindings, ArrayList)
            Return New ArrayList(bindings)
        End Function

        Public Function GetPageDefinition() As String
            Return m_PageDefinition
        End Function

        ''' <summary>Sets the page definition text; with overwrite False an existing one is kept.</summary>
        Public Sub SetPageDefinition(ByVal pageDefinition As String, ByVal overwrite As Boolean)
            ' "Existing" means not Nothing. A page definition of "", such as one loaded from an
            ' empty PageDefinition element, is kept when overwrite is False.
            If overwrite OrElse m_PageDefinition Is Nothing Then m_PageDefinition = pageDefinition
        End Sub

#End Region

#Region "Compositors"

        ''' <summary>
        ''' The getter returns the live dictionary. The setter copies the entries into that same
        ''' dictionary, so references taken from the getter stay valid, and Nothing just clears it.
        ''' Keys are taken as given and not checked against the groups' Name attributes.
        ''' </summary>
        Public Property subComponentAttributeGroups() As IDictionary
            Get
                Return m_Groups
            End Get
            Set(ByVal value As IDictionary)
                m_Groups.Clear()
                If value Is Nothing Then Return
                For Each entry As DictionaryEntry In value
                    m_Groups(entry.Key) = entry.Value
                Next
            End Set
        End Property

        Public Function GetAttributeGroups() As IDictionary
            Return m_Groups
        End Function

        Public Function IsCompositorExisting(ByVal name As String) As Boolean
            ' The Nothing check comes first because ListDictionary throws on a null key. Matching
            ' ignores case.
            Return name IsNot Nothing AndAlso m_Groups.Contains(name)
        End Function

        ''' <summary>The named compositor, or Nothing.</summary>
        Public Function GetCompositor(ByVal name As String) As ComponentAttributeGroup
            If name Is Nothing Then Return Nothing
            ' The ListDictionary indexer gives Nothing for an unknown key, and that Nothing is
            ' what this method returns.
            Return CType(m_Groups(name), ComponentAttributeGroup)
        End Function

        Public Function GetCompositors() As ComponentAttributeGroup()
            ' The array is a snapshot in dictionary order. Adding or removing compositors later
            ' does not change it, but its elements are the same group objects.
            Dim list As New ArrayList(m_Groups.Values)
            Return CType(list.ToArray(GetType(ComponentAttributeGroup)), ComponentAttributeGroup())
        End Function

        Public Sub AddCompositor(ByVal name As String, ByVal group As ComponentAttributeGroup)
            ' Name is filled in only when the group has none. A group that already carries another
            ' Name is stored under the given key here but under its own Name after a save and
            ' reload. An existing compositor with the same key, compared without case, is
            ' replaced.
            If Not group.IsAttributePresent("Name") Then group.CreateOrUpdateAttribute("Name", name)
            m_Groups(name) = group
        End Sub

        Public Sub RemoveCompositor(ByVal name As String)
            m_Groups.Remove(name)
        End Sub

        ''' <summary>
        ''' An unknown old name does nothing. The old entry is removed before the new one is added,
        ''' so a rename that changes only case, such as "grid1" to "Grid1", works. A different
        ''' compositor already named newName is replaced.
        ''' </summary>
        Public Sub RenameCompositor(ByVal oldName As String, ByVal newName As String)
            Dim group As ComponentAttributeGroup = GetCompositor(oldName)
            If group Is Nothing Then Return
            m_Groups.Remove(oldName)
            ' Updating the Name attribute keeps the new key after a save and reload, since Load
            ' keys by that attribute.
            group.CreateOrUpdateAttribute("Name", newName)
            m_Groups(newName) = group
        End Sub

        ''' <summary>Compositors that match every criterion: a NameValuePair (attribute and value) or a plain Type name; no criteria (Nothing) selects all.</summary>
        Public Function SelectCompositors(ByVal criteria As ArrayList) As IList
            ' A group is selected only if every criterion matches, comparing without case. For
            ' example, criteria {"Table", NameValuePair("Caption", "Orders")} selects groups whose
            ' Type is "Table" and whose Caption is "Orders". An empty list or Nothing selects
            ' every group.
            Dim result As New ArrayList
            For Each group As ComponentAttributeGroup In m_Groups.Values
                Dim matches As Boolean = True
                For Each criterion As Object In If(criteria, New ArrayList)
                    ' A plain criterion is compared against the Type attribute, so "Type" is the
                    ' default attribute name.
                    Dim name As String = "Type", value As String
                    If TypeOf criterion Is NameValuePair Then
                        name = CType(criterion, NameValuePair).Name
                        value = CType(criterion, NameValuePair).Value
                    Else
                        value = CStr(criterion)
                    End If
                    ' The first failing criterion stops the inner loop for this group.
                    If Not String.Equals(group.GetAttribute(name), value, StringComparison.OrdinalIgnoreCase) Then
                        matches = False
                        Exit For
                    End If
                Next
                If matches Then result.Add(group)
            Next
            Return result
        End Function

        Public Function GetCompositorAttribute(ByVal compositorName As String, ByVal attributeName As String) As String
            ' An unknown compositor throws ArgumentException here and in the other setters that
            ' use GetRequiredCompositor. IsCompositorAttributeExisting returns False instead, and
            ' RemoveCompositorPassthroughAttribute does nothing.
            Return GetRequiredCompositor(compositorName).GetAttribute(attributeName)
        End Function

        Public Function IsCompositorAttributeExisting(ByVal compositorName As String, ByVal attributeName As String) As Boolean
            Return IsCompositorExisting(compositorName) AndAlso GetCompositor(compositorName).IsAttributePresent(attributeName)
        End Function

        Public Sub CreateOrUpdateCompositorAttribute(ByVal compositorName As String, ByVal attributeName As String, ByVal value As String)
            GetRequiredCompositor(compositorName).CreateOrUpdateAttribute(attributeName, value)
        End Sub

        Public Function GetCompositorPassthroughAttribute(ByVal compositorName As String, ByVal attributeName As String) As String
            Return GetRequiredCompositor(compositorName).GetPassthroughAttribute(attributeName)
        End Function

        Public Sub CreateOrUpdateCompositorPassthroughAttribute(ByVal compositorName As String, ByVal attributeName As String, ByVal value As String)
            GetRequiredCompositor(compositorName).CreateOrUpdatePassthroughAttribute(attributeName, value)
        End Sub

        Public Sub CreateOrUpdateCompositorPassthroughAttribute(ByVal compositorName As String, ByVal attributeName As String, ByVal value As String, ByVal type As PassThroughValueType)
            ' The enum is passed on by member name; for example, PassThroughValueType.Expression
            ' becomes "Expression".
            GetRequiredCompositor(compositorName).CreateOrUpdatePassthroughAttribute(attributeName, value, type.ToString())
        End Sub

        Public Sub RemoveCompositorPassthroughAttribute(ByVal compositorName As String, ByVal attributeName As String, ByVal ignoreCase As Boolean)
            If IsCompositorExisting(compositorName) Then GetCompositor(compositorName).RemoveProperty(attributeName, ignoreCase)
        End Sub

        Public Sub setEventBindingsInCompositor(ByVal compositorName As String, ByVal bindings As ICollection)
            ' Bindings follow the same rule as Self: an ArrayList is shared with the caller, while
            ' other collections are copied.
            GetRequiredCompositor(compositorName).eventBindings = AsArrayList(bindings)
        End Sub

        Public Sub setQueryDefinitionInCompositor(ByVal compositorName As String, ByVal query As QueryDefinition)
            GetRequiredCompositor(compositorName).QueryDefinition = query
        End Sub

        Private Function GetRequiredCompositor(ByVal name As String) As ComponentAttributeGroup
            Dim group As ComponentAttributeGroup = GetCompositor(name)
            If group Is Nothing Then
                ' The message names the file path, which is empty for a definition never loaded
                ' from or saved to a path. A Nothing name also lands here, because GetCompositor
                ' returns Nothing for it.
                Throw New ArgumentException("The compositor " & name & " does not exist in " & m_CdfPath & ".")
            End If
            Return group
        End Function

#End Region

    End Class

End Namespace
