Imports System.IO
Imports System.Management
Imports System.Text
Imports GalvaVik.Designer.SchemaManagement

Namespace Designer

    ''' <summary>
    ''' Writes the data access code files of one table from the templates in
    ''' Designer\CodeGenerator\Templates\{project format}\DataAccess\ under the install root:
    ''' the embedded definition class (the table definition file's XML as a string), the SQL
    ''' access, table access and record classes, each as a generated base class (rewritten on
    ''' every run) and a class the user may edit (written only when missing).
    ''' A template is named for the class it makes and the language's extension, with
    ''' ".template" after it (TableAccessBase.vb.template); the markers below are replaced in it.
    ''' </summary>
    Partial Public Class DataAccessBuilder

        Friend Const AppNamespaceMarker As String = "<!-- APP_NAMESPACE -->"
        Friend Const AppNameMarker As String = "<!-- APP_NAME -->"
        Friend Const TableNameMarker As String = "<!-- TABLE_NAME -->"
        Friend Const TableDefinitionStringMarker As String = "<!-- TABLE_DEFINITION_STRING -->"
        Friend Const DefinitionClassMarker As String = "<!-- TABLE_DEFINITION_CLASS -->"
        Friend Const SqlAccessClassMarker As String = "<!-- TABLE_SQL_CLASS -->"
        Friend Const SqlAccessBaseClassMarker As String = "<!-- TABLE_SQL_BASE_CLASS -->"
        Friend Const TableAccessClassMarker As String = "<!-- TABLE_ACCESS_CLASS -->"
        Friend Const TableAccessBaseClassMarker As String = "<!-- TABLE_ACCESS_BASE_CLASS_NAME -->"
        Friend Const RecordClassMarker As String = "<!-- RECORD_CLASS -->"
        Friend Const RecordBaseClassMarker As String = "<!-- RECORD_BASE_CLASS_NAME -->"
        ''' <summary>One ColumnAccess template per column, in the definition's column order.</summary>
        Friend Const ColumnAccessMarker As String = "<!-- COLUMN_ACCESS_PROPERTIES -->"
        ''' <summary>One FieldAccess template per column, in the definition's column order.</summary>
        Friend Const FieldAccessMarker As String = "<!-- FIELD_ACCESS_METHODS -->"
        Friend Const ColumnNameMarker As String = "<!-- COLUMN_NAME -->"
        Friend Const ColumnPropertyMarker As String = "<!-- COLUMN_PROPERTY -->"
        Friend Const ColumnClassMarker As String = "<!-- COLUMN_CLASS -->"
        Friend Const ColumnIndexMarker As String = "<!-- COLUMN_INDEX -->"

        ''' <summary>What the builder reads for one table: its definition file, parsed.</summary>
        Public Class CacheEntry
            Friend ReadOnly TableName As String
            Friend ReadOnly FilePath As String
            Friend ReadOnly DefinitionXml As String
            Friend ReadOnly Definition As XmlTableDefinition

            Friend Sub New(ByVal tableName As String, ByVal filePath As String, ByVal definitionXml As String)
                Me.TableName = tableName
                Me.FilePath = filePath
                Me.DefinitionXml = definitionXml
                Me.Definition = New XmlTableDefinition(definitionXml)
            End Sub
        End Class

        ''' <summary>Reads the table definition file (.tbf) of the table.</summary>
        Friend Shared Function CreateCacheEntry(ByVal tableName As String, ByVal filePath As String) As CacheEntry
            Return New CacheEntry(tableName, filePath, File.ReadAllText(LocalPath(filePath)))
        End Function

        Private ReadOnly _entry As CacheEntry
        Private ReadOnly _onMessage As SectionHandler
        Private ReadOnly _templateDir As String
        Private ReadOnly _dataAccessDir As String
        Private ReadOnly _businessLayerDir As String
        Private ReadOnly _language As CodeLanguage
        Private ReadOnly _appNamespace As String
        Private ReadOnly _appName As String

        ''' <summary>
        ''' A builder for the table of the entry that writes the data access classes into
        ''' dataAccessDir and the business classes into businessLayerDir, in the application's
        ''' language and namespace.
        ''' </summary>
        Friend Sub New(ByVal entry As CacheEntry, ByVal messageDelegate As SectionHandler, ByVal templateDir As String, ByVal dataAccessDir As String, ByVal businessLayerDir As String)
            _entry = entry
            _onMessage = messageDelegate
            _templateDir = templateDir
            _dataAccessDir = dataAccessDir
            _businessLayerDir = businessLayerDir
            _language = ApplicationFunctions.GetApplicationCodeLanguage()
            _appNamespace = ApplicationFunctions.GetApplicationNamespace()
            _appName = ApplicationFunctions.GetApplicationName()
        End Sub

        Private ReadOnly Property Name() As String
            Get
                Return _entry.TableName
            End Get
        End Property

        ''' <summary>Every file of the table.</summary>
        Friend Sub Build()
            GenerateEmbeddedDefinition()
            createSqlAccessGen()
            createSqlAccessSafe()
            createTableGen()
            createTableSafe()
            createRecordGen()
            createRecordSafe()
        End Sub

        Friend Sub GenerateEmbeddedDefinition()
            Write("TableAccessDefinition", _dataAccessDir, NamingPolicy.GetTableAccessDefinitionClassFileName(Name, _language), True)
        End Sub

        Friend Sub createSqlAccessGen()
            Write("SqlAccessBase", _dataAccessDir, NamingPolicy.GetTableSqlAccessBaseClassFileName(Name, _language), True)
        End Sub

        Friend Sub createSqlAccessSafe()
            Write("SqlAccess", _dataAccessDir, NamingPolicy.GetTableSqlAccessClassFileName(Name, _language), False)
        End Sub

        Friend Sub createTableGen()
            Write("TableAccessBase", _businessLayerDir, NamingPolicy.GetTableAccessBaseClassFileName(Name, _language), True)
        End Sub

        Friend Sub createTableSafe()
            Write("TableAccess", _businessLayerDir, NamingPolicy.GetTableAccessClassFileName(Name, _language), False)
        End Sub

        Friend Sub createRecordGen()
            Write("RecordBase", _businessLayerDir, NamingPolicy.GetRecordBaseClassFileName(Name, _language), True)
        End Sub

        Friend Sub createRecordSafe()
            Write("Record", _businessLayerDir, NamingPolicy.GetRecordClassFileName(Name, _language), False)
        End Sub

        ''' <summary>
        ''' Fills the template and writes the file; a class the user may edit (overwrite False)
        ''' is left alone when its file exists.
        ''' </summary>
        Private Sub Write(ByVal templateName As String, ByVal directory As String, ByVal fileName As String, ByVal overwrite As Boolean)
            Dim target As String = LocalPath(Path.Combine(directory, fileName))
            If Not overwrite AndAlso File.Exists(target) Then Return
            Report("Generating " & fileName)
            Dim text As String = FillTableMarkers(ReadTemplate(templateName))
            If text.Contains(ColumnAccessMarker) Then text = text.Replace(ColumnAccessMarker, ColumnCode("ColumnAccess"))
            If text.Contains(FieldAccessMarker) Then text = text.Replace(FieldAccessMarker, ColumnCode("FieldAccess"))
            System.IO.Directory.CreateDirectory(Path.GetDirectoryName(target))
            File.WriteAllText(target, text, Encoding.UTF8)
        End Sub

        Private Function ReadTemplate(ByVal templateName As String) As String
            Dim extension As String = If(_language = CodeLanguage.CSharp, "cs", "vb")
            Return File.ReadAllText(LocalPath(Path.Combine(_templateDir, templateName & "." & extension & ".template")))
        End Function

        Private Function FillTableMarkers(ByVal text As String) As String
            Return text.Replace(AppNamespaceMarker, _appNamespace) _
                       .Replace(AppNameMarker, _appName) _
                       .Replace(TableNameMarker, Name) _
                       .Replace(TableDefinitionStringMarker, _entry.DefinitionXml.Replace("""", """""").Replace(vbCr, "").Replace(vbLf, " ")) _
                       .Replace(DefinitionClassMarker, NamingPolicy.GetTableAccessDefinitionClassName(Name)) _
                       .Replace(SqlAccessClassMarker, NamingPolicy.GetTableSqlAccessClassName(Name)) _
                       .Replace(SqlAccessBaseClassMarker, NamingPolicy.GetTableSqlAccessBaseClassName(Name)) _
                       .Replace(TableAccessClassMarker, NamingPolicy.GetTableAccessClassName(Name)) _
                       .Replace(TableAccessBaseClassMarker, NamingPolicy.GetTableAccessBaseClassName(Name)) _
                       .Replace(RecordClassMarker, NamingPolicy.GetRecordClassName(Name)) _
                       .Replace(RecordBaseClassMarker, NamingPolicy.GetRecordBaseClassName(Name))
        End Function

        ''' <summary>
        ''' The column template filled once per column: the column's name, its property name
        ''' (the identifier of its code name, first letter upper case, e.g. Create_date), its
        ''' column class (the column type followed by "Column", e.g. StringColumn) and its index.
        ''' </summary>
        Private Function ColumnCode(ByVal templateName As String) As String
            Dim template As String = FillTableMarkers(ReadTemplate(templateName))
            Dim result As New StringBuilder()
            Dim index As Integer = 0
            For Each column As Schema.ColumnDefinition In _entry.Definition.GetColumns()
                Dim identifier As String = NameFormatter.ToIdentifier(column.UniqueName)
                If identifier.Length > 0 Then identifier = Char.ToUpperInvariant(identifier(0)) & identifier.Substring(1)
                Dim columnClass As String = If(column.Type = "", "Base", column.Type) & "Column"
                result.Append(template.Replace(ColumnNameMarker, column.DisplayName) _
                                      .Replace(ColumnPropertyMarker, identifier) _
                                      .Replace(ColumnClassMarker, columnClass) _
                                      .Replace(ColumnIndexMarker, index.ToString()))
                index += 1
            Next
            Return result.ToString()
        End Function

        Private Sub Report(ByVal message As String)
            If _onMessage IsNot Nothing Then
                _onMessage.Invoke(Nothing, New StatusMessageEventArgs(message, MessageHub.MessageLevel.Information, MessageHub.MessagePriority.Normal))
            End If
        End Sub

        ''' <summary>The designer writes paths with backslashes; this machine may separate with "/".</summary>
        Private Shared Function LocalPath(ByVal filePath As String) As String
            Return filePath.Replace("\"c, Path.DirectorySeparatorChar)
        End Function

    End Class

End Namespace
