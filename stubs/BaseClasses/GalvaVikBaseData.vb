' Stands in for GalvaVik.Base.Data (and .SqlProvider), the BaseClasses runtime library under the
' product's name: the base classes of generated table access, record and data adapter classes,
' which read and write their table through ADO.NET with parameters.
Imports System.Configuration
Imports System.Data.Common
Imports System.Reflection
Imports System.Text
Imports BaseClasses.Configuration
Imports BaseClasses.Data.SqlProvider

Namespace GalvaVik.Base

    ''' <summary>The markers shared by the classes of the runtime library under the product's name.</summary>
    Friend NotInheritable Class NamespaceDoc
    End Class

    ''' <summary>Marks a class of which the program keeps a single instance.</summary>
    Public Interface ISingleton
    End Interface

End Namespace

Namespace GalvaVik.Base.Data

    ''' <summary>The base classes of generated table access and record classes.</summary>
    Friend NotInheritable Class NamespaceDoc
    End Class

    <Serializable()>
    Public Class BaseColumn
        Inherits Global.BaseClasses.Data.BaseColumn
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
    End Class

    <Serializable()>
    Public Class DateColumn
        Inherits BaseColumn
    End Class

    <Serializable()>
    Public Class ColumnValue
        Inherits Global.BaseClasses.Data.ColumnValue

        Friend Sub New(ByVal value As Object)
            MyBase.New(value)
        End Sub

        Public Sub New(ByVal value As String)
            MyBase.New(value)
        End Sub

        Public Sub New(ByVal value As Date)
            MyBase.New(value)
        End Sub
    End Class

    ''' <summary>A table definition with the class that accesses the table and its adapter's metadata.</summary>
    <Serializable()>
    Public Class TableDefinition
        Inherits Global.BaseClasses.Data.TableDefinition

        ''' <summary>"Namespace.Class,Assembly" of the table access class.</summary>
        Public Property TableClassName As String
        Public Property AdapterMetaData As AdapterMetaData
    End Class

    ''' <summary>An XML table definition whose columns are this library's column classes.</summary>
    Public Class XmlTableDefinition
        Inherits Global.BaseClasses.Data.XmlTableDefinition

        Public Sub New(ByVal definition As String)
            MyBase.New(definition)
        End Sub

        Protected Overrides Function CreateColumn(ByVal columnType As Global.BaseClasses.Data.BaseColumn.ColumnTypes) As Global.BaseClasses.Data.BaseColumn
            Select Case columnType
                Case Global.BaseClasses.Data.BaseColumn.ColumnTypes.Number, Global.BaseClasses.Data.BaseColumn.ColumnTypes.AutoInc, Global.BaseClasses.Data.BaseColumn.ColumnTypes.Currency
                    Return New NumberColumn()
                Case Global.BaseClasses.Data.BaseColumn.ColumnTypes.Date
                    Return New DateColumn()
                Case Global.BaseClasses.Data.BaseColumn.ColumnTypes.LongVarChar
                    Return New ClobColumn()
                Case Else
                    Return New StringColumn()
            End Select
        End Function
    End Class

    ''' <summary>The primary key value of a record.</summary>
    <Serializable()>
    Public Class KeyValue
        Private ReadOnly _value As Object

        Friend Sub New(ByVal value As Object)
            _value = value
        End Sub

        Public Overrides Function ToString() As String
            Return Convert.ToString(_value, Globalization.CultureInfo.InvariantCulture)
        End Function
    End Class

    Public Interface IRecordWithPrimaryKey
        Sub SetValue(ByVal val As ColumnValue, ByVal col As BaseColumn)
        Sub SetString(ByVal val As String, ByVal col As BaseColumn)
        Sub Create()
        Function GetID() As KeyValue
    End Interface

    <Serializable()>
    Public Class BaseRecord
        Inherits Global.BaseClasses.Data.BaseRecord
    End Class

    ''' <summary>
    ''' The base of a generated table access class: the table's definition, the connection it is in,
    ''' the record class and the adapter that runs its SQL.
    ''' </summary>
    <Serializable()>
    Public Class PhysicalTableAccess
        Public Property TableDefinition As TableDefinition
        Public Property ConnectionName As String
        ''' <summary>"Namespace.Class,Assembly" of the record class.</summary>
        Public Property RecordClassName As String
        Public Property ApplicationName As String
        Public Property DataAdapter As SqlProvider.DynamicAccessAdapter

        Protected Sub New()
        End Sub

        ''' <summary>A new, not yet created record of the record class.</summary>
        Public Function CreateRecord() As IRecordWithPrimaryKey
            Return CType(NewRecord(), IRecordWithPrimaryKey)
        End Function

        ''' <summary>The record whose primary key is id; Nothing when there is none. Only a mutable record takes changes.</summary>
        Public Function GetRecord(ByVal id As String, ByVal bMutable As Boolean) As BaseRecord
            Dim key As Global.BaseClasses.Data.BaseColumn = PrimaryKeyColumn()
            Dim values As Dictionary(Of Global.BaseClasses.Data.BaseColumn, Object) = DataAdapter.SelectRow(TableDefinition, key, key.ParseValue(id).Value)
            If values Is Nothing Then Return Nothing
            Dim record As PhysicalRecord = NewRecord()
            record.Load(values, bMutable)
            Return record
        End Function

        ''' <summary>Deletes the row whose primary key is id.</summary>
        Public Sub DeleteRecord(ByVal id As String)
            Dim key As Global.BaseClasses.Data.BaseColumn = PrimaryKeyColumn()
            DataAdapter.DeleteRow(TableDefinition, key, key.ParseValue(id).Value)
        End Sub

        ''' <summary>The records of every row of the table (those the query selects, in its order, and the search finds, where given), read as not mutable.</summary>
        Public Function GetRecords(Optional ByVal search As SearchFilter = Nothing, Optional ByVal query As TableQuery = Nothing) As BaseRecord()
            Dim records As New List(Of BaseRecord)
            For Each values As Dictionary(Of Global.BaseClasses.Data.BaseColumn, Object) In DataAdapter.SelectRows(TableDefinition, PrimaryKeyColumn(), query)
                Dim record As PhysicalRecord = NewRecord()
                record.Load(values, False)
                If search Is Nothing OrElse search.Matches(record, TableDefinition) Then records.Add(record)
            Next
            Return If(search Is Nothing, records.ToArray(), search.Sort(records, TableDefinition))
        End Function

        ''' <summary>The values the table's rows hold in the field, each once and in order (the choices of a filter on it).</summary>
        Public Function GetValues(ByVal field As String) As String()
            Dim column As Global.BaseClasses.Data.BaseColumn = TableDefinition.ColumnList.GetByAnyName(field)
            Return DataAdapter.SelectDistinctValues(TableDefinition, column).Where(Function(row) row(0) IsNot Nothing).Select(Function(row) New ColumnValue(row(0)).ToString()).ToArray()
        End Function

        ''' <summary>
        ''' The records whose column of the foreign key foreignKeyName holds parentKey, the key of a
        ''' record of its parent table (the detail rows of a master record), read as not mutable.
        ''' </summary>
        Public Function GetRecordsByForeignKey(ByVal foreignKeyName As String, ByVal parentKey As String) As BaseRecord()
            Dim column As Global.BaseClasses.Data.BaseColumn = TableDefinition.Columns.First(Function(c) c.ForeignKeyName = foreignKeyName)
            Dim query As New TableQuery("", "")
            query.Add(column.Name, "=", column.ParseValue(parentKey).Value)
            Return GetRecords(query:=query)
        End Function

        ''' <summary>The records of the page pageIndex (from 0) of pageSize rows, in the order of GetRecords.</summary>
        Public Function GetRecords(ByVal pageIndex As Integer, ByVal pageSize As Integer, Optional ByVal search As SearchFilter = Nothing, Optional ByVal query As TableQuery = Nothing) As BaseRecord()
            Return GetRecords(search, query).Skip(pageIndex * pageSize).Take(pageSize).ToArray()
        End Function

        ''' <summary>The number of pages of pageSize rows the table's rows (those the query selects and the search finds) fill; 1 where it has none.</summary>
        Public Function GetPageCount(ByVal pageSize As Integer, Optional ByVal search As SearchFilter = Nothing, Optional ByVal query As TableQuery = Nothing) As Integer
            Dim count As Integer = If(search Is Nothing, DataAdapter.SelectRows(TableDefinition, PrimaryKeyColumn(), query).Count, GetRecords(search, query).Length)
            Return Math.Max(1, (count - 1) \ pageSize + 1)
        End Function

        ''' <summary>The sum of the column's values over the records (a table panel's Sum total); a record without a value adds none.</summary>
        Public Function GetSum(ByVal records As BaseRecord(), ByVal column As BaseColumn) As ColumnValue
            Dim sum As Decimal = 0
            For Each record As PhysicalRecord In records
                If Not record.GetValue(column).IsNull Then sum += Convert.ToDecimal(record.GetValue(column).Value)
            Next
            Return New ColumnValue(sum)
        End Function

        ''' <summary>The table's primary key column (the one whose value the address of a record page gives).</summary>
        Public Function PrimaryKeyColumn() As Global.BaseClasses.Data.BaseColumn
            For Each c As Global.BaseClasses.Data.BaseColumn In TableDefinition.Columns
                If c.IsPrimaryKey Then Return c
            Next
            Throw New InvalidOperationException("Table " & TableDefinition.Name & " has no primary key.")
        End Function

        Private Function NewRecord() As PhysicalRecord
            Dim t As Type = FindType(RecordClassName)
            Return CType(Activator.CreateInstance(t, True), PhysicalRecord)
        End Function

        ''' <summary>The type "Namespace.Class,Assembly" names, looked up in the loaded assemblies when that assembly is not found.</summary>
        Friend Shared Function FindType(ByVal name As String) As Type
            Dim t As Type = Type.GetType(name, False, True)
            If t IsNot Nothing Then Return t
            Dim typeName As String = name.Split(","c)(0).Trim()
            For Each a As Assembly In AppDomain.CurrentDomain.GetAssemblies()
                t = a.GetType(typeName, False, True)
                If t IsNot Nothing Then Return t
            Next
            Throw New TypeLoadException("Class " & name & " was not found.")
        End Function
    End Class

    ''' <summary>
    ''' The search of a table panel: the text typed in its box, looked for in the fields (their names
    ''' joined by commas) as the operator says (Equals, Contains, Starts_With or Ends_With), with or
    ''' without regard to case. A record is found when a value of one of the fields matches, and the
    ''' search it is added to (previous: another filter of the panel) finds it too; an empty text finds
    ''' every record. The records found are ordered by the value of SortField, where one is set.
    ''' </summary>
    <Serializable()>
    Public Class SearchFilter
        Private ReadOnly _text As String
        Private ReadOnly _fields As String()
        Private ReadOnly _operator As String
        Private ReadOnly _comparison As StringComparison
        Private ReadOnly _previous As SearchFilter

        Public Sub New(ByVal text As String, ByVal fields As String, ByVal searchOperator As String, ByVal caseSensitive As Boolean, Optional ByVal previous As SearchFilter = Nothing)
            _text = If(text, "")
            _fields = fields.Split(","c)
            _operator = searchOperator
            _comparison = If(caseSensitive, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            _previous = previous
        End Sub

        ''' <summary>The field whose values order the records found (from the lowest, or the highest where Descending); none keeps their order.</summary>
        Public Property SortField As String
        Public Property Descending As Boolean

        Friend Function Sort(ByVal records As List(Of BaseRecord), ByVal table As TableDefinition) As BaseRecord()
            Dim column As BaseColumn = If(String.IsNullOrEmpty(SortField), Nothing, CType(table.ColumnList.GetByAnyName(SortField), BaseColumn))
            If column Is Nothing Then Return records.ToArray()
            Dim value As Func(Of BaseRecord, Object) = Function(record) CType(record, PhysicalRecord).GetValue(column).Value
            Return If(Descending, records.OrderByDescending(value, Comparer(Of Object).Default), records.OrderBy(value, Comparer(Of Object).Default)).ToArray()
        End Function

        Friend Function Matches(ByVal record As PhysicalRecord, ByVal table As TableDefinition) As Boolean
            If _previous IsNot Nothing AndAlso Not _previous.Matches(record, table) Then Return False
            If _text = "" Then Return True
            For Each field As String In _fields
                Dim column As BaseColumn = CType(table.ColumnList.GetByAnyName(field.Trim()), BaseColumn)
                If column Is Nothing Then Continue For
                Dim value As String = record.GetValue(column).ToString()
                Select Case _operator
                    Case "Contains"
                        If value.IndexOf(_text, _comparison) >= 0 Then Return True
                    Case "Starts_With"
                        If value.StartsWith(_text, _comparison) Then Return True
                    Case "Ends_With"
                        If value.EndsWith(_text, _comparison) Then Return True
                    Case Else
                        If String.Equals(value, _text, _comparison) Then Return True
                End Select
            Next
            Return False
        End Function
    End Class

    ''' <summary>
    ''' The WHERE clause and sort order of a table panel (its Query and its DataReaderSortBy and
    ''' DataReaderAlwaysSortBy): conditions a row meets all of, each a field ("[Customers].[City]")
    ''' compared by an operator of the Query step (=, !=, <, LIKE, LIKE START_WITH, contains, IS NULL ...)
    ''' with a value or another field; the rows sorted by the sort orders ("Name DESC", "City"; "" for none).
    ''' </summary>
    <Serializable()>
    Public Class TableQuery
        ''' <summary>Each condition's field, operator, value or other field, and whether it is a field.</summary>
        Friend ReadOnly Conditions As New List(Of Object())
        Friend ReadOnly SortOrders As String()

        Public Sub New(ByVal sortOrder As String, ByVal secondarySortOrder As String)
            SortOrders = {sortOrder, secondarySortOrder}
        End Sub

        Public Sub Add(ByVal field As String, ByVal [operator] As String, ByVal value As Object)
            Conditions.Add(New Object() {field, [operator], value, False})
        End Sub

        Public Sub AddField(ByVal field As String, ByVal [operator] As String, ByVal otherField As String)
            Conditions.Add(New Object() {field, [operator], otherField, True})
        End Sub
    End Class

    ''' <summary>
    ''' The base of a generated record class: the values of one row. Create inserts the row; a change
    ''' to a created, mutable record is written to its row at once.
    ''' </summary>
    <Serializable()>
    Public Class PhysicalRecord
        Inherits BaseRecord
        Implements IRecordWithPrimaryKey

        Private ReadOnly _access As PhysicalTableAccess
        Private ReadOnly _values As New Dictionary(Of Global.BaseClasses.Data.BaseColumn, Object)
        Private _created As Boolean
        Private _mutable As Boolean = True

        Protected Sub New(ByVal tableAccess As PhysicalTableAccess)
            _access = tableAccess
        End Sub

        ''' <summary>A record of tableAccess with the values and state of record.</summary>
        Protected Sub New(ByVal record As PhysicalRecord, ByVal tableAccess As PhysicalTableAccess)
            _access = tableAccess
            If record IsNot Nothing Then
                For Each pair As KeyValuePair(Of Global.BaseClasses.Data.BaseColumn, Object) In record._values
                    _values(pair.Key) = pair.Value
                Next
                _created = record._created
                _mutable = record._mutable
            End If
        End Sub

        Friend Sub Load(ByVal values As Dictionary(Of Global.BaseClasses.Data.BaseColumn, Object), ByVal isMutable As Boolean)
            _values.Clear()
            For Each pair As KeyValuePair(Of Global.BaseClasses.Data.BaseColumn, Object) In values
                _values(pair.Key) = pair.Value
            Next
            _created = True
            _mutable = isMutable
        End Sub

        ''' <summary>True once the record is in the database (created or read from it).</summary>
        Public ReadOnly Property IsCreated As Boolean
            Get
                Return _created
            End Get
        End Property

        Public Function GetValue(ByVal col As BaseColumn) As ColumnValue
            Dim v As Object = Nothing
            _values.TryGetValue(col, v)
            Return New ColumnValue(v)
        End Function

        Public Overridable Sub SetValue(ByVal val As ColumnValue, ByVal col As BaseColumn) Implements IRecordWithPrimaryKey.SetValue
            If Not _mutable Then Throw New InvalidOperationException("The record was read as not mutable.")
            Dim v As Object = If(val Is Nothing, Nothing, val.Value)
            If _created Then
                Dim key As Global.BaseClasses.Data.BaseColumn = _access.PrimaryKeyColumn()
                _access.DataAdapter.UpdateColumn(_access.TableDefinition, key, _values(key), col, v)
            End If
            _values(col) = v
        End Sub

        ''' <summary>Sets the column to text read as a value of the column's type.</summary>
        Public Sub SetString(ByVal val As String, ByVal col As BaseColumn) Implements IRecordWithPrimaryKey.SetString
            SetValue(New ColumnValue(col.ParseValue(val).Value), col)
        End Sub

        ''' <summary>Inserts the record's row; an identity key takes the value the database gave it.</summary>
        Public Sub Create() Implements IRecordWithPrimaryKey.Create
            If _created Then Throw New InvalidOperationException("The record is already created.")
            Dim identity As Object = _access.DataAdapter.InsertRow(_access.TableDefinition, _values)
            Dim key As Global.BaseClasses.Data.BaseColumn = _access.PrimaryKeyColumn()
            If key.IsIdentity Then _values(key) = identity
            _created = True
        End Sub

        Public Function GetID() As KeyValue Implements IRecordWithPrimaryKey.GetID
            Dim v As Object = Nothing
            _values.TryGetValue(_access.PrimaryKeyColumn(), v)
            Return New KeyValue(v)
        End Function
    End Class

End Namespace

Namespace GalvaVik.Base.Data.SqlProvider

    ''' <summary>The data adapter that runs a table's SQL through ADO.NET with parameters.</summary>
    Friend NotInheritable Class NamespaceDoc
    End Class

    ''' <summary>
    ''' Runs a table's SQL on the connection named in the application's configuration (appSettings:
    ''' the name, then the connection as DatabaseConnection.Parse reads it), with parameters, in the
    ''' thread's SqlTransaction when one is open.
    ''' </summary>
    Public Class DynamicAccessAdapter
        Private ReadOnly _factory As DbProviderFactory
        Private ReadOnly _connectionString As String
        Private _metaData As AdapterMetaData

        Public Sub New(ByVal connectionName As String)
            Dim value As String = ConfigurationManager.AppSettings(connectionName)
            If value Is Nothing Then Throw New ConfigurationErrorsException("No connection named " & connectionName & " is configured.")
            Dim connection As DatabaseConnection = DatabaseConnection.Parse(connectionName, value, AppDomain.CurrentDomain.BaseDirectory)
            _factory = connection.GetProviderFactory()
            _connectionString = connection.ToProviderConnectionString()
        End Sub

        Public ReadOnly Property AdapterMetaData As AdapterMetaData
            Get
                If _metaData Is Nothing Then
                    Using c As DbConnection = _factory.CreateConnection()
                        _metaData = AdapterMetaData.ForConnection(c)
                    End Using
                End If
                Return _metaData
            End Get
        End Property

        Private Function Quote(ByVal name As String) As String
            Return RDbAdapterUtils.EncodeIdentifier(name, AdapterMetaData.AdapterType)
        End Function

        ''' <summary>A column as a SELECT names it: a custom query's column after the alias of its table.</summary>
        Private Function QuoteColumn(ByVal column As Global.BaseClasses.Data.BaseColumn) As String
            If column.TableDefinition.QueryTables.Count = 0 Then Return Quote(column.Name)
            Return Quote(column.PhysicalTableAlias) & "." & Quote(column.Name)
        End Function

        ''' <summary>
        ''' What a SELECT reads the table from: the table, or a custom query's tables (those its
        ''' columns come from), its clauses added to conditions, their "[alias].[field]" names quoted
        ''' for this database and their other operands added to values as parameters.
        ''' </summary>
        Private Function FromClause(ByVal table As Global.BaseClasses.Data.TableDefinition, ByVal conditions As List(Of String), ByVal values As List(Of Object)) As String
            If table.QueryTables.Count = 0 Then Return Quote(table.Name)
            Dim tables As New List(Of String)
            For Each c As Global.BaseClasses.Data.BaseColumn In table.Columns
                Dim name As String = Quote(table.QueryTables(c.PhysicalTableAlias)) & " " & Quote(c.PhysicalTableAlias)
                If Not tables.Contains(name) Then tables.Add(name)
            Next
            For Each clause As String() In table.QueryClauses
                Dim operand As String = ""
                If clause(2) = "FieldReference" Then
                    operand = " " & QuoteBracketed(clause(3))
                ElseIf clause(2) IsNot Nothing Then
                    operand = " " & AdapterMetaData.ParameterMarker(values.Count)
                    values.Add(clause(3))
                End If
                conditions.Add(QuoteBracketed(clause(0)) & " " & clause(1) & operand)
            Next
            Return String.Join(", ", tables)
        End Function

        ''' <summary>"[Orders].[CustomerID]" with each name in brackets quoted as this database quotes names.</summary>
        Private Function QuoteBracketed(ByVal text As String) As String
            Return RegularExpressions.Regex.Replace(text, "\[([^\]]*)\]", Function(m) Quote(m.Groups(1).Value))
        End Function

        Private Function NewCommand(ByVal connection As DbConnection, ByVal tx As DbTransaction, ByVal sql As String, ByVal values As IList(Of Object)) As DbCommand
            Dim cmd As DbCommand = connection.CreateCommand()
            cmd.Transaction = tx
            cmd.CommandText = sql
            For i As Integer = 0 To values.Count - 1
                Dim p As DbParameter = cmd.CreateParameter()
                p.ParameterName = "p" & i
                p.Value = If(values(i), DBNull.Value)
                cmd.Parameters.Add(p)
            Next
            Return cmd
        End Function

        ''' <summary>Runs work on the connection of the open SqlTransaction, else on a connection of its own.</summary>
        Private Function Run(Of T)(ByVal work As Func(Of DbConnection, DbTransaction, T)) As T
            Dim current As SqlTransaction = SqlTransaction.Current
            If current IsNot Nothing Then
                Dim tx As DbTransaction = current.GetDbTransaction(_factory, _connectionString)
                Return work(tx.Connection, tx)
            End If
            Using connection As DbConnection = _factory.CreateConnection()
                connection.ConnectionString = _connectionString
                connection.Open()
                Return work(connection, Nothing)
            End Using
        End Function

        ''' <summary>The values of the row whose key column holds key; Nothing when there is none.</summary>
        Friend Function SelectRow(ByVal table As Global.BaseClasses.Data.TableDefinition, ByVal keyColumn As Global.BaseClasses.Data.BaseColumn, ByVal key As Object) As Dictionary(Of Global.BaseClasses.Data.BaseColumn, Object)
            Dim names As New List(Of String)
            For Each c As Global.BaseClasses.Data.BaseColumn In table.Columns
                names.Add(Quote(c.Name))
            Next
            Dim sql As String = "SELECT " & String.Join(", ", names) & " FROM " & Quote(table.Name) & " WHERE " & Quote(keyColumn.Name) & " = " & AdapterMetaData.ParameterMarker(0)
            Return Run(Function(connection, tx)
                           Using cmd As DbCommand = NewCommand(connection, tx, sql, New Object() {key})
                               Using reader As DbDataReader = cmd.ExecuteReader()
                                   If Not reader.Read() Then Return Nothing
                                   Dim result As New Dictionary(Of Global.BaseClasses.Data.BaseColumn, Object)
                                   For i As Integer = 0 To table.Columns.Count - 1
                                       result(table.Columns(i)) = If(reader.IsDBNull(i), Nothing, reader.GetValue(i))
                                   Next
                                   Return result
                               End Using
                           End Using
                       End Function)
        End Function

        ''' <summary>The values of every row of the table (those the query selects, in its order, where given), then in the order of its key column.</summary>
        Friend Function SelectRows(ByVal table As Global.BaseClasses.Data.TableDefinition, ByVal keyColumn As Global.BaseClasses.Data.BaseColumn, Optional ByVal query As TableQuery = Nothing) As List(Of Dictionary(Of Global.BaseClasses.Data.BaseColumn, Object))
            Dim rows As New List(Of Dictionary(Of Global.BaseClasses.Data.BaseColumn, Object))
            Dim conditions As New List(Of String)
            Dim order As New List(Of String)
            Dim parameters As New List(Of Object)
            If query IsNot Nothing Then
                For Each c As Object() In query.Conditions
                    Dim op As String = CStr(c(1))
                    Dim pattern As String = "{0}"
                    Select Case op
                        Case "!=" : op = "<>"
                        Case "LIKE START_WITH" : op = "LIKE" : pattern = "{0}%"
                        Case "LIKE END_WITH" : op = "LIKE" : pattern = "%{0}"
                        Case "contains" : op = "LIKE" : pattern = "%{0}%"
                        Case "does not contain" : op = "NOT LIKE" : pattern = "%{0}%"
                    End Select
                    If op.EndsWith("NULL") Then
                        conditions.Add(QuoteField(table, CStr(c(0))) & " " & op)
                    ElseIf CBool(c(3)) Then
                        conditions.Add(QuoteField(table, CStr(c(0))) & " " & op & " " & QuoteField(table, CStr(c(2))))
                    Else
                        conditions.Add(QuoteField(table, CStr(c(0))) & " " & op & " " & AdapterMetaData.ParameterMarker(parameters.Count))
                        parameters.Add(If(pattern = "{0}", c(2), String.Format(pattern, c(2))))
                    End If
                Next
                For Each sortOrder As String In query.SortOrders
                    If String.IsNullOrEmpty(sortOrder) Then Continue For
                    Dim field As String = sortOrder.Trim()
                    Dim descending As Boolean = field.EndsWith(" DESC", StringComparison.OrdinalIgnoreCase)
                    If descending OrElse field.EndsWith(" ASC", StringComparison.OrdinalIgnoreCase) Then field = field.Substring(0, field.LastIndexOf(" "c)).Trim()
                    order.Add(QuoteField(table, field) & If(descending, " DESC", " ASC"))
                Next
            End If
            order.Add(QuoteColumn(keyColumn))
            For Each values As Object() In ReadValues(table, table.Columns.ToArray(), conditions, " ORDER BY " & String.Join(", ", order), parameters.ToArray())
                Dim row As New Dictionary(Of Global.BaseClasses.Data.BaseColumn, Object)
                For i As Integer = 0 To values.Length - 1
                    row(table.Columns(i)) = values(i)
                Next
                rows.Add(row)
            Next
            Return rows
        End Function

        ''' <summary>The quoted name of the table's column a field names ("[Customers].[City]", "Customers.City" or "City").</summary>
        Private Function QuoteField(ByVal table As Global.BaseClasses.Data.TableDefinition, ByVal field As String) As String
            Return QuoteColumn(CType(table.Columns.GetByAnyName(field.Split("."c).Last().Trim("["c, "]"c)), Global.BaseClasses.Data.BaseColumn))
        End Function

        ''' <summary>The values of the columns in each row whose whereColumn holds value.</summary>
        Friend Function SelectValues(ByVal table As Global.BaseClasses.Data.TableDefinition, ByVal columns As Global.BaseClasses.Data.BaseColumn(), ByVal whereColumn As Global.BaseClasses.Data.BaseColumn, ByVal value As Object) As List(Of Object())
            Return ReadValues(table, columns, {Quote(whereColumn.Name) & " = " & AdapterMetaData.ParameterMarker(0)}, "", New Object() {value})
        End Function

        ''' <summary>The values the column holds in the table's rows, each once, in order.</summary>
        Friend Function SelectDistinctValues(ByVal table As Global.BaseClasses.Data.TableDefinition, ByVal column As Global.BaseClasses.Data.BaseColumn) As List(Of Object())
            Return ReadValues(table, {column}, {}, " GROUP BY " & Quote(column.Name) & " ORDER BY " & Quote(column.Name), New Object() {})
        End Function

        ''' <summary>The values of the columns in each row of the table that the conditions (and a custom query's own), with their parameter values, select, then the clause (ORDER BY ...).</summary>
        Private Function ReadValues(ByVal table As Global.BaseClasses.Data.TableDefinition, ByVal columns As Global.BaseClasses.Data.BaseColumn(), ByVal where As IEnumerable(Of String), ByVal clause As String, ByVal values As Object()) As List(Of Object())
            Dim names As New List(Of String)
            For Each c As Global.BaseClasses.Data.BaseColumn In columns
                names.Add(QuoteColumn(c))
            Next
            Dim parameters As New List(Of Object)(values)
            Dim conditions As New List(Of String)(where)
            Dim from As String = FromClause(table, conditions, parameters)
            Dim sql As String = "SELECT " & String.Join(", ", names) & " FROM " & from & If(conditions.Count = 0, "", " WHERE " & String.Join(" AND ", conditions)) & clause
            Return Run(Function(connection, tx)
                           Dim rows As New List(Of Object())
                           Using cmd As DbCommand = NewCommand(connection, tx, sql, parameters)
                               Using reader As DbDataReader = cmd.ExecuteReader()
                                   While reader.Read()
                                       Dim row(columns.Length - 1) As Object
                                       For i As Integer = 0 To columns.Length - 1
                                           row(i) = If(reader.IsDBNull(i), Nothing, reader.GetValue(i))
                                       Next
                                       rows.Add(row)
                                   End While
                               End Using
                           End Using
                           Return rows
                       End Function)
        End Function

        ''' <summary>Inserts a row of the given values (identity columns left to the database); returns the identity value the database gave, or Nothing.</summary>
        Friend Function InsertRow(ByVal table As Global.BaseClasses.Data.TableDefinition, ByVal values As IDictionary(Of Global.BaseClasses.Data.BaseColumn, Object)) As Object
            Dim names As New List(Of String)
            Dim markers As New List(Of String)
            Dim parameters As New List(Of Object)
            Dim hasIdentity As Boolean = False
            For Each c As Global.BaseClasses.Data.BaseColumn In table.Columns
                If c.IsIdentity Then
                    hasIdentity = True
                ElseIf values.ContainsKey(c) Then
                    names.Add(Quote(c.Name))
                    markers.Add(AdapterMetaData.ParameterMarker(parameters.Count))
                    parameters.Add(values(c))
                End If
            Next
            Dim sql As New StringBuilder("INSERT INTO " & Quote(table.Name))
            If names.Count = 0 Then
                sql.Append(" DEFAULT VALUES")
            Else
                sql.Append(" (").Append(String.Join(", ", names)).Append(") VALUES (").Append(String.Join(", ", markers)).Append(")")
            End If
            Return Run(Function(connection, tx)
                           Using cmd As DbCommand = NewCommand(connection, tx, sql.ToString(), parameters)
                               cmd.ExecuteNonQuery()
                           End Using
                           If Not hasIdentity Then Return Nothing
                           If AdapterMetaData.IdentityQuery Is Nothing Then Throw New NotSupportedException("The identity value of a new row cannot be read on this database.")
                           Using cmd As DbCommand = NewCommand(connection, tx, AdapterMetaData.IdentityQuery, New Object() {})
                               Return cmd.ExecuteScalar()
                           End Using
                       End Function)
        End Function

        ''' <summary>Deletes the row whose key column holds key.</summary>
        Friend Sub DeleteRow(ByVal table As Global.BaseClasses.Data.TableDefinition, ByVal keyColumn As Global.BaseClasses.Data.BaseColumn, ByVal key As Object)
            Dim sql As String = "DELETE FROM " & Quote(table.Name) & " WHERE " & Quote(keyColumn.Name) & " = " & AdapterMetaData.ParameterMarker(0)
            Run(Function(connection, tx)
                    Using cmd As DbCommand = NewCommand(connection, tx, sql, New Object() {key})
                        Return cmd.ExecuteNonQuery()
                    End Using
                End Function)
        End Sub

        ''' <summary>Sets one column of the row whose key column holds key.</summary>
        Friend Sub UpdateColumn(ByVal table As Global.BaseClasses.Data.TableDefinition, ByVal keyColumn As Global.BaseClasses.Data.BaseColumn, ByVal key As Object, ByVal column As Global.BaseClasses.Data.BaseColumn, ByVal value As Object)
            Dim sql As String = "UPDATE " & Quote(table.Name) & " SET " & Quote(column.Name) & " = " & AdapterMetaData.ParameterMarker(0) &
                " WHERE " & Quote(keyColumn.Name) & " = " & AdapterMetaData.ParameterMarker(1)
            Run(Function(connection, tx)
                    Using cmd As DbCommand = NewCommand(connection, tx, sql, New Object() {value, key})
                        Return cmd.ExecuteNonQuery()
                    End Using
                End Function)
        End Sub
    End Class

End Namespace
