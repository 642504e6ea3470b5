Imports System.Xml

Namespace Designer.ComponentDefinitions

    ''' <summary>
    ''' A passthrough attribute value and how it is written into the page: its Type is the name of a
    ''' PassThroughValueType member (e.g. "PassThroughValueAsSpecified" for literal text, "ref" for
    ''' a resource key).
    ''' </summary>
    Public Class PassthroughValue

        Friend Const DefaultType As String = "PassThroughValue"
        ''' <summary>The number of the literal ("as specified") type.</summary>
        Public Shared ReadOnly LITERAL_TYPE As Integer = Generated.PassThroughValueType.PassThroughValueAsSpecified

        Private m_Value As String
        Private m_Type As String

        Public Sub New(ByVal value As String, ByVal type As Integer)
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
            If Not isBuilder AndAlso m_Type = Generated.PassThroughValueType.Expression.ToString() Then
                Return "<%# " & m_Value & " %>"
            End If
            Return m_Value
        End Function

        Public Overrides Function ToString() As String
            Return m_Value
        End Function

    End Class

    ''' <summary>A substitution key: the type of a variable and its name. Usable as a Hashtable key.</summary>
    Public Class TypeNameHashkey

        Private ReadOnly m_Type As String
        Private ReadOnly m_Name As String

        Public Sub New(ByVal type As String, ByVal name As String)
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
            Return other IsNot Nothing AndAlso other.m_Type = m_Type AndAlso other.m_Name = m_Name
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return (m_Type & ChrW(0) & m_Name).GetHashCode()
        End Function

    End Class

End Namespace

Namespace Designer.ComponentDefinitions.ComponentDefinitionTypes

    ''' <summary>An event binding: the producing control (or control.event) and the consuming control.</summary>
    Public Class ProducerConsumerPair

        Private ReadOnly m_Producer As String
        Private ReadOnly m_Consumer As String

        Public Sub New(ByVal producer As String, ByVal consumer As String)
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
    ''' The query of a data panel: tableAliases maps each table name to its alias, whereClauses maps
    ''' the clause number (from 1) to the clause's fields (e.g. Table, Field, Operator, Value).
    ''' </summary>
    Public Class QueryDefinition

        Private m_TableAliases As New SortedList(StringComparer.OrdinalIgnoreCase)
        Public whereClauses As New SortedList

        Public Function GetAllTableAliases() As SortedList
            Return m_TableAliases
        End Function

        ''' <summary>All aliases (table name to alias), or those of one table when tableName is given.</summary>
        Public Property tableAliases(Optional ByVal tableName As String = Nothing) As SortedList
            Get
                If String.IsNullOrEmpty(tableName) Then Return m_TableAliases
                Dim result As New SortedList(StringComparer.OrdinalIgnoreCase)
                If m_TableAliases.Contains(tableName) Then result.Add(tableName, m_TableAliases(tableName))
                Return result
            End Get
            Set(ByVal value As SortedList)
                m_TableAliases = If(value, New SortedList(StringComparer.OrdinalIgnoreCase))
            End Set
        End Property

        Public Function GetWhereClause(ByVal index As Integer) As IDictionary
            Return CType(whereClauses(index), IDictionary)
        End Function

        Public Sub RemoveWhereClause(ByVal index As Integer)
            whereClauses.Remove(index)
        End Sub

        Friend Function ToElement(ByVal doc As XmlDocument, ByVal name As String) As XmlElement
            Dim e As XmlElement = doc.CreateElement(name)
            For Each entry As DictionaryEntry In m_TableAliases
                Dim a As XmlElement = doc.CreateElement("TableAlias")
                a.SetAttribute("Table", CStr(entry.Key))
                a.SetAttribute("Alias", CStr(entry.Value))
                e.AppendChild(a)
            Next
            For Each entry As DictionaryEntry In whereClauses
                Dim w As XmlElement = doc.CreateElement("WhereClause")
                w.SetAttribute("Index", CStr(entry.Key))
                For Each field As DictionaryEntry In CType(entry.Value, IDictionary)
                    w.SetAttribute(CStr(field.Key), CStr(field.Value))
                Next
                e.AppendChild(w)
            Next
            Return e
        End Function

        Friend Shared Function FromElement(ByVal e As XmlElement) As QueryDefinition
            Dim q As New QueryDefinition
            For Each child As XmlNode In e.ChildNodes
                Dim c As XmlElement = TryCast(child, XmlElement)
                If c Is Nothing Then Continue For
                If c.Name = "TableAlias" Then
                    q.m_TableAliases(c.GetAttribute("Table")) = c.GetAttribute("Alias")
                ElseIf c.Name = "WhereClause" Then
                    Dim fields As New SortedList
                    For Each attr As XmlAttribute In c.Attributes
                        If attr.Name <> "Index" Then fields(attr.Name) = attr.Value
                    Next
                    q.whereClauses(CInt(c.GetAttribute("Index"))) = fields
                End If
            Next
            Return q
        End Function

    End Class

End Namespace

Namespace Designer.ComponentDefinitions.Generated

    ''' <summary>How a passthrough value is written. Stored by member name.</summary>
    Public Enum PassThroughValueType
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
        Public Name As String = ""
        Public Type As String = ""
        Public Value As String = ""
        Public Server As String = ""
        Public Database As String = ""
        Public Table As String = ""
        Public Filevalue As String = ""

        Friend Function ToElement(ByVal doc As XmlDocument) As XmlElement
            Dim e As XmlElement = doc.CreateElement("Variable")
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
