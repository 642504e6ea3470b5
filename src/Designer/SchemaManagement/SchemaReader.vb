Imports System.Data.Common
Imports System.Xml

Namespace Designer.SchemaManagement

    ''' <summary>
    ''' Reads the tables, views, columns and keys of a live database through an open ADO.NET
    ''' connection, and turns one table into the application's table definition XML.
    ''' Values go into the queries as parameters.
    ''' </summary>
    Partial Public Class SchemaReader

        ''' <summary>
        ''' Each member name is also parsed by name into the adapter type in GetColumnValues. A
        ''' member added here needs a member of the same name there, or that parse throws.
        ''' </summary>
        Public Enum DatabaseKind
            SqlServer
            MySql
            Oracle
            Access
        End Enum

        ''' <summary>
        ''' Used for every query and schema call. The reader expects it to be open already, and it
        ''' neither opens nor disposes it. For Access the code casts it to OleDbConnection, so that
        ''' kind needs an OLE DB connection.
        ''' </summary>
        Private ReadOnly _connection As DbConnection
        ''' <summary>
        ''' Fixed for the life of the reader; every query method branches on it to pick its SQL
        ''' dialect or schema call.
        ''' </summary>
        Private ReadOnly _kind As DatabaseKind

        Friend Sub New(ByVal connection As DbConnection, ByVal kind As DatabaseKind)
            _connection = connection
            _kind = kind
        End Sub

#Region "Queries"

        Private Function ParameterMarker(ByVal name As String) As String
            Select Case _kind
                Case DatabaseKind.MySql
                    Return "@" & name
                Case DatabaseKind.Oracle
                    Return ":" & name
                Case Else
                    ' OLE DB takes positional markers.
                    Return "?"
            End Select
        End Function

        ''' <summary>
        ''' Runs sql with the given values as parameters (named p0, p1 … in order; the SQL uses
        ''' {0}, {1} … where each goes).
        ''' </summary>
        Private Function Query(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            ' Builds one marker per value as Object, so the array can be passed to String.Format
            ' as its argument list. With no values the array is empty, and the SQL must then hold
            ' no braces, since String.Format would read them as placeholders.
            Dim markers(values.Length - 1) As Object
            For i As Integer = 0 To values.Length - 1
                markers(i) = ParameterMarker("p" & i)
            Next
            Using command As DbCommand = _connection.CreateCommand()
                ' Example for MySql with values (owner, table): "TABLE_SCHEMA = {0} AND TABLE_NAME
                ' = {1}" becomes "TABLE_SCHEMA = @p0 AND TABLE_NAME = @p1". With the positional
                ' "?", each occurrence binds to the next parameter in order, so SQL for those
                ' kinds must use each placeholder once and in ascending order. Named markers are
                ' what let Oracle's table list reuse {0}.
                command.CommandText = String.Format(sql, markers)
                For i As Integer = 0 To values.Length - 1
                    Dim parameter As DbParameter = command.CreateParameter()
                    ' Parameter names match their markers, except that trimming "?" leaves an
                    ' empty name for positional markers, so those bind by the order of this loop.
                    parameter.ParameterName = ParameterMarker("p" & i).TrimStart("?"c)
                    parameter.Value = values(i)
                    command.Parameters.Add(parameter)
                Next
                ' Loads the reader fully into a DataTable and closes it before the command is
                ' disposed, so callers get rows detached from the connection.
                Dim result As New DataTable()
                Using reader As DbDataReader = command.ExecuteReader()
                    result.Load(reader)
                End Using
                Return result
            End Using
        End Function

        ''' <summary>
        ''' Reads a cell as text: DBNull gives "", and anything else is converted with the invariant
        ''' culture, so numbers such as precisions never pick up locale separators. Callers test for
        ''' emptiness on this result rather than on DBNull.
        ''' </summary>
        Private Shared Function Text(ByVal row As DataRow, ByVal column As String) As String
            If row.IsNull(column) Then Return ""
            Return Convert.ToString(row(column), Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>The schema (owner) whose tables are read.</summary>
        Friend Function GetOwner() As String
            ' Each query branch reads row 0 of its result. Access returns "" here, and that value
            ' flows into the owner-based queries and into the definition's Owner setting.
            Select Case _kind
                Case DatabaseKind.MySql
                    Return Text(Query("SELECT DATABASE() AS OWNER").Rows(0), "OWNER")
                Case DatabaseKind.SqlServer
                    Return Text(Query("SELECT SCHEMA_NAME() AS OWNER").Rows(0), "OWNER")
                Case DatabaseKind.Oracle
                    Return Text(Query("SELECT SYS_CONTEXT('USERENV', 'CURRENT_SCHEMA') AS OWNER FROM DUAL").Rows(0), "OWNER")
                Case Else
                    Return ""
            End Select
        End Function

        ''' <summary>The server's product name and version, as the server reports it.</summary>
        Friend Function GetServerProductName() As String
            Select Case _kind
                Case DatabaseKind.SqlServer
                    Return Text(Query("SELECT @@VERSION AS PRODUCT").Rows(0), "PRODUCT")
                Case DatabaseKind.MySql
                    Return Text(Query("SELECT CONCAT(@@version_comment, ' ', VERSION()) AS PRODUCT").Rows(0), "PRODUCT")
                Case DatabaseKind.Oracle
                    Return Text(Query("SELECT BANNER AS PRODUCT FROM V$VERSION WHERE ROWNUM = 1").Rows(0), "PRODUCT")
                Case Else
                    ' For Access the product comes from the provider's DataSourceInformation
                    ' collection, with its name and version joined by a space.
                    Dim info As DataRow = _connection.GetSchema(DbMetaDataCollectionNames.DataSourceInformation).Rows(0)
                    Return Text(info, DbMetaDataColumnNames.DataSourceProductName) & " " & Text(info, DbMetaDataColumnNames.DataSourceProductVersion)
            End Select
        End Function

        ''' <summary>
        ''' The tables and views of the database: one row each with TABLE_SCHEMA, TABLE_NAME and
        ''' TABLE_TYPE ("TABLE" or "VIEW"), ordered by name.
        ''' </summary>
        Friend Function GetTables() As DataTable
            Dim result As DataTable
            ' Every branch yields the same three columns, so callers can read TABLE_SCHEMA,
            ' TABLE_NAME and TABLE_TYPE without knowing the kind. Anything that is not a view
            ' reports as "TABLE".
            Select Case _kind
                Case DatabaseKind.MySql
                    result = Query("SELECT TABLE_SCHEMA, TABLE_NAME, CASE WHEN TABLE_TYPE = 'VIEW' THEN 'VIEW' ELSE 'TABLE' END AS TABLE_TYPE " & _
                                   "FROM information_schema.TABLES WHERE TABLE_SCHEMA = DATABASE() ORDER BY TABLE_NAME")
                ' Unlike the MySql branch, this one has no schema filter, so tables of every
                ' schema come back, possibly with repeated names.
                Case DatabaseKind.SqlServer
                    result = Query("SELECT TABLE_SCHEMA, TABLE_NAME, CASE WHEN TABLE_TYPE = 'VIEW' THEN 'VIEW' ELSE 'TABLE' END AS TABLE_TYPE " & _
                                   "FROM INFORMATION_SCHEMA.TABLES ORDER BY TABLE_NAME")
                Case DatabaseKind.Oracle
                    ' The owner comes from GetOwner, and both halves of the union use it through
                    ' the one named parameter. ORDER BY 2 sorts the combined rows by name.
                    result = Query("SELECT OWNER AS TABLE_SCHEMA, TABLE_NAME, 'TABLE' AS TABLE_TYPE FROM ALL_TABLES WHERE OWNER = {0} " & _
                                   "UNION ALL SELECT OWNER, VIEW_NAME, 'VIEW' FROM ALL_VIEWS WHERE OWNER = {0} ORDER BY 2", GetOwner())
                Case Else
                    Dim accessConnection As OleDb.OleDbConnection = CType(_connection, OleDb.OleDbConnection)
                    ' Four Nothing restrictions ask for every catalog entry. The Select below
                    ' keeps only rows typed TABLE or VIEW, dropping system and other entry types,
                    ' and sorts them by name.
                    Dim all As DataTable = accessConnection.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, Nothing})
                    result = New DataTable()
                    result.Columns.Add("TABLE_SCHEMA")
                    result.Columns.Add("TABLE_NAME")
                    result.Columns.Add("TABLE_TYPE")
                    For Each row As DataRow In all.Select("TABLE_TYPE IN ('TABLE', 'VIEW')", "TABLE_NAME")
                        ' Access rows carry an empty schema, which ReadTableDefinition reads as
                        ' "keep the owner from GetOwner".
                        result.Rows.Add("", row("TABLE_NAME"), row("TABLE_TYPE"))
                    Next
            End Select
            Return result
        End Function

        ''' <summary>The names of the tables and views.</summary>
        Friend Function GetTableNames() As ArrayList
            Dim result As New ArrayList()
            ' Returns names only, in GetTables order; for SqlServer the same name may appear once
            ' per schema.
            For Each row As DataRow In GetTables().Rows
                result.Add(Text(row, "TABLE_NAME"))
            Next
            Return result
        End Function

        ''' <summary>The distinct values of a column of a table (the roles of a roles table), in order; nulls left out.</summary>
        Friend Function GetColumnValues(ByVal tableName As String, ByVal columnName As String) As ArrayList
            ' Maps the kind to the adapter type by member name: DatabaseKind.Oracle becomes the
            ' adapter member named "Oracle". Enum.Parse throws if that name is absent.
            Dim adapterType As BaseClasses.Data.SqlProvider.AdapterMetaData.SQLAdapterType = CType([Enum].Parse(GetType(BaseClasses.Data.SqlProvider.AdapterMetaData.SQLAdapterType), _kind.ToString()), BaseClasses.Data.SqlProvider.AdapterMetaData.SQLAdapterType)
            Dim column As String = BaseClasses.Data.SqlProvider.RDbAdapterUtils.EncodeIdentifier(columnName, adapterType)
            Dim result As New ArrayList()
            ' Table and column names cannot be parameters, so they go through EncodeIdentifier for
            ' the kind before being joined into the SQL. DISTINCT drops duplicates, and ORDER BY 1
            ' sorts by the single selected column.
            For Each row As DataRow In Query("SELECT DISTINCT " & column & " FROM " & BaseClasses.Data.SqlProvider.RDbAdapterUtils.EncodeIdentifier(tableName, adapterType) & " WHERE " & column & " IS NOT NULL ORDER BY 1").Rows
                ' Each value becomes invariant-culture text, so a numeric role 1 yields "1".
                result.Add(Convert.ToString(row(0), Globalization.CultureInfo.InvariantCulture))
            Next
            Return result
        End Function

        ''' <summary>
        ''' The columns of a table in their order: COLUMN_NAME, DATA_TYPE, CHAR_LENGTH,
        ''' NUMERIC_PRECISION, NUMERIC_SCALE, IS_NULLABLE (YES/NO), COLUMN_DEFAULT, IS_IDENTITY (1/0).
        ''' </summary>
        Friend Function GetColumns(ByVal tableName As String, ByVal owner As String) As DataTable
            ' Every branch returns the eight columns named in the summary, so ReadTableDefinition
            ' reads them the same way. Owner and tableName must be spelled as the database stores
            ' them, because the SQL comparisons are exact.
            Select Case _kind
                Case DatabaseKind.MySql
                    Return Query("SELECT COLUMN_NAME, DATA_TYPE, CHARACTER_MAXIMUM_LENGTH AS CHAR_LENGTH, NUMERIC_PRECISION, NUMERIC_SCALE, " & _
                                 "IS_NULLABLE, COLUMN_DEFAULT, CASE WHEN EXTRA LIKE '%auto_increment%' THEN 1 ELSE 0 END AS IS_IDENTITY " & _
                                 "FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = {0} AND TABLE_NAME = {1} ORDER BY ORDINAL_POSITION", owner, tableName)
                Case DatabaseKind.SqlServer
                    Return Query("SELECT COLUMN_NAME, DATA_TYPE, CHARACTER_MAXIMUM_LENGTH AS CHAR_LENGTH, NUMERIC_PRECISION, NUMERIC_SCALE, " & _
                                 "IS_NULLABLE, COLUMN_DEFAULT, COLUMNPROPERTY(OBJECT_ID(QUOTENAME(TABLE_SCHEMA) + '.' + QUOTENAME(TABLE_NAME)), COLUMN_NAME, 'IsIdentity') AS IS_IDENTITY " & _
                                 "FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = {0} AND TABLE_NAME = {1} ORDER BY ORDINAL_POSITION", owner, tableName)
                Case DatabaseKind.Oracle
                    Return Query("SELECT COLUMN_NAME, DATA_TYPE, CHAR_LENGTH, DATA_PRECISION AS NUMERIC_PRECISION, DATA_SCALE AS NUMERIC_SCALE, " & _
                                 "CASE NULLABLE WHEN 'Y' THEN 'YES' ELSE 'NO' END AS IS_NULLABLE, NULL AS COLUMN_DEFAULT, 0 AS IS_IDENTITY " & _
                                 "FROM ALL_TAB_COLUMNS WHERE OWNER = {0} AND TABLE_NAME = {1} ORDER BY COLUMN_ID", owner, tableName)
                Case Else
                    Dim accessConnection As OleDb.OleDbConnection = CType(_connection, OleDb.OleDbConnection)
                    ' The third restriction limits the schema rows to the given table name.
                    Dim all As DataTable = accessConnection.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, tableName, Nothing})
                    Dim result As New DataTable()
                    For Each name As String In New String() {"COLUMN_NAME", "DATA_TYPE", "CHAR_LENGTH", "NUMERIC_PRECISION", "NUMERIC_SCALE", "IS_NULLABLE", "COLUMN_DEFAULT", "IS_IDENTITY"}
                        result.Columns.Add(name)
                    Next
                    For Each row As DataRow In all.Select("", "ORDINAL_POSITION")
                        ' OLE DB reports DATA_TYPE as an OleDbType number, and its enum name (for
                        ' example VarWChar or LongVarWChar) becomes the type text. This is why
                        ' GetColumnType lists lower-cased OleDbType names such as "currency",
                        ' "single" and "unsignedint".
                        Dim typeName As String = [Enum].GetName(GetType(OleDb.OleDbType), CInt(row("DATA_TYPE")))
                        result.Rows.Add(row("COLUMN_NAME"), typeName, row("CHARACTER_MAXIMUM_LENGTH"), row("NUMERIC_PRECISION"), row("NUMERIC_SCALE"), _
                                        If(CBool(row("IS_NULLABLE")), "YES", "NO"), row("COLUMN_DEFAULT"), 0)
                    Next
                    Return result
            End Select
        End Function

        ''' <summary>The names of the primary key columns of a table.</summary>
        Friend Function GetPrimaryKeyColumns(ByVal tableName As String, ByVal owner As String) As ArrayList
            Dim rows As DataTable
            Select Case _kind
                ' Both kinds share the INFORMATION_SCHEMA query. The join also matches TABLE_NAME
                ' because MySql names every primary key constraint PRIMARY, so schema and
                ' constraint name alone would pair keys of different tables.
                Case DatabaseKind.MySql, DatabaseKind.SqlServer
                    rows = Query("SELECT k.COLUMN_NAME FROM INFORMATION_SCHEMA.TABLE_CONSTRAINTS t " & _
                                 "JOIN INFORMATION_SCHEMA.KEY_COLUMN_USAGE k ON k.CONSTRAINT_SCHEMA = t.CONSTRAINT_SCHEMA AND k.CONSTRAINT_NAME = t.CONSTRAINT_NAME AND k.TABLE_NAME = t.TABLE_NAME " & _
                                 "WHERE t.CONSTRAINT_TYPE = 'PRIMARY KEY' AND t.TABLE_SCHEMA = {0} AND t.TABLE_NAME = {1} ORDER BY k.ORDINAL_POSITION", owner, tableName)
                Case DatabaseKind.Oracle
                    rows = Query("SELECT cc.COLUMN_NAME FROM ALL_CONSTRAINTS c JOIN ALL_CONS_COLUMNS cc ON cc.OWNER = c.OWNER AND cc.CONSTRAINT_NAME = c.CONSTRAINT_NAME " & _
                                 "WHERE c.CONSTRAINT_TYPE = 'P' AND c.OWNER = {0} AND c.TABLE_NAME = {1} ORDER BY cc.POSITION", owner, tableName)
                Case Else
                    Dim accessConnection As OleDb.OleDbConnection = CType(_connection, OleDb.OleDbConnection)
                    ' The third restriction filters the primary key rows to this table; their
                    ' COLUMN_NAME is read below like the other branches.
                    rows = accessConnection.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Primary_Keys, New Object() {Nothing, Nothing, tableName})
            End Select
            Dim result As New ArrayList()
            ' The SQL branches return names in key order, so a compound key keeps its column
            ' order.
            For Each row As DataRow In rows.Rows
                result.Add(Text(row, "COLUMN_NAME"))
            Next
            Return result
        End Function

        ''' <summary>
        ''' The foreign keys of a table, one row per column: FK_NAME, FK_COLUMN, PK_OWNER,
        ''' PK_TABLE, PK_COLUMN.
        ''' </summary>
        Friend Function GetForeignKeys(ByVal tableName As String, ByVal owner As String) As DataTable
            Select Case _kind
                Case DatabaseKind.MySql
                    ' MySql records the referenced schema, table and column on the same
                    ' KEY_COLUMN_USAGE row as the foreign key column, so no join is needed. Rows
                    ' without a referenced table are not foreign keys.
                    Return Query("SELECT CONSTRAINT_NAME AS FK_NAME, COLUMN_NAME AS FK_COLUMN, REFERENCED_TABLE_SCHEMA AS PK_OWNER, " & _
                                 "REFERENCED_TABLE_NAME AS PK_TABLE, REFERENCED_COLUMN_NAME AS PK_COLUMN FROM information_schema.KEY_COLUMN_USAGE " & _
                                 "WHERE TABLE_SCHEMA = {0} AND TABLE_NAME = {1} AND REFERENCED_TABLE_NAME IS NOT NULL ORDER BY CONSTRAINT_NAME, ORDINAL_POSITION", owner, tableName)
                Case DatabaseKind.SqlServer
                    ' The referential constraint links the foreign key to the unique or primary
                    ' key it points at. Pairing pk and fk rows on ORDINAL_POSITION matches the nth
                    ' column of a compound key with the nth referenced column, giving one row per
                    ' column.
                    Return Query("SELECT fk.CONSTRAINT_NAME AS FK_NAME, fk.COLUMN_NAME AS FK_COLUMN, pk.TABLE_SCHEMA AS PK_OWNER, pk.TABLE_NAME AS PK_TABLE, pk.COLUMN_NAME AS PK_COLUMN " & _
                                 "FROM INFORMATION_SCHEMA.REFERENTIAL_CONSTRAINTS r " & _
                                 "JOIN INFORMATION_SCHEMA.KEY_COLUMN_USAGE fk ON fk.CONSTRAINT_SCHEMA = r.CONSTRAINT_SCHEMA AND fk.CONSTRAINT_NAME = r.CONSTRAINT_NAME " & _
                                 "JOIN INFORMATION_SCHEMA.KEY_COLUMN_USAGE pk ON pk.CONSTRAINT_SCHEMA = r.UNIQUE_CONSTRAINT_SCHEMA AND pk.CONSTRAINT_NAME = r.UNIQUE_CONSTRAINT_NAME AND pk.ORDINAL_POSITION = fk.ORDINAL_POSITION " & _
                                 "WHERE fk.TABLE_SCHEMA = {0} AND fk.TABLE_NAME = {1} ORDER BY fk.CONSTRAINT_NAME, fk.ORDINAL_POSITION", owner, tableName)
                Case DatabaseKind.Oracle
                    ' Oracle uses the same pairing: R_OWNER and R_CONSTRAINT_NAME lead from the
                    ' foreign key to the referenced constraint, and POSITION pairs their columns.
                    Return Query("SELECT c.CONSTRAINT_NAME AS FK_NAME, fc.COLUMN_NAME AS FK_COLUMN, p.OWNER AS PK_OWNER, p.TABLE_NAME AS PK_TABLE, pc.COLUMN_NAME AS PK_COLUMN " & _
                                 "FROM ALL_CONSTRAINTS c JOIN ALL_CONSTRAINTS p ON p.OWNER = c.R_OWNER AND p.CONSTRAINT_NAME = c.R_CONSTRAINT_NAME " & _
                                 "JOIN ALL_CONS_COLUMNS fc ON fc.OWNER = c.OWNER AND fc.CONSTRAINT_NAME = c.CONSTRAINT_NAME " & _
                                 "JOIN ALL_CONS_COLUMNS pc ON pc.OWNER = p.OWNER AND pc.CONSTRAINT_NAME = p.CONSTRAINT_NAME AND pc.POSITION = fc.POSITION " & _
                                 "WHERE c.CONSTRAINT_TYPE = 'R' AND c.OWNER = {0} AND c.TABLE_NAME = {1} ORDER BY c.CONSTRAINT_NAME, fc.POSITION", owner, tableName)
                Case Else
                    Dim accessConnection As OleDb.OleDbConnection = CType(_connection, OleDb.OleDbConnection)
                    ' The sixth restriction is the foreign key table name, so only keys declared
                    ' on this table come back. The referenced owner is left empty below, matching
                    ' the empty Access schema in GetTables.
                    Dim all As DataTable = accessConnection.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Foreign_Keys, New Object() {Nothing, Nothing, Nothing, Nothing, Nothing, tableName})
                    Dim result As New DataTable()
                    For Each name As String In New String() {"FK_NAME", "FK_COLUMN", "PK_OWNER", "PK_TABLE", "PK_COLUMN"}
                        result.Columns.Add(name)
                    Next
                    For Each row As DataRow In all.Rows
                        result.Rows.Add(row("FK_NAME"), row("FK_COLUMN_NAME"), "", row("PK_TABLE_NAME"), row("PK_COLUMN_NAME"))
                    Next
                    Return result
            End Select
        End Function

#End Region

#Region "Table definition"

        ''' <summary>
        ''' The application's type name for a database type: Number, Date, Boolean, Binary,
        ''' Very Large String or String.
        ''' </summary>
        Friend Shared Function GetColumnType(ByVal dbType As String) As String
            ' Matching is on the lower-cased name, so "DateTime2" and "DATETIME2" both give
            ' "Date".
            Dim name As String = dbType.ToLowerInvariant()
            Select Case name
                Case "int", "integer", "bigint", "smallint", "tinyint", "mediumint", "decimal", "numeric", "number", "float", _
                     "double", "real", "money", "smallmoney", "binary_float", "binary_double", "currency", "single", _
                     "unsignedtinyint", "unsignedsmallint", "unsignedint", "unsignedbigint"
                    Return "Number"
                Case "date", "datetime", "datetime2", "smalldatetime", "datetimeoffset", "timestamp", "time", "year", "dbdate", "dbtime", "dbtimestamp"
                    Return "Date"
                Case "bit", "boolean"
                    Return "Boolean"
                Case "text", "ntext", "mediumtext", "longtext", "clob", "nclob", "long", "longvarwchar", "longvarchar"
                    Return "Very Large String"
                Case "blob", "mediumblob", "longblob", "tinyblob", "binary", "varbinary", "image", "raw", "long raw", "longvarbinary"
                    Return "Binary"
                Case Else
                    ' Catches parameterised names the list cannot spell exactly: Oracle's
                    ' "TIMESTAMP(6)" lowercases to "timestamp(6)" and becomes "Date". Every other
                    ' unlisted name, such as "varchar2" or "nvarchar", becomes "String".
                    If name.StartsWith("timestamp") Then Return "Date"
                    Return "String"
            End Select
        End Function

        ''' <summary>
        ''' Reads one table or view into a table definition, its connection named connectionName.
        ''' Nothing when the database has no such table.
        ''' </summary>
        Friend Function ReadTableDefinition(ByVal tableName As String, ByVal connectionName As String) As XmlTableDefinition
            ' Starts from the connection's current schema; a non-empty schema on the matched table
            ' row replaces it below.
            Dim owner As String = GetOwner()
            Dim tableRow As DataRow = Nothing
            For Each row As DataRow In GetTables().Rows
                ' Names are matched ignoring case and the first match wins. With names repeated
                ' across SqlServer schemas, the first one in name order is taken.
                If String.Equals(Text(row, "TABLE_NAME"), tableName, StringComparison.OrdinalIgnoreCase) Then
                    tableRow = row
                    Exit For
                End If
            Next
            If tableRow Is Nothing Then Return Nothing
            ' The database's own spelling replaces the caller's, because the key and column
            ' queries compare names exactly; "orders" asked of Oracle becomes "ORDERS".
            tableName = Text(tableRow, "TABLE_NAME")
            If Text(tableRow, "TABLE_SCHEMA") <> "" Then owner = Text(tableRow, "TABLE_SCHEMA")
            Dim isView As Boolean = Text(tableRow, "TABLE_TYPE") = "VIEW"

            Dim result As New XmlTableDefinition()
            Dim definition As Designer.Definition = result.Definition
            Dim document As XmlDocument = definition.XmlDocument
            definition.SetTableType(If(isView, Designer.Definition.TABLETYPES.VIEW, Designer.Definition.TABLETYPES.GENERIC))
            definition.SetMiscValue("Owner", owner)
            definition.SetMiscValue("TableName", tableName)
            definition.SetMiscValue("ConnectionName", connectionName)
            ' Writes "N" for create, edit and delete on views and "Y" on tables; view permission
            ' is set to "Y" for both.
            result.SetReadOnlyInformation(isView)
            ' The database set these flags (a view takes no new, changed or deleted records).
            definition.SetCanCreateRecords(DefinitionDocument.DataSources.Database)
            definition.SetCanEditRecords(DefinitionDocument.DataSources.Database)
            definition.SetCanDeleteRecords(DefinitionDocument.DataSources.Database)
            definition.SetCanViewRecords(DefinitionDocument.DataSources.Database)

            ' Keys are read once, before the column loop, and looked up for each column.
            Dim primaryKeys As ArrayList = GetPrimaryKeyColumns(tableName, owner)
            Dim foreignKeys As DataTable = GetForeignKeys(tableName, owner)
            ' Zero-based position of the column. It sets the internal name and column number,
            ' while Priority is one higher, so the third column gets InternalName "2" and Priority
            ' "3".
            Dim number As Integer = 0
            For Each row As DataRow In GetColumns(tableName, owner).Rows
                Dim columnName As String = Text(row, "COLUMN_NAME")
                Dim dbType As String = Text(row, "DATA_TYPE")
                Dim column As XmlElement = document.CreateElement(Designer.Definition.ColumnTag)
                ' The element is attached before its tags are written, and the ColumnDefinition
                ' below wraps this same element.
                definition.ColumnDefinition.AppendChild(column)
                column.SetAttribute("InternalName", CStr(number))
                column.SetAttribute("Priority", CStr(number + 1))
                column.SetAttribute(Designer.Definition.ColumnNumAttributeName, CStr(number))
                ' Only the text "1" counts, matching the 1/0 that GetColumns reports for each
                ' kind.
                Dim isIdentity As Boolean = Text(row, "IS_IDENTITY") = "1"
                Dim notNull As Boolean = Text(row, "IS_NULLABLE").ToUpperInvariant() = "NO"
                Dim length As String = Text(row, "CHAR_LENGTH")
                ' Without a character length, numeric types get "precision.scale": decimal(10,2)
                ' gives "10.2", and precision 10 with a NULL scale gives "10.0". Types with
                ' neither keep "".
                If length = "" AndAlso Text(row, "NUMERIC_PRECISION") <> "" Then
                    length = Text(row, "NUMERIC_PRECISION") & "." & If(Text(row, "NUMERIC_SCALE") = "", "0", Text(row, "NUMERIC_SCALE"))
                End If
                SetTag(column, Designer.Definition.columnTags.DISPLAY_NAME, columnName)
                SetTag(column, Designer.Definition.columnTags.TYPE, GetColumnType(dbType))
                SetTag(column, Designer.Definition.columnTags.DB_TYPE, dbType)
                SetTag(column, Designer.Definition.columnTags.LENGTH_SET, length)
                SetTag(column, Designer.Definition.columnTags.DB_DEFAULT, Text(row, "COLUMN_DEFAULT"))
                ' Contains compares exactly, and both names come from the same database's
                ' spelling.
                SetTag(column, Designer.Definition.columnTags.PK, If(primaryKeys.Contains(columnName), "Y", "N"))
                SetTag(column, Designer.Definition.columnTags.NOT_NULL, If(notNull, "Y", "N"))
                ' The database produces identity values, so such columns are also marked
                ' read-only.
                If isIdentity Then
                    SetTag(column, Designer.Definition.columnTags.IDENTITY, "Y")
                    SetTag(column, Designer.Definition.columnTags.READ_ONLY, "Y")
                End If
                Dim columnDefinition As New ColumnDefinition(column, result)
                ' Every foreign key row naming this column is applied, so a column in two keys
                ' gets both. The referenced column is passed for both column arguments.
                For Each fk As DataRow In foreignKeys.Rows
                    If Text(fk, "FK_COLUMN") = columnName Then
                        columnDefinition.SetForeignKey(Text(fk, "FK_NAME"), Text(fk, "PK_TABLE"), Text(fk, "PK_OWNER"), _
                                                       ForeignKey.ForeignKeyType.Explicit, Text(fk, "PK_COLUMN"), Text(fk, "PK_COLUMN"))
                    End If
                Next
                number += 1
            Next
            Return result
        End Function

        ''' <summary>
        ''' Thin wrapper over Definition.WriteColumnTag that keeps the column loop short.
        ''' </summary>
        Private Shared Sub SetTag(ByVal column As XmlElement, ByVal tag As Designer.Definition.columnTags, ByVal value As String)
            Designer.Definition.WriteColumnTag(column, tag, value)
        End Sub

#End Region

    End Class

End Namespace
