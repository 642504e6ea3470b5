Imports System.Xml
Imports GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes
Imports GalvaVik.Designer.ComponentDefinitions.Generated

Namespace Designer.ComponentDefinitions

    ''' <summary>
    ''' One compositor of a component definition (or the definition's own "Self" group): plain
    ''' attributes (Name, Type, Table …), typed passthrough attributes (also called properties),
    ''' event bindings, queries and substitution variables. Saved as one XML element.
    ''' </summary>
    Public Class ComponentAttributeGroup

        ''' <summary>
        ''' Keys compare without regard to case, so "name" and "Name" are the same attribute. A
        ''' ListDictionary searches linearly and adds new keys at the end, so ToElement writes
        ''' attributes in the order they were first set.
        ''' </summary>
        Private m_Attributes As New Specialized.ListDictionary(StringComparer.OrdinalIgnoreCase)
        ''' <summary>
        ''' Passthrough keys compare by exact case, so "Width" and "width" can both exist. FindKey
        ''' adds the optional case-insensitive lookup on top of this.
        ''' </summary>
        Private m_Passthrough As New Specialized.ListDictionary(StringComparer.Ordinal)
        Private m_EventBindings As New ArrayList
        Private m_Querys As New ArrayList
        Private m_QueryDefinition As QueryDefinition
        ''' <summary>
        ''' Unlike the other lists, this one stays Nothing until a Variable element is read or the
        ''' setter assigns a list. ToElement and the property getter both have to allow for Nothing.
        ''' </summary>
        Private m_SubstitutionVariables As ArrayList

        Public Sub New(ByVal name As String, ByVal type As String)
            ' A Nothing name leaves Name absent. GetAttribute then returns "", so IsEventProducer
            ' is false for such a group.
            If name IsNot Nothing Then m_Attributes("Name") = name
            If type IsNot Nothing Then m_Attributes("Type") = type
        End Sub

        ''' <summary>Reads a group from its element; Nothing gives an empty group.</summary>
        Public Sub New(ByVal element As XmlElement)
            If element Is Nothing Then Return
            For Each attr As XmlAttribute In element.Attributes
                ' Keys are stored as spelled in the XML. The case-insensitive dictionary still
                ' finds them under any casing.
                m_Attributes(attr.Name) = attr.Value
            Next
            For Each child As XmlNode In element.ChildNodes
                Dim e As XmlElement = TryCast(child, XmlElement)
                If e Is Nothing Then Continue For
                ' Elements with other names are skipped. For repeated Passthrough names, or more
                ' than one Query element, the last one read wins.
                Select Case e.Name
                    Case "Passthrough"
                        m_Passthrough(e.GetAttribute("Name")) = New PassthroughValue(e.InnerText, e.GetAttribute("Type"))
                    Case "EventBinding"
                        ' Bindings keep document order, and duplicates are kept.
                        m_EventBindings.Add(New ProducerConsumerPair(e.GetAttribute("Producer"), e.GetAttribute("Consumer")))
                    Case "Query"
                        m_QueryDefinition = QueryDefinition.FromElement(e)
                    Case "NamedQuery"
                        m_Querys.Add(QueryDefinition.FromElement(e))
                    Case "Variable"
                        If m_SubstitutionVariables Is Nothing Then m_SubstitutionVariables = New ArrayList
                        m_SubstitutionVariables.Add(SubstitutionsTypeVariable.FromElement(e))
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Writes attributes first, then Passthrough, EventBinding, Query, NamedQuery and Variable
        ''' children. These are the same element names the XmlElement constructor reads, so a group
        ''' survives a round trip; elementName only matters to the caller.
        ''' </summary>
        Friend Function ToElement(ByVal doc As XmlDocument, ByVal elementName As String) As XmlElement
            Dim e As XmlElement = doc.CreateElement(elementName)
            For Each entry As DictionaryEntry In m_Attributes
                e.SetAttribute(CStr(entry.Key), CStr(entry.Value))
            Next
            For Each entry As DictionaryEntry In m_Passthrough
                Dim pv As PassthroughValue = CType(entry.Value, PassthroughValue)
                Dim p As XmlElement = doc.CreateElement("Passthrough")
                p.SetAttribute("Name", CStr(entry.Key))
                p.SetAttribute("Type", pv.Type)
                p.InnerText = pv.Value
                e.AppendChild(p)
            Next
            For Each pair As ProducerConsumerPair In m_EventBindings
                Dim b As XmlElement = doc.CreateElement("EventBinding")
                b.SetAttribute("Producer", pair.Producer)
                b.SetAttribute("Consumer", pair.Consumer)
                e.AppendChild(b)
            Next
            ' Only the single default query is written as "Query". Named queries go out as
            ' "NamedQuery", so the reader puts each back in the right slot.
            If m_QueryDefinition IsNot Nothing Then e.AppendChild(m_QueryDefinition.ToElement(doc, "Query"))
            For Each q As QueryDefinition In m_Querys
                e.AppendChild(q.ToElement(doc, "NamedQuery"))
            Next
            If m_SubstitutionVariables IsNot Nothing Then
                For Each v As SubstitutionsTypeVariable In m_SubstitutionVariables
                    e.AppendChild(v.ToElement(doc))
                Next
            End If
            Return e
        End Function

#Region "Attributes"

        ''' <summary>
        ''' An absent attribute and one set to "" both give "". Use IsAttributePresent when the
        ''' difference matters.
        ''' </summary>
        Public Function GetAttribute(ByVal name As String) As String
            Dim value As Object = m_Attributes(name)
            If value Is Nothing Then Return ""
            Return CStr(value)
        End Function

        Public Function IsAttributePresent(ByVal name As String) As Boolean
            Return m_Attributes.Contains(name)
        End Function

        ''' <summary>
        ''' Adds the attribute if missing and overwrites it otherwise; the key match ignores case.
        ''' </summary>
        Public Sub CreateOrUpdateAttribute(ByVal name As String, ByVal value As String)
            m_Attributes(name) = value
        End Sub

        ''' <summary>Changes an attribute that is already there; an absent one is left absent.</summary>
        Public Sub UpdateAttribute(ByVal name As String, ByVal value As String)
            If m_Attributes.Contains(name) Then m_Attributes(name) = value
        End Sub

        Public Sub RemoveAttribute(ByVal name As String)
            m_Attributes.Remove(name)
        End Sub

        ''' <summary>
        ''' Returns the live dictionary rather than a copy, so changes made through it change this
        ''' group and what ToElement writes.
        ''' </summary>
        Public Function GetAttributes() As IDictionary
            Return m_Attributes
        End Function

        ''' <summary>
        ''' Returns the group itself, so callers can reach the attribute methods through this
        ''' property.
        ''' </summary>
        Public ReadOnly Property Attributes() As ComponentAttributeGroup
            Get
                Return Me
            End Get
        End Property

#End Region

#Region "Passthrough attributes (properties)"

        ''' <summary>
        ''' An exact match is tried first. With ignoreCase, keys are scanned in insertion order and
        ''' the first case-insensitive match is returned with its stored spelling. For example, with
        ''' keys "Width" then "width", a lookup for "WIDTH" returns "Width". Nothing means not
        ''' found.
        ''' </summary>
        Private Function FindKey(ByVal name As String, ByVal ignoreCase As Boolean) As String
            If m_Passthrough.Contains(name) Then Return name
            If ignoreCase Then
                For Each key As String In m_Passthrough.Keys
                    If String.Equals(key, name, StringComparison.OrdinalIgnoreCase) Then Return key
                Next
            End If
            Return Nothing
        End Function

        Public Function IsPassthroughAttributePresent(ByVal name As String, Optional ByVal ignoreCase As Boolean = False) As Boolean
            Return FindKey(name, ignoreCase) IsNot Nothing
        End Function

        ''' <summary>
        ''' Same result as IsPassthroughAttributePresent; ignoreCase is required here.
        ''' </summary>
        Public Function IsPropertyExists(ByVal name As String, ByVal ignoreCase As Boolean) As Boolean
            Return IsPassthroughAttributePresent(name, ignoreCase)
        End Function

        Public Function GetProperty(ByVal name As String, ByVal ignoreCase As Boolean) As PassthroughValue
            Dim key As String = FindKey(name, ignoreCase)
            If key Is Nothing Then Return Nothing
            Return CType(m_Passthrough(key), PassthroughValue)
        End Function

        ''' <summary>
        ''' Same as GetProperty: the stored PassthroughValue object itself, or Nothing.
        ''' </summary>
        Public Function GetRawPassthroughAttributeValueWithType(ByVal name As String, ByVal ignoreCase As Boolean) As PassthroughValue
            Return GetProperty(name, ignoreCase)
        End Function

        ''' <summary>The value of a passthrough attribute, or "" when it is absent.</summary>
        Public Function GetPassthroughAttribute(ByVal name As String, Optional ByVal ignoreCase As Boolean = False) As String
            Dim pv As PassthroughValue = GetProperty(name, ignoreCase)
            If pv Is Nothing Then Return ""
            Return pv.Value
        End Function

        Public Function GetPropertyString(ByVal name As String, ByVal ignoreCase As Boolean) As String
            Return GetPassthroughAttribute(name, ignoreCase)
        End Function

        ''' <summary>
        ''' The lookup here always matches case exactly. So "width" next to an existing "Width" adds
        ''' a second entry rather than updating it.
        ''' </summary>
        Public Sub CreateOrUpdatePassthroughAttribute(ByVal name As String, ByVal value As String, Optional ByVal type As String = Nothing)
            Dim key As String = FindKey(name, False)
            If key Is Nothing Then
                m_Passthrough(name) = New PassthroughValue(value, If(type, PassthroughValue.DefaultType))
            Else
                ' The existing entry is changed in place. A Nothing type keeps its current Type,
                ' while a new entry falls back to PassthroughValue.DefaultType.
                Dim pv As PassthroughValue = CType(m_Passthrough(key), PassthroughValue)
                pv.Value = value
                If type IsNot Nothing Then pv.Type = type
            End If
        End Sub

        ''' <summary>Sets a property from a typed value (PassthroughValue) or a plain string.</summary>
        Public Sub AddOrModifyProperty(ByVal name As String, ByVal value As Object, ByVal ignoreCase As Boolean)
            ' With ignoreCase, an existing key keeps its stored spelling, so "WIDTH" updates
            ' "Width" instead of adding a key.
            Dim key As String = FindKey(name, ignoreCase)
            If key Is Nothing Then key = name
            If TypeOf value Is PassthroughValue Then
                Dim pv As PassthroughValue = CType(value, PassthroughValue)
                ' A new PassthroughValue is built from the given one, so the caller's object is
                ' not stored. Later changes to the caller's object don't reach this group.
                m_Passthrough(key) = New PassthroughValue(pv.Value, pv.Type)
            ElseIf m_Passthrough.Contains(key) Then
                ' A plain string replaces only the value; the existing Type is kept.
                CType(m_Passthrough(key), PassthroughValue).Value = CStr(value)
            Else
                m_Passthrough(key) = New PassthroughValue(CStr(value), PassthroughValue.DefaultType)
            End If
        End Sub

        Public Sub RemoveProperty(ByVal name As String, ByVal ignoreCase As Boolean)
            Dim key As String = FindKey(name, ignoreCase)
            If key IsNot Nothing Then m_Passthrough.Remove(key)
        End Sub

        ''' <summary>
        ''' The live key collection: adding or removing a property while enumerating it will fail
        ''' the enumeration.
        ''' </summary>
        Public Function GetPropertyNames() As ICollection
            Return m_Passthrough.Keys
        End Function

        ''' <summary>Name to PassthroughValue entries, in the order they were added.</summary>
        Public ReadOnly Property PassthroughList() As IDictionary
            Get
                Return m_Passthrough
            End Get
        End Property

#End Region

#Region "Event bindings, queries, substitutions"

        ''' <summary>
        ''' The setter turns Nothing into an empty list, so ToElement and IsEventConsumer can always
        ''' enumerate it.
        ''' </summary>
        Public Property eventBindings() As ArrayList
            Get
                Return m_EventBindings
            End Get
            Set(ByVal value As ArrayList)
                m_EventBindings = If(value, New ArrayList)
            End Set
        End Property

        Public Function GetAllEventBindings() As ArrayList
            Return m_EventBindings
        End Function

        ''' <summary>
        ''' True for a component bound on the page (a compositor with a name): any may raise the
        ''' events of a binding, which the generated code hooks up by casting it to
        ''' BaseClasses.IEventProducer (ImlCodeBehindWriter.GenerateEventHookup).
        ''' </summary>
        Public Function IsEventProducer() As Boolean
            Return GetAttribute("Name") <> ""
        End Function

        ''' <summary>
        ''' A consumer matches when it equals the group's Name, or starts with the Name plus "-",
        ''' ignoring case. With Name "Grid1", "grid1-Refresh" matches but "Grid10" does not, because
        ''' the hyphen is required.
        ''' </summary>
        Public Function IsEventConsumer() As Boolean
            For Each pair As ProducerConsumerPair In m_EventBindings
                If pair.Consumer.StartsWith(GetAttribute("Name") & "-", StringComparison.OrdinalIgnoreCase) OrElse _
                   String.Equals(pair.Consumer, GetAttribute("Name"), StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function

        Public Property querys() As ArrayList
            Get
                Return m_Querys
            End Get
            Set(ByVal value As ArrayList)
                ' Nothing becomes an empty list, as with eventBindings.
                m_Querys = If(value, New ArrayList)
            End Set
        End Property

        Public Function GetQuerys() As ArrayList
            Return m_Querys
        End Function

        Public Property QueryDefinition() As QueryDefinition
            Get
                Return m_QueryDefinition
            End Get
            Set(ByVal value As QueryDefinition)
                m_QueryDefinition = value
            End Set
        End Property

        Public Function GetQueryDefinition() As QueryDefinition
            Return m_QueryDefinition
        End Function

        Public Function HasQueryDefinition() As Boolean
            Return m_QueryDefinition IsNot Nothing
        End Function

        ''' <summary>Where clauses whose operand is the control oldName (the query's driver) now name newName.</summary>
        Public Sub RenameDriverInQuery(ByVal oldName As String, ByVal newName As String)
            ' Works on a copy so the default query can join the named ones without being added to
            ' m_Querys. Clauses are still changed in place in the real query objects.
            Dim queries As New ArrayList(m_Querys)
            If m_QueryDefinition IsNot Nothing Then queries.Add(m_QueryDefinition)
            For Each query As QueryDefinition In queries
                ' Each clause is a dictionary read by its "Operand.Value" entry. Only that entry
                ' is replaced, so the whereClauses collection itself is not modified during the
                ' loop.
                For Each clause As IDictionary In query.whereClauses.Values
                    If String.Equals(CStr(clause("Operand.Value")), oldName, StringComparison.OrdinalIgnoreCase) Then clause("Operand.Value") = newName
                Next
            Next
        End Sub

        ''' <summary>
        ''' Unlike eventBindings and querys, this setter accepts Nothing and the getter may return
        ''' it.
        ''' </summary>
        Public Property SubstitutionVariables() As ArrayList
            Get
                Return m_SubstitutionVariables
            End Get
            Set(ByVal value As ArrayList)
                m_SubstitutionVariables = value
            End Set
        End Property

        ''' <summary>
        ''' Builds the variable list from the wizard's bindings (TypeNameHashkey to a value, or to an
        ''' object with Value/ServerName/DatabaseName/TableName) and its files (name to path).
        ''' </summary>
        Public Function CreateSubstitutionVariables(ByVal bindings As Hashtable, ByVal files As Object) As ArrayList
            ' Nothing bindings give an empty list rather than Nothing.
            Dim list As New ArrayList
            If bindings Is Nothing Then Return list
            For Each entry As DictionaryEntry In bindings
                ' Every key must be a TypeNameHashkey; any other key type throws
                ' InvalidCastException and no list is returned.
                Dim key As TypeNameHashkey = CType(entry.Key, TypeNameHashkey)
                Dim v As New SubstitutionsTypeVariable
                v.Name = key.Name
                v.Type = key.Type
                ' A string or Nothing is taken as the value alone. Any other object is read
                ' through late binding, so a missing Value, ServerName, DatabaseName or TableName
                ' member fails only at run time.
                If TypeOf entry.Value Is String OrElse entry.Value Is Nothing Then
                    v.Value = CStr(entry.Value)
                Else
                    Dim info As Object = entry.Value
                    v.Value = CStr(info.Value)
                    v.Server = CStr(info.ServerName)
                    v.Database = CStr(info.DatabaseName)
                    v.Table = CStr(info.TableName)
                End If
                ' Anything other than an IDictionary for files is ignored. A matching entry,
                ' looked up by variable name, fills Filevalue.
                Dim fileDict As IDictionary = TryCast(files, IDictionary)
                If fileDict IsNot Nothing AndAlso fileDict.Contains(key.Name) Then
                    v.Filevalue = CStr(fileDict(key.Name))
                End If
                list.Add(v)
            Next
            Return list
        End Function

#End Region

        ''' <summary>
        ''' Round-trips through a new XmlDocument, so the copy shares no dictionaries or lists with
        ''' the original. The element name is irrelevant, because the XmlElement constructor never
        ''' reads it. Only data that ToElement writes is copied.
        ''' </summary>
        Friend Function Clone() As ComponentAttributeGroup
            Dim doc As New XmlDocument
            Return New ComponentAttributeGroup(ToElement(doc, "Compositor"))
        End Function

    End Class

End Namespace
