Imports System.Xml

Namespace Designer.ComponentDefinitions

    ''' <summary>
    ''' A passthrough attribute value and how it is written into the page: its Type is the name of a
    ''' PassThroughValueType member (e.g. "PassThroughValueAsSpecified" for literal text, "ref" for
    ''' a resource key).
    ''' </summary>
    Public Class PassthroughValue

        ''' <summary>
        ''' Used when a type is Nothing or empty. It equals the name of the first
        ''' PassThroughValueType member.
        ''' </summary>
        Friend Const DefaultType As String = "PassThroughValue"
        ''' <summary>The number of the literal ("as specified") type.</summary>
        Public Shared ReadOnly LITERAL_TYPE As Integer = Generated.PassThroughValueType.PassThroughValueAsSpecified

        ''' <summary>
        ''' Never Nothing: both the constructor and the Value setter turn Nothing into "".
        ''' </summary>
        Private m_Value As String
        ''' <summary>
        ''' The default type is applied only in the constructor; the Type setter stores whatever it
        ''' is given, including Nothing.
        ''' </summary>
        Private m_Type As String

        Public Sub New(ByVal value As String, ByVal type As Integer)
            ' The number is turned into the enum member's name; for example, 2 gives
            ' "PassThroughValueAsSpecified". A number with no member, such as 9, gives its digits
            ' ("9").
            Me.New(value, CType(type, Generated.PassThroughValueType).ToString())
        End Sub

        Public Sub New(ByVal value As String, ByVal type As String)
            m_Value = If(value, "")
            m_Type = If(String.IsNullOrEmpty(type), DefaultType, type)
        End Sub

        Public Property Value() As String
            Get
                Return m_Value
            End Get
            Set(ByVal value As String)
                m_Value = If(value, "")
            End Set
        End Property

        Public Property Type() As String
            Get
                Return m_Type
            End Get
            Set(ByVal value As String)
                m_Type = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the same text as Value; no resolution is applied.
        ''' </summary>
        Public ReadOnly Property GetRawValue() As String
            Get
                Return m_Value
            End Get
        End Property

        ''' <summary>
        ''' The value as the page shows it. Literal and resource values are used as stored; an
        ''' expression value is written as a data-binding expression in generated markup.
        ''' </summary>
        Public Function GetResolvedValue(ByVal isBuilder As Boolean) As String
            ' Example: type "Expression" and value Eval("Name") give <%# Eval("Name") %> when
            ' isBuilder is False. When isBuilder is True, or for any other type, the stored value
            ' is returned unchanged.
            If Not isBuilder AndAlso m_Type = Generated.PassThroughValueType.Expression.ToString() Then
                Return "<%# " & m_Value & " %>"
            End If
            Return m_Value
        End Function

        ''' <summary>A passthrough used as text is its value.</summary>
        Public Shared Narrowing Operator CType(ByVal passthrough As PassthroughValue) As String
            ' A Nothing passthrough converts to Nothing rather than throwing.
            If passthrough Is Nothing Then Return Nothing
            Return passthrough.m_Value
        End Operator

        Public Overrides Function ToString() As String
            Return m_Value
        End Function

    End Class

    ''' <summary>A substitution key: the type of a variable and its name. Usable as a Hashtable key.</summary>
    Public Class TypeNameHashkey

        Private ReadOnly m_Type As String
        Private ReadOnly m_Name As String

        Public Sub New(ByVal type As String, ByVal name As String)
            ' Nothing is stored as "", so a key built from Nothing equals one built from "".
            m_Type = If(type, "")
            m_Name = If(name, "")
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return m_Name
            End Get
        End Property

        Public ReadOnly Property Type() As String
            Get
                Return m_Type
            End Get
        End Property

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim other As TypeNameHashkey = TryCast(obj, TypeNameHashkey)
            ' Two keys are equal only when both type and name match; any object that is not a
            ' TypeNameHashkey is unequal.
            Return other IsNot Nothing AndAlso other.m_Type = m_Type AndAlso other.m_Name = m_Name
        End Function

        Public Overrides Function GetHashCode() As Integer
            ' The null character separates the parts, so ("ab", "c") and ("a", "bc") give
            ' different strings to hash. Equal keys build the same string and so get the same
            ' hash.
            Return (m_Type & ControlChars.NullChar & m_Name).GetHashCode()
        End Function

    End Class

End Namespace

Namespace Designer.ComponentDefinitions.ComponentDefinitionTypes

    ''' <summary>An event binding: the producing control (or control.event) and the consuming control.</summary>
    Public Class ProducerConsumerPair

        Private ReadOnly m_Producer As String
        Private ReadOnly m_Consumer As String

        Public Sub New(ByVal producer As String, ByVal consumer As String)
            ' Nothing becomes "", so Producer and Consumer never return Nothing.
            m_Producer = If(producer, "")
            m_Consumer = If(consumer, "")
        End Sub

        Public ReadOnly Property Producer() As String
            Get
                Return m_Producer
            End Get
        End Property

        Public ReadOnly Property Consumer() As String
            Get
                Return m_Consumer
            End Get
        End Property

    End Class

    ''' <summary>
    ''' ComponentDefinition.SelectCompositors takes this as a criterion that compares the attribute
    ''' Name against Value. Both values are kept exactly as given, including Nothing.
    ''' </summary>
    Public Class NameValuePair

        Private ReadOnly m_Name As String
        Private ReadOnly m_Value As String

        Public Sub New(ByVal name As String, ByVal value As String)
            m_Name = name
            m_Value = value
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return m_Name
            End Get
        End Property

        Public ReadOnly Property Value() As String
            Get
                Return m_Value
            End Get
        End Property

    End Class

    ''' <summary>
    ''' The query of a data panel: tableAliases maps each alias to its table name, whereClauses maps
    ''' the clause position (from 1) to the clause's fields (TableAlias, Field, Operator,
    ''' Operand.Type, Operand.Value). Saved in the form of Designer.QueryDefinitionType.
    ''' </summary>
    Partial Public Class QueryDefinition

        ''' <summary>
        ''' Aliases are unique and sorted without regard to case, so adding "O" after "o" replaces
        ''' the entry, and ToQueryDefinitionType writes them in alias order.
        ''' </summary>
        Private m_TableAliases As New SortedList(StringComparer.OrdinalIgnoreCase)
        ''' <summary>
        ''' The default comparer sorts clauses by position, so ToQueryDefinitionType writes them in
        ''' that order. Keys must be of one comparable type, and ToQueryDefinitionType converts them
        ''' with CInt.
        ''' </summary>
        Public whereClauses As New SortedList

        Public Function GetAllTableAliases() As SortedList
            ' Returns the live list, so changes reach the query.
            Return m_TableAliases
        End Function

        ''' <summary>All aliases (alias to table name), or only the aliases of tableName when it is given.</summary>
        Public Property tableAliases(Optional ByVal tableName As String = Nothing) As SortedList
            Get
                ' Without a table name the live list is returned. With one, a new filtered list
                ' comes back and edits to it are not kept. For example, {o: Orders, o2: Orders, c:
                ' Customers} filtered by "orders" gives {o, o2}.
                If String.IsNullOrEmpty(tableName) Then Return m_TableAliases
                Dim result As New SortedList(StringComparer.OrdinalIgnoreCase)
                For Each entry As DictionaryEntry In m_TableAliases
                    If String.Equals(CStr(entry.Value), tableName, StringComparison.OrdinalIgnoreCase) Then result.Add(entry.Key, entry.Value)
                Next
                Return result
            End Get
            Set(ByVal value As SortedList)
                ' The setter ignores tableName and keeps the given list with its own comparer.
                ' Nothing resets the aliases to an empty case-insensitive list.
                m_TableAliases = If(value, New SortedList(StringComparer.OrdinalIgnoreCase))
            End Set
        End Property

        Public Function GetWhereClause(ByVal position As Integer) As IDictionary
            ' An unknown position returns Nothing.
            Return CType(whereClauses(position), IDictionary)
        End Function

        Public Sub RemoveWhereClause(ByVal position As Integer)
            whereClauses.Remove(position)
        End Sub

        ''' <summary>
        ''' Converts each clause's field dictionary into a WhereClauseType. Missing fields arrive as
        ''' Nothing through CStr.
        ''' </summary>
        Friend Function ToQueryDefinitionType() As Designer.QueryDefinitionType
            Dim q As New Designer.QueryDefinitionType
            Dim clauses As New ArrayList
            For Each entry As DictionaryEntry In whereClauses
                Dim fields As IDictionary = CType(entry.Value, IDictionary)
                Dim w As New Designer.WhereClauseType
                w.Position = CInt(entry.Key)
                w.TableAlias = CStr(fields("TableAlias"))
                w.Field = CStr(fields("Field"))
                w.Operator = CStr(fields("Operator"))
                ' An Operand is created only when the clause has an operand field, so a clause
                ' without one leaves Operand unset.
                If fields.Contains("Operand.Type") OrElse fields.Contains("Operand.Value") Then
                    w.Operand = New Designer.OperandType
                    w.Operand.Type = CStr(fields("Operand.Type"))
                    w.Operand.Value = CStr(fields("Operand.Value"))
                End If
                clauses.Add(w)
            Next
            ' With no clauses or aliases the array stays unset, not empty.
            If clauses.Count > 0 Then q.WhereClause = CType(clauses.ToArray(GetType(Designer.WhereClauseType)), Designer.WhereClauseType())
            Dim aliases As New ArrayList
            For Each entry As DictionaryEntry In m_TableAliases
                Dim a As New Designer.AliasType
                a.AliasName = CStr(entry.Key)
                a.TableName = CStr(entry.Value)
                aliases.Add(a)
            Next
            If aliases.Count > 0 Then q.TableAliases = CType(aliases.ToArray(GetType(Designer.AliasType)), Designer.AliasType())
            Return q
        End Function

        ''' <summary>
        ''' The reverse of ToQueryDefinitionType. Each clause becomes a field dictionary keyed by
        ''' its Position, and a later clause with the same position replaces the earlier one.
        ''' </summary>
        Friend Shared Function FromQueryDefinitionType(ByVal q As Designer.QueryDefinitionType) As QueryDefinition
            Dim result As New QueryDefinition
            If q.WhereClause IsNot Nothing Then
                For Each w As Designer.WhereClauseType In q.WhereClause
                    Dim fields As New SortedList
                    fields("TableAlias") = w.TableAlias
                    fields("Field") = w.Field
                    fields("Operator") = w.Operator
                    ' Operand keys are added only when an Operand exists, so the absence of an
                    ' operand survives the round trip.
                    If w.Operand IsNot Nothing Then
                        fields("Operand.Type") = w.Operand.Type
                        fields("Operand.Value") = w.Operand.Value
                    End If
                    result.whereClauses(w.Position) = fields
                Next
            End If
            If q.TableAliases IsNot Nothing Then
                For Each a As Designer.AliasType In q.TableAliases
                    result.m_TableAliases(a.AliasName) = a.TableName
                Next
            End If
            Return result
        End Function

        Friend Function ToElement(ByVal doc As XmlDocument, ByVal name As String) As XmlElement
            Dim holder As XmlDocument = New XmlDocument
            ' The XmlRootAttribute renames the serialized root to the requested element name.
            Dim serializer As New Serialization.XmlSerializer(GetType(Designer.QueryDefinitionType), New Serialization.XmlRootAttribute(name))
            Dim names As New Serialization.XmlSerializerNamespaces
            ' Mapping the empty prefix to the empty namespace keeps the serializer from adding the
            ' default xsi and xsd namespace declarations.
            names.Add("", "")
            ' The writer must be closed, which the Using block does, before holder has a
            ' DocumentElement to import.
            Using w As XmlWriter = holder.CreateNavigator().AppendChild()
                serializer.Serialize(w, ToQueryDefinitionType(), names)
            End Using
            ' Nodes from one document cannot be appended to another, so the element is imported
            ' into doc.
            Return CType(doc.ImportNode(holder.DocumentElement, True), XmlElement)
        End Function

        Friend Shared Function FromElement(ByVal e As XmlElement) As QueryDefinition
            ' The root is taken from the element's own local name and namespace, so an element
            ' with any name deserializes.
            Dim serializer As New Serialization.XmlSerializer(GetType(Designer.QueryDefinitionType), New Serialization.XmlRootAttribute(e.LocalName) With {.Namespace = e.NamespaceURI})
            Using reader As New XmlNodeReader(e)
                Return FromQueryDefinitionType(CType(serializer.Deserialize(reader), Designer.QueryDefinitionType))
            End Using
        End Function

    End Class

End Namespace

Namespace Designer.ComponentDefinitions.Generated

    ''' <summary>How a passthrough value is written. Stored by member name.</summary>
    Public Enum PassThroughValueType
        ''' <summary>
        ''' Member order sets the numbers that PassthroughValue's Integer constructor and
        ''' LITERAL_TYPE (2) depend on. Inserting a member shifts the meaning of every number after
        ''' it.
        ''' </summary>
        PassThroughValue
        Text
        PassThroughValueAsSpecified
        StringResource
        Expression
        Resource
        ref
    End Enum

    ''' <summary>The component kinds a compositor's Type names.</summary>
    Public Enum ComponentType
        ActionTable
        BlockPage
        Button
        CardPanel
        CategoryFilter
        DateFilter
        DisplayDateFilter
        DisplayDropDownFilter
        DisplayFieldFilter
        DisplayHyperlink
        DisplayLabel
        DisplayLiteral
        FieldFilter
        FieldSort
        FilterPanel
        Footer
        Header
        Label
        Literal
        Menu
        Page
        Pagination
        RangeFilter
        Record
        ReportTable
        Search
        SubCategoryFilter
        TabContainerPage
        Table
        UserControl
    End Enum

    ''' <summary>A substitution variable saved with a compositor (the customization wizard's bindings).</summary>
    Public Class SubstitutionsTypeVariable
        ''' <summary>
        ''' The fields default to "" rather than Nothing, so ToElement's tests against "" leave out
        ''' unset optional fields.
        ''' </summary>
        Public Name As String = ""
        Public Type As String = ""
        Public Value As String = ""
        Public Server As String = ""
        Public Database As String = ""
        Public Table As String = ""
        Public Filevalue As String = ""

        Friend Function ToElement(ByVal doc As XmlDocument) As XmlElement
            Dim e As XmlElement = doc.CreateElement("Variable")
            ' Name, Type and Value are always written, even when empty. Server, Database, Table
            ' and Filevalue are written only when not empty.
            e.SetAttribute("Name", Name)
            e.SetAttribute("Type", Type)
            e.SetAttribute("Value", Value)
            If Server <> "" Then e.SetAttribute("Server", Server)
            If Database <> "" Then e.SetAttribute("Database", Database)
            If Table <> "" Then e.SetAttribute("Table", Table)
            If Filevalue <> "" Then e.SetAttribute("Filevalue", Filevalue)
            Return e
        End Function

        Friend Shared Function FromElement(ByVal e As XmlElement) As SubstitutionsTypeVariable
            Dim v As New SubstitutionsTypeVariable
            ' GetAttribute gives "" for an absent attribute, so a variable read back from an
            ' element without the optional attributes matches a freshly built one field for field.
            v.Name = e.GetAttribute("Name")
            v.Type = e.GetAttribute("Type")
            v.Value = e.GetAttribute("Value")
            v.Server = e.GetAttribute("Server")
            v.Database = e.GetAttribute("Database")
            v.Table = e.GetAttribute("Table")
            v.Filevalue = e.GetAttribute("Filevalue")
            Return v
        End Function
    End Class

End Namespace
