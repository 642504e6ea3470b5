' Stands in for BaseClasses.Data of the outside BaseClasses runtime library: a table definition
' read from the designer's XML table definitions, its columns, column values and foreign keys,
' written from the designer's calls.
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Xml

Namespace BaseClasses.Data

    ''' <summary>The columns, table definitions and records of the data access classes.</summary>
    Friend NotInheritable Class NamespaceDoc
    End Class

    <Serializable()>
    Public Class BaseColumn

        Public Enum ColumnTypes
            AutoInc
            AutoLookupList
            Blob
            [Boolean]
            Button
            [Char]
            Currency
            [Date]
            DateTime
            [Decimal]
            DependentList
            [Double]
            DropDownList
            FileDatabase
            Float
            ForeignKey
            Guid
            [Integer]
            JulianDate
            List
            [Long]
            LongBinary
            LongVarChar
            Money
            Number
            PrimitiveByteArray
            RadioList
            [String]
            Text
            Time
            ValLookup
            VarChar
        End Enum

        Public Property Name As String
        Public Property InternalName As String
        ''' <summary>The name the definition gives the column in code, where it has one (a query's later column of a name another has).</summary>
        Friend Property CodeName As String
        Public Property ColumnType As ColumnTypes = ColumnTypes.VarChar
        ''' <summary>The column's type in the database, e.g. "varchar" or "datetime".</summary>
        Public Property DbDataType As String
        Public Property PhysicalTableAlias As String
        Public Property TableDefinition As TableDefinition
        Friend Property IsPrimaryKey As Boolean
        Friend Property IsIdentity As Boolean
        ''' <summary>The display format the definition gives; Nothing takes the type's default.</summary>
        Friend Property DisplayFormat As String
        ''' <summary>The foreign key's parent table, column and display column names, when the column is one.</summary>
        Friend ForeignTableName, ForeignColumnName, ForeignDisplayColumnName As String
        ''' <summary>The name of the foreign key (its foreignKey element) the column belongs to, when it is one.</summary>
        Friend ForeignKeyName As String

        ''' <summary>The name that tells this column from every other of its table.</summary>
        Public ReadOnly Property UniqueName As String
            Get
                Return If(String.IsNullOrEmpty(InternalName), Name, InternalName)
            End Get
        End Property

        Public ReadOnly Property ToDisplayStringFormat As String
            Get
                If DisplayFormat IsNot Nothing Then Return DisplayFormat
                If IsColumnValueTypeDateTime() Then Return DateColumn.DEFAULT_FORMAT
                Select Case ColumnType
                    Case ColumnTypes.Currency, ColumnTypes.Money : Return "C"
                    Case ColumnTypes.Number, ColumnTypes.Integer, ColumnTypes.Long, ColumnTypes.Decimal, ColumnTypes.Double, ColumnTypes.Float, ColumnTypes.AutoInc
                        Return NumberColumn.DEFAULT_FORMAT
                End Select
                Return ""
            End Get
        End Property

        Public Function IsColumnValueTypeDateTime() As Boolean
            Select Case ColumnType
                Case ColumnTypes.Date, ColumnTypes.DateTime, ColumnTypes.Time, ColumnTypes.JulianDate
                    Return True
            End Select
            Return False
        End Function

        Friend Function IsNumeric() As Boolean
            Select Case ColumnType
                Case ColumnTypes.Number, ColumnTypes.Integer, ColumnTypes.Long, ColumnTypes.Decimal, ColumnTypes.Double,
                     ColumnTypes.Float, ColumnTypes.Currency, ColumnTypes.Money, ColumnTypes.AutoInc
                    Return True
            End Select
            Return False
        End Function

        ''' <summary>True when the column is the only column of a foreign key of its table.</summary>
        Public Function IsNonCompositeForeignKeyElement() As Boolean
            If TableDefinition Is Nothing Then Return False
            Dim fk As ForeignKey = TableDefinition.GetForeignKey(Me)
            Return fk IsNot Nothing AndAlso fk.Columns.Count = 1
        End Function

        ''' <summary>The value written with format in the current culture.</summary>
        Public Function ToDisplayString(ByVal value As ColumnValue, ByVal format As String) As String
            If value Is Nothing OrElse value.IsNull Then Return ""
            Dim v As Object = value.Value
            If IsColumnValueTypeDateTime() Then
                Return value.ToDateTime().ToString(format, CultureInfo.CurrentCulture)
            ElseIf IsNumeric() Then
                Return Convert.ToDecimal(v, CultureInfo.CurrentCulture).ToString(format, CultureInfo.CurrentCulture)
            End If
            Return value.ToString()
        End Function

        ''' <summary>Reads text as a value of this column in the current culture and writes it with format.</summary>
        Public Function Format(ByVal text As String, ByVal formatString As String) As String
            Return ToDisplayString(ParseValue(text), formatString)
        End Function

        ''' <summary>The value of text for this column's type, read in the current culture; empty text is null.</summary>
        Friend Function ParseValue(ByVal text As String) As ColumnValue
            If text Is Nothing OrElse (text.Length = 0 AndAlso ColumnType <> ColumnTypes.VarChar AndAlso ColumnType <> ColumnTypes.Char AndAlso ColumnType <> ColumnTypes.LongVarChar AndAlso ColumnType <> ColumnTypes.Text) Then
                Return New ColumnValue(CObj(Nothing))
            End If
            If IsColumnValueTypeDateTime() Then Return New ColumnValue(Date.Parse(text, CultureInfo.CurrentCulture))
            If IsNumeric() Then Return New ColumnValue(Decimal.Parse(text, NumberStyles.Any, CultureInfo.CurrentCulture))
            Return New ColumnValue(text)
        End Function

        ''' <summary>name made a Visual Basic identifier: other characters become "_", and a leading digit gets "_" before it.</summary>
        Public Shared Function GetVbName(ByVal name As String) As String
            If String.IsNullOrEmpty(name) Then Return name
            Dim sb As New StringBuilder(name.Length + 1)
            For Each c As Char In name
                sb.Append(If(Char.IsLetterOrDigit(c) OrElse c = "_"c, c, "_"c))
            Next
            If Char.IsDigit(sb.Chars(0)) Then sb.Insert(0, "_"c)
            Return sb.ToString()
        End Function
    End Class

    <Serializable()>
    Public Class StringColumn
        Inherits BaseColumn
    End Class

    <Serializable()>
    Public Class ClobColumn
        Inherits BaseColumn
    End Class

    <Serializable()>
    Public Class NumberColumn
        Inherits BaseColumn
        ''' <summary>Up to ten decimals, no group separators.</summary>
        Public Const DEFAULT_FORMAT As String = "0.##########"
    End Class

    <Serializable()>
    Public Class DateColumn
        Inherits BaseColumn
        ''' <summary>The general date and time pattern of the culture.</summary>
        Public Const DEFAULT_FORMAT As String = "G"
    End Class

    ''' <summary>The columns of a table, found by name without regard to case.</summary>
    <Serializable()>
    Public Class ColumnList
        Inherits List(Of BaseColumn)

        Public Function GetByInternalName(ByVal name As String) As BaseColumn
            For Each c As BaseColumn In Me
                If String.Compare(c.InternalName, name, StringComparison.OrdinalIgnoreCase) = 0 Then Return c
            Next
            Return Nothing
        End Function

        ''' <summary>The column whose internal name, else whose name or code name, is name.</summary>
        Public Function GetByAnyName(ByVal name As String) As BaseColumn
            Dim result As BaseColumn = GetByInternalName(name)
            If result IsNot Nothing Then Return result
            For Each c As BaseColumn In Me
                If String.Compare(c.Name, name, StringComparison.OrdinalIgnoreCase) = 0 OrElse String.Compare(c.CodeName, name, StringComparison.OrdinalIgnoreCase) = 0 Then Return c
            Next
            Return Nothing
        End Function
    End Class

    ''' <summary>A foreign key: the columns of the child table and the parent table they refer to.</summary>
    <Serializable()>
    Public Class ForeignKey
        Friend ReadOnly Columns As New List(Of BaseColumn)
        Public Property PrimaryKeyTableDefinition As TableDefinition

        ''' <summary>The parent table's column that column refers to.</summary>
        Public Function GetParentColumn(ByVal column As BaseColumn) As BaseColumn
            If PrimaryKeyTableDefinition Is Nothing OrElse column Is Nothing Then Return Nothing
            Return PrimaryKeyTableDefinition.ColumnList.GetByAnyName(column.ForeignColumnName)
        End Function

        ''' <summary>The parent table's columns shown in place of the key.</summary>
        Public Function GetPrimaryKeyDisplayColumns() As BaseColumn()
            Dim result As New List(Of BaseColumn)
            If PrimaryKeyTableDefinition IsNot Nothing Then
                For Each c As BaseColumn In Columns
                    If String.IsNullOrEmpty(c.ForeignDisplayColumnName) Then Continue For
                    Dim d As BaseColumn = PrimaryKeyTableDefinition.ColumnList.GetByAnyName(c.ForeignDisplayColumnName)
                    If d IsNot Nothing Then result.Add(d)
                Next
            End If
            Return result.ToArray()
        End Function
    End Class

    <Serializable()>
    Public Class TableDefinition

        Public Enum TableTypes
            Generic
            View
            User
            Workflow
            WorkflowJournal
            NavMenu
            Virtual
            UserView
            IISViewTable
            QUERY
        End Enum

        Private ReadOnly _columns As New ColumnList()
        Friend ReadOnly ForeignKeys As New List(Of ForeignKey)

        Public Property Name As String
        Public Property TableType As TableTypes = TableTypes.Generic
        Public Property VirtualFromClauseTable As TableDefinition
        Public Property VirtualFromClauseTableAlias As String
        ''' <summary>A custom query's tables (the table of each alias) and its WHERE clauses (field, operator, operand type and value) as its definition gives them; empty for a table.</summary>
        Friend ReadOnly QueryTables As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Friend ReadOnly QueryClauses As New List(Of String())
        ''' <summary>The columns the designer's security wizard marked: the user table's user ID, name and password, the roles table's user ID and role; Nothing where unmarked.</summary>
        Friend UserIdColumn, UserNameColumn, UserPasswordColumn, RoleUserIdColumn, RoleColumn As BaseColumn

        Public ReadOnly Property Columns As ColumnList
            Get
                Return _columns
            End Get
        End Property

        Public ReadOnly Property ColumnList As ColumnList
            Get
                Return _columns
            End Get
        End Property

        Public ReadOnly Property IsHasPrimaryKey As Boolean
            Get
                For Each c As BaseColumn In _columns
                    If c.IsPrimaryKey Then Return True
                Next
                Return False
            End Get
        End Property

        ''' <summary>The foreign key column belongs to; Nothing when it is none.</summary>
        Public Function GetForeignKey(ByVal column As BaseColumn) As ForeignKey
            For Each fk As ForeignKey In ForeignKeys
                If fk.Columns.Contains(column) Then Return fk
            Next
            Return Nothing
        End Function

        Public Shared Function GetVbName(ByVal name As String) As String
            Return BaseColumn.GetVbName(name)
        End Function
    End Class

    ''' <summary>A column value; Nothing or DBNull is null.</summary>
    <Serializable()>
    Public Class ColumnValue
        Friend ReadOnly Property Value As Object

        Friend Sub New(ByVal value As Object)
            Me.Value = If(TypeOf value Is DBNull, Nothing, value)
        End Sub

        Public Sub New(ByVal value As String)
            Me.New(CObj(value))
        End Sub

        Public Sub New(ByVal value As Double)
            Me.New(CObj(value))
        End Sub

        Public Sub New(ByVal value As Date)
            Me.New(CObj(value))
        End Sub

        Public ReadOnly Property IsNull As Boolean
            Get
                Return Value Is Nothing
            End Get
        End Property

        Public Function ToDateTime() As Date
            If IsNull Then Return Date.MinValue
            If TypeOf Value Is Date Then Return CDate(Value)
            Return Convert.ToDateTime(Value, CultureInfo.InvariantCulture)
        End Function

        Public Function ToInt64() As Long
            If IsNull Then Return 0
            Return Convert.ToInt64(Value, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>The value as text in the invariant culture; "" when null.</summary>
        Public Overrides Function ToString() As String
            If IsNull Then Return ""
            Return Convert.ToString(Value, CultureInfo.InvariantCulture)
        End Function
    End Class

    <Serializable()>
    Public Class BaseRecord
        ''' <summary>The prefixes of the {PREFIX:...} expressions a record fills in a URL.</summary>
        Private Shared ReadOnly KnownExpressionPrefixes As String() = {"ID", "PK", "FK", "FV", "FVS", "CV", "CVS", "FDV", "DK"}

        Protected Sub New()
        End Sub

        Public Shared Function IsKnownExpressionPrefix(ByVal prefix As String) As Boolean
            If prefix Is Nothing Then Return False
            Return Array.IndexOf(KnownExpressionPrefixes, prefix.Trim().ToUpperInvariant()) >= 0
        End Function

        ''' <summary>True when a {...} expression of text has a known prefix as one of its ":" parts, e.g. "{Grid:FV:Name}".</summary>
        Public Shared Function ContainsKnownExpressionPrefix(ByVal text As String) As Boolean
            If text Is Nothing Then Return False
            Dim start As Integer = text.IndexOf("{"c)
            While start >= 0
                Dim [end] As Integer = text.IndexOf("}"c, start + 1)
                If [end] < 0 Then Exit While
                For Each part As String In text.Substring(start + 1, [end] - start - 1).Split(":"c)
                    If IsKnownExpressionPrefix(part) Then Return True
                Next
                start = text.IndexOf("{"c, [end] + 1)
            End While
            Return False
        End Function
    End Class

    Public Class DataTypes
        ''' <summary>True for a database type that holds a time of day only ("time", "time(7)").</summary>
        Public Shared Function IsDbTypeTime(ByVal dbType As String) As Boolean
            If dbType Is Nothing Then Return False
            Dim t As String = dbType.Trim().ToLowerInvariant()
            Return t = "time" OrElse t.StartsWith("time(")
        End Function
    End Class

    ''' <summary>
    ''' A table definition in the designer's XML form (XMLDefinition: Column elements under
    ''' ColumnDefinition, then TableName, ConnectionName, IsUserTable, IsRoleTable ...), given as the
    ''' XML text or as the path of its file.
    ''' </summary>
    Public Class XmlTableDefinition
        Private ReadOnly _document As New XmlDocument()
        Private ReadOnly _folder As String

        Public Sub New(ByVal definition As String)
            If definition IsNot Nothing AndAlso definition.TrimStart().StartsWith("<") Then
                _document.LoadXml(definition)
            Else
                _document.Load(definition)
                _folder = Path.GetDirectoryName(Path.GetFullPath(definition))
            End If
        End Sub

        Private Function GetText(ByVal parent As XmlNode, ByVal name As String) As String
            For Each n As XmlNode In parent.ChildNodes
                If n.NodeType = XmlNodeType.Element AndAlso String.Compare(n.LocalName, name, StringComparison.OrdinalIgnoreCase) = 0 Then
                    Return n.InnerText.Trim()
                End If
            Next
            Return Nothing
        End Function

        Private Shared Function IsYes(ByVal text As String) As Boolean
            Return text IsNot Nothing AndAlso (String.Compare(text, "Y", True) = 0 OrElse String.Compare(text, "true", True) = 0)
        End Function

        Public Function GetTableName() As String
            Return GetText(_document.DocumentElement, "TableName")
        End Function

        Public Function GetConnectionName() As String
            Return GetText(_document.DocumentElement, "ConnectionName")
        End Function

        ''' <summary>The Type attribute of the definition, e.g. "GENERIC", "USER" or "VIRTUAL".</summary>
        Public Function GetTableType() As String
            Return _document.DocumentElement.GetAttribute("Type")
        End Function

        Public Function GetIsUserTable() As Boolean
            Return IsYes(GetText(_document.DocumentElement, "IsUserTable"))
        End Function

        Public Function GetIsRoleTable() As Boolean
            Return IsYes(GetText(_document.DocumentElement, "IsRoleTable"))
        End Function

        ''' <summary>True for the table types that hold the users of an application.</summary>
        Public Shared Function IsUserType(ByVal tableType As String) As Boolean
            If tableType Is Nothing Then Return False
            Dim t As String = tableType.Trim().ToUpperInvariant()
            Return t = "USER" OrElse t = "USERVIEW"
        End Function

        ''' <summary>The saved query of a virtual table; Nothing when there is none.</summary>
        Protected Function GetXMLQueryDefinition() As XmlElement
            Dim nodes As XmlNodeList = _document.GetElementsByTagName("QueryDefinition")
            If nodes.Count = 0 Then Return Nothing
            Return CType(nodes(0), XmlElement)
        End Function

        Public Sub InitializeTableDefinition(ByVal tableDef As TableDefinition)
            InitializeTableDefinition(tableDef, True)
        End Sub

        ''' <summary>
        ''' Fills tableDef with the name, type and columns (in ColumnNum order) of this definition;
        ''' initializeForeignKeys also loads the parent table of each foreign key.
        ''' </summary>
        Public Overridable Sub InitializeTableDefinition(ByVal tableDef As TableDefinition, ByVal initializeForeignKeys As Boolean)
            tableDef.Name = GetTableName()
            Dim typeText As String = GetTableType()
            Dim type As TableDefinition.TableTypes
            If [Enum].TryParse(typeText, True, type) Then tableDef.TableType = type
            tableDef.Columns.Clear()
            tableDef.ForeignKeys.Clear()

            Dim columnElements As New List(Of XmlElement)
            For Each n As XmlNode In _document.GetElementsByTagName("Column")
                If TypeOf n Is XmlElement AndAlso n.ParentNode IsNot Nothing AndAlso n.ParentNode.LocalName = "ColumnDefinition" Then columnElements.Add(CType(n, XmlElement))
            Next
            columnElements.Sort(Function(a, b) ColumnNum(a).CompareTo(ColumnNum(b)))

            Dim keysByTable As New Dictionary(Of String, ForeignKey)(StringComparer.OrdinalIgnoreCase)
            For Each el As XmlElement In columnElements
                Dim typeName As String = GetText(el, "columnType")
                Dim columnType As BaseColumn.ColumnTypes = ColumnTypeOf(typeName, IsYes(GetText(el, "columnIdentity")))
                Dim column As BaseColumn = CreateColumn(columnType)
                column.ColumnType = columnType
                column.InternalName = el.GetAttribute("InternalName")
                column.Name = GetText(el, "columnName")
                column.CodeName = GetText(el, "columnCodeName")
                column.DbDataType = GetText(el, "columnDBType")
                column.PhysicalTableAlias = GetText(el, "columnTableAliasName")
                column.IsPrimaryKey = IsYes(GetText(el, "columnPK"))
                column.IsIdentity = IsYes(GetText(el, "columnIdentity"))
                column.DisplayFormat = GetText(el, "columnFormat")
                If String.IsNullOrEmpty(column.DisplayFormat) Then column.DisplayFormat = Nothing
                If el("foreignKey") IsNot Nothing Then column.ForeignKeyName = GetText(el("foreignKey"), "columnFKName")
                column.TableDefinition = tableDef
                tableDef.Columns.Add(column)

                column.ForeignTableName = GetText(el, "columnFKTable")
                If Not String.IsNullOrEmpty(column.ForeignTableName) Then
                    column.ForeignColumnName = GetText(el, "columnFKColumn")
                    column.ForeignDisplayColumnName = GetText(el, "columnFKColumnDisplay")
                    Dim fkName As String = GetText(el, "columnFKName")
                    Dim key As String = If(String.IsNullOrEmpty(fkName), column.ForeignTableName & ":" & column.InternalName, fkName)
                    Dim fk As ForeignKey = Nothing
                    If Not keysByTable.TryGetValue(key, fk) Then
                        fk = New ForeignKey()
                        keysByTable(key) = fk
                        tableDef.ForeignKeys.Add(fk)
                        If initializeForeignKeys Then fk.PrimaryKeyTableDefinition = GetForeignTableDefinition(tableDef, column.ForeignTableName)
                    End If
                    fk.Columns.Add(column)
                End If
            Next
            Dim query As XmlElement = GetXMLQueryDefinition()
            If query IsNot Nothing Then
                For Each a As XmlElement In query.GetElementsByTagName("Alias")
                    tableDef.QueryTables(GetText(a, "AliasName")) = GetText(a, "TableName")
                Next
                For Each w As XmlElement In query.GetElementsByTagName("WhereClause")
                    Dim operand As XmlElement = w.Item("Operand")
                    tableDef.QueryClauses.Add({GetText(w, "Field"), GetText(w, "Operator"), If(operand Is Nothing, Nothing, GetText(operand, "Type")), If(operand Is Nothing, Nothing, GetText(operand, "Value"))})
                Next
            End If
            tableDef.UserIdColumn = MarkedColumn(tableDef, "UserUserIDField")
            tableDef.UserNameColumn = MarkedColumn(tableDef, "UserUserNameField")
            tableDef.UserPasswordColumn = MarkedColumn(tableDef, "UserPassword")
            tableDef.RoleUserIdColumn = MarkedColumn(tableDef, "RoleUserID")
            tableDef.RoleColumn = MarkedColumn(tableDef, "RoleRoleID")
        End Sub

        ''' <summary>The column the definition's element tag names; Nothing when it names none.</summary>
        Private Function MarkedColumn(ByVal tableDef As TableDefinition, ByVal tag As String) As BaseColumn
            Dim name As String = GetText(_document.DocumentElement, tag)
            If String.IsNullOrEmpty(name) Then Return Nothing
            Return tableDef.Columns.GetByAnyName(name)
        End Function

        Private Shared Function ColumnNum(ByVal el As XmlElement) As Integer
            Dim n As Integer
            If Integer.TryParse(el.GetAttribute("ColumnNum"), n) Then Return n
            Return Integer.MaxValue
        End Function

        ''' <summary>The column type of a field type of the designer ("Number", "Date", "Very Large String" ...).</summary>
        Private Shared Function ColumnTypeOf(ByVal typeName As String, ByVal isIdentity As Boolean) As BaseColumn.ColumnTypes
            Select Case If(typeName, "").Trim().ToUpperInvariant()
                Case "NUMBER", "ID", "USER ID", "WORKFLOW ID", "PERCENTAGE"
                    Return If(isIdentity, BaseColumn.ColumnTypes.AutoInc, BaseColumn.ColumnTypes.Number)
                Case "CURRENCY" : Return BaseColumn.ColumnTypes.Currency
                Case "DATE", "CREDIT CARD DATE" : Return BaseColumn.ColumnTypes.Date
                Case "BOOLEAN" : Return BaseColumn.ColumnTypes.Boolean
                Case "VERY LARGE STRING" : Return BaseColumn.ColumnTypes.LongVarChar
                Case "BINARY", "IMAGE" : Return BaseColumn.ColumnTypes.Blob
                Case "FILE" : Return BaseColumn.ColumnTypes.FileDatabase
                Case "UNIQUE IDENTIFIER" : Return BaseColumn.ColumnTypes.Guid
                Case Else : Return BaseColumn.ColumnTypes.VarChar
            End Select
        End Function

        ''' <summary>A new column object of the class that holds values of columnType.</summary>
        Protected Overridable Function CreateColumn(ByVal columnType As BaseColumn.ColumnTypes) As BaseColumn
            Select Case columnType
                Case BaseColumn.ColumnTypes.Number, BaseColumn.ColumnTypes.AutoInc, BaseColumn.ColumnTypes.Currency
                    Return New NumberColumn()
                Case BaseColumn.ColumnTypes.Date
                    Return New DateColumn()
                Case BaseColumn.ColumnTypes.LongVarChar
                    Return New ClobColumn()
                Case Else
                    Return New StringColumn()
            End Select
        End Function

        ''' <summary>
        ''' The definition of a foreign key's parent table: the file foreignTableName.xml beside this
        ''' definition's file; Nothing when this definition came as text or there is no such file.
        ''' </summary>
        Protected Overridable Function GetForeignTableDefinition(ByVal tableDef As TableDefinition, ByVal foreignTableName As String) As TableDefinition
            If _folder Is Nothing Then Return Nothing
            Dim file As String = Path.Combine(_folder, foreignTableName & ".xml")
            If Not IO.File.Exists(file) Then Return Nothing
            Dim result As New TableDefinition()
            Dim parent As XmlTableDefinition = CType(Activator.CreateInstance(Me.GetType(), file), XmlTableDefinition)
            parent.InitializeTableDefinition(result, False)
            Return result
        End Function
    End Class

End Namespace
