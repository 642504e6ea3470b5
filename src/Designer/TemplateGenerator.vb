' Drives code generation for one table. The constructor takes the table's context from
' DesignerCache and classifies the table as physical or virtual (a query) and as keyed or keyless.
' GenerateFiles then runs the generation steps in a fixed order; each step delegates to one
' DataAccessBuilder, created lazily, and reports progress. Record classes are written by exactly
' one of two steps, chosen by whether the table is virtual. The file also defines template
' placeholder markers and ConstructLines, which turns an XML element into lines of string-literal
' code.
Imports System.Text
Imports System.Web
Imports System.Xml
Imports System.Management

Namespace Designer
    Partial Friend Class TemplateGenerator
        ''' <summary>
        ''' These markers are matched as exact text in templates, so changing a value breaks every
        ''' template that contains it. Most use XML comment syntax; the IUser markers use ${...}.
        ''' </summary>
        Friend Const NamespacePlaceholder As String = "<!-- APP_NAMESPACE -->"
        Friend Const AppNamePlaceholder As String = "<!-- APP_NAME -->"
        Friend Const EmbeddedTdfClassPlaceholder As String = "<!-- EMBEDDED_TDF_CLASS -->"
        Friend Const TableDefinitionStringPlaceholder As String = "<!-- TABLE_DEFINITION_STRING -->"
        Friend Const TableDefNumLinesPlaceholder As String = "<!-- TABLEDEF_NUMLINES -->"
        Friend Const RecordSafeClassPlaceholder As String = "<!-- RECORD_SAFE_CLASS -->"
        Friend Const RecordGenClassPlaceholder As String = "<!-- RECORD_GEN_CLASS -->"
        Friend Const RecordBaseClassNamePlaceholder As String = "<!-- RECORD_BASE_CLASS_NAME -->"
        Friend Const TableAccessSafeClassPlaceholder As String = "<!-- TABLE_ACCESS_SAFE_CLASS -->"
        Friend Const TableAccessGenClassPlaceholder As String = "<!-- TABLE_ACCESS_GEN_CLASS -->"
        Friend Const SharedTableAccessHelperPlaceholder As String = "<!-- SHARED_TABLE_ACCESS_HELPER_METHODS -->"
        Friend Const TableAccessBaseClassNamePlaceholder As String = "<!-- TABLE_ACCESS_BASE_CLASS_NAME -->"
        Friend Const TableSqlGenClassPlaceholder As String = "<!-- TABLE_SQL_GEN_CLASS -->"
        Friend Const TableSqlSafeClassPlaceholder As String = "<!-- TABLE_SQL_SAFE_CLASS -->"
        Friend Const TableSqlCtorParamDeclarationsPlaceholder As String = "<!-- TABLE_SQL_CONSTRUCTOR_PARAMETER_DECLERATIONS -->"
        Friend Const TableSqlCtorParamsPlaceholder As String = "<!-- TABLE_SQL_CONSTRUCTOR_PARAMETERS -->"
        Friend Const TableSqlApplicationNamePlaceholder As String = "<!-- TABLE_SQL_APPLICATION_NAME -->"
        Friend Const ApplicationIdPlaceholder As String = "<!-- APPLICATION_ID -->"
        Friend Const TableVbNamePlaceholder As String = "<!-- TABLE_VBNAME -->"
        Friend Const TableNamePlaceholder As String = "<!-- TABLE_NAME -->"
        Friend Const TableDefinitionStrPlaceholder As String = "<!-- TABLE_DEFINITION_STR -->"
        Friend Const SolutionDirPlaceholder As String = "<!-- SOLUTION_DIR -->"
        Friend Const FieldAccessMethodsPlaceholder As String = "<!-- FIELD_ACCESS_METHODS -->"
        Friend Const FieldNameAccessMethodsPlaceholder As String = "<!-- FIELD_NAME_ACCESS_METHODS -->"
        Friend Const CreateRecordParamsPlaceholder As String = "<!-- CREATE_RECORD_PARAMS -->"
        Friend Const CreateRecordColumnValuesPlaceholder As String = "<!-- CREATE_RECORD_COLUMN_VALUES -->"
        Friend Const ImplementsStatementPlaceholder As String = "${IMPLEMENTS_STATEMENT}"
        Friend Const IUserMembersPlaceholder As String = "${IUSER_MEMBERS}"
        Friend Const IUserIdentityMembersPlaceholder As String = "${IUSERIDENTITY_MEMBERS}"
        Friend Const IUserRoleMembersPlaceholder As String = "${IUSERROLE_MEMBERS}"

        ''' <summary>
        ''' These four kind strings are the only values the constructor assigns to TableKind, and
        ''' GetTableTypeConstant accepts only them.
        ''' </summary>
        Friend Const VirtualKind As String = "Virtual"
        Friend Const VirtualKeylessKind As String = "VirtualKeyless"

        Friend Const PhysicalKind As String = "Physical"
        Friend Const PhysicalKeylessKind As String = "PhysicalKeyless"

        Friend Const VirtualFromClauseTablePlaceholder As String = "<!-- VIRTUAL_FROM_CLAUSE_TABLE -->"
        Friend Const VirtualFromClauseTableAliasPlaceholder As String = "<!-- VIRTUAL_FROM_CLAUSE_TABLE_ALIAS -->"

        Friend Const DefaultFilterInitializationPlaceholder As String = "<!-- DEFAULT_FILTER_INITIALIZATION -->"
        Friend Const VirtualTableTypeCode As Short = 5

        ''' <summary>
        ''' The constructor sets these fields once. Name comes from the cached context, while
        ''' TableName is the name passed in and is what the builder and the progress messages use.
        ''' </summary>
        Friend Name As String
        Friend Table As BaseClasses.Data.TableDefinition
        Friend Config As Schema.TableDefinition2
        Friend TableKind As String
        Friend TableName As String
        Friend Options As TableDefinition2
        Friend Query As ComponentDefinitions.ComponentDefinitionTypes.QueryDefinition
        Friend OnMessage As SectionHandler
        Friend OnProgress As BuildProgressForm.IncrementHandler

        Friend Sub New(ByVal sourceTableName As String, ByVal messageDelegate As SectionHandler, _
            ByVal incrementDelegate As BuildProgressForm.IncrementHandler)
            Dim item As TableContext = DesignerCache.GetDataAccessBuilder(sourceTableName)

            Name = item.TableName
            Options = item.Options
            Me.OnMessage = messageDelegate
            Me.OnProgress = incrementDelegate
            Query = item.Query
            Table = item.Table

            ' Four-way classification: a QUERY table becomes Virtual or VirtualKeyless, and any
            ' other table becomes Physical or PhysicalKeyless, depending on whether it has a
            ' primary key. Example: a query without a primary key gives "VirtualKeyless".
            If Table.TableType = BaseClasses.Data.TableDefinition.TableTypes.QUERY Then
                If Not Table.IsHasPrimaryKey Then
                    TableKind = VirtualKeylessKind
                Else
                    TableKind = VirtualKind
                End If
            Else
                If Not Table.IsHasPrimaryKey Then
                    TableKind = PhysicalKeylessKind
                Else
                    TableKind = PhysicalKind
                End If
            End If
            Config = item.Config
            TableName = sourceTableName
        End Sub

        ''' <summary>
        ''' The first step creates the shared Builder, and every later step reuses it.
        ''' SearchAndReplace_QueryRecordTemplate and SearchAndReplace_RecordTemplate each return
        ''' early for the kind the other handles, so record classes are written once per table. The
        ''' two empty steps write nothing.
        ''' </summary>
        Friend Sub GenerateFiles()
            SearchAndReplace_TableDefTemplate()
            SearchAndReplace_TableAccessTemplate()
            SearchAndReplace_QueryRecordTemplate()
            SearchAndReplace_TableSqlFiles()
            SearchAndReplace_RecordCollectionTemplate()
            SearchAndReplace_SharedHelperMethods()

            ' strongly typed record template changes
            SearchAndReplace_RecordTemplate()
        End Sub

        ''' <summary>
        ''' Returns one string-literal line for a leaf element. For an element with child elements,
        ''' it returns an opening line, the lines for each child indented two more spaces, and a
        ''' closing line. Example for &lt;a x="1"&gt;t&lt;/a&gt; at indent 2 in VB: the single line
        ''' is two spaces followed by "&lt;a x=""1""&gt;t&lt;/a&gt;". Text always goes on the
        ''' opening line, even text that comes after a child element. Node types other than text and
        ''' element, such as comments, are skipped.
        ''' </summary>
        Private Shared Function ConstructLines(ByVal element As XmlElement, ByVal indent As Integer, ByVal language As CodeLanguage) As ArrayList
            Dim attr As XmlAttribute
            Dim attrs As XmlAttributeCollection
            Dim iter As IEnumerator
            Dim nodes As XmlNodeList

            Dim lines As New ArrayList()

            Dim beginString As New StringBuilder(100)
            Dim endString As New StringBuilder(100)

            Dim middleLines As New ArrayList()

            ' indent is a count of leading spaces, and each nesting level adds 2.
            beginString.Append(" "c, indent)

            Select Case language
                Case CodeLanguage.CSharp
                    ' C# gets a verbatim @"..." literal, where "" stands for one quote just as it
                    ' does in VB. Other languages get no prefix.
                    beginString.Append("@")
            End Select

            beginString.Append("""<")

            beginString.Append(element.Name)

            Dim escapeQuotes As Boolean = False
            ' Only the text of columnFKTable elements gets the extra single-quote encoding; its
            ' attributes do not.
            If element.Name.Equals("columnFKTable") Then
                escapeQuotes = True
            End If

            attrs = element.Attributes
            For Each attr In attrs
                ' Attribute values are HTML-encoded and wrapped in doubled quotes. Example:
                ' name="a&b" becomes name=""a&amp;b"" inside the literal.
                beginString.Append(" " & attr.Name & "=""""" & HttpUtility.HtmlEncode(attr.Value) & """""")
            Next

            beginString.Append(">")
            ' get all the children
            nodes = element.ChildNodes
            iter = nodes.GetEnumerator()

            Dim hasNestedElements As Boolean = False

            While iter.MoveNext()
                Dim node As XmlNode = CType(iter.Current, XmlNode)
                If TypeOf node Is XmlText Then
                    Dim textNode As XmlText = CType(node, XmlText)

                    If Not escapeQuotes Then
                        beginString.Append(HttpUtility.HtmlEncode(textNode.Value))
                    Else
                        beginString.Append(EncodeForBreakingSingleQuotes(HttpUtility.HtmlEncode(textNode.Value)))
                    End If
                ElseIf TypeOf node Is XmlElement Then
                    hasNestedElements = True
                    Dim nodeElement As XmlElement = CType(node, XmlElement)
                    Dim childElements As ArrayList = ConstructLines(nodeElement, indent + 2, language)

                    Dim childIter As IEnumerator = childElements.GetEnumerator()
                    While childIter.MoveNext()
                        middleLines.Add(childIter.Current)
                    End While
                End If
            End While

            ' With child elements, the opening literal is closed after the start tag and its text,
            ' and the closing tag goes on its own line at the same indent.
            If hasNestedElements Then
                beginString.Append(""""c)
                endString.Append(" "c, indent)
                endString.Append("""</" & element.Name & ">""")
            Else
                ' A leaf element gets its closing tag joined onto the opening line. Setting
                ' endString to Nothing stops a separate closing line from being added below.
                endString.Append("</" & element.Name & ">""")
                beginString.Append(endString.ToString())
                endString = Nothing
            End If

            lines.Add(beginString.ToString())

            Dim middleIter As IEnumerator = middleLines.GetEnumerator()
            While middleIter.MoveNext()
                lines.Add(middleIter.Current)
            End While

            If Not IsNothing(endString) Then
                lines.Add(endString.ToString())
            End If

            Return lines
        End Function

        Private Shared Function EncodeForBreakingSingleQuotes(ByVal strValue As String) As String
            Return NameFormatter.EncodeForBreakingSingleQuotes(strValue)
        End Function

        Private Function GetTableTypeConstant(ByVal tableType As String) As String
            Select Case tableType
                ' Any of the four known kinds is returned unchanged; any other value gives an
                ' empty string.
                Case PhysicalKind, PhysicalKeylessKind, VirtualKind, VirtualKeylessKind
                    Return tableType

                Case Else
                    Return ""
            End Select
        End Function

        Private ReadOnly Property CurrentCodeLanguage() As CodeLanguage
            Get
                ' The language is read each time the property is used, not stored when the
                ' generator is created.
                Return DesignerContext.GetCodeLanguage()
            End Get
        End Property

        Private ReadOnly Property templatesProgrammingLanguage() As String
            Get
                Return NameFormatter.GetProgrammingLanguage()
            End Get
        End Property

        Private Sub DisplayProgress(ByVal key As String, ByVal messageLevel As MessageHub.MessageLevel, _
            ByVal priority As MessageHub.MessagePriority, Optional ByVal dontIncrement As Boolean = False)
            ' Each delegate may be Nothing and is then skipped. The message is raised with a
            ' Nothing sender.
            If OnMessage IsNot Nothing Then
                OnMessage.Invoke(Nothing, New StatusMessageEventArgs(key, messageLevel, priority))
            End If

            ' Unless dontIncrement is set, each message also advances the progress form by one
            ' code-file step.
            If dontIncrement = False Then
                If OnProgress IsNot Nothing Then
                    OnProgress.Invoke(BuildProgressForm.Increment.CodeFile)
                End If
            End If
        End Sub

        ''' <summary>
        ''' What the generator reads for one table from its definition file: the definition (as
        ''' the schema and as the table settings) and the table as the data access classes see it.
        ''' </summary>
        Friend Shared Function CreateTableContext(ByVal tableName As String, ByVal definitionFilePath As String) As TableContext
            ' Reads the definition file once and parses the same text into both the schema type
            ' and the settings type. Table is loaded by name through TableDefinitionLoader, not
            ' from the file, and Query is left unset.
            Dim content As String = System.IO.File.ReadAllText(definitionFilePath)
            Dim context As New TableContext()
            context.TableName = tableName
            context.Config = New Schema.TableDefinition2(content)
            context.Options = New TableDefinition2(content)
            context.Table = New TableDefinitionLoader().GetTableDefinition(tableName)
            Return context
        End Function

        ''' <summary>The data access classes are written from the DataAccess templates (DataAccessBuilder).</summary>
        Private ReadOnly Property Builder() As DataAccessBuilder
            Get
                ' The builder is created on first use with the TableName and OnMessage current at
                ' that moment; later changes to either do not reach it.
                If _builder Is Nothing Then _builder = New DataAccessBuilder(TableName, OnMessage)
                Return _builder
            End Get
        End Property
        Private _builder As DataAccessBuilder

        Private ReadOnly Property IsVirtualKind() As Boolean
            Get
                ' Keyed and keyless queries both count as virtual.
                Return TableKind = VirtualKind OrElse TableKind = VirtualKeylessKind
            End Get
        End Property

        Private Sub SearchAndReplace_TableDefTemplate()
            Builder.GenerateEmbeddedDefinition()
            DisplayProgress("Generated the table definition class of " & TableName, MessageHub.MessageLevel.Information, MessageHub.MessagePriority.Low)
        End Sub

        Private Sub SearchAndReplace_TableAccessTemplate()
            Builder.createTableGen()
            Builder.createTableSafe()
            DisplayProgress("Generated the table access classes of " & TableName, MessageHub.MessageLevel.Information, MessageHub.MessagePriority.Low)
        End Sub

        ''' <summary>A query (virtual table) gets its record classes here; a physical table in SearchAndReplace_RecordTemplate.</summary>
        Private Sub SearchAndReplace_QueryRecordTemplate()
            ' Physical tables return here; their record classes are written by
            ' SearchAndReplace_RecordTemplate, which skips virtual tables in the same way.
            If Not IsVirtualKind Then Return
            Builder.createRecordGen()
            Builder.createRecordSafe()
            DisplayProgress("Generated the query record classes of " & TableName, MessageHub.MessageLevel.Information, MessageHub.MessagePriority.Low)
        End Sub

        Private Sub SearchAndReplace_TableSqlFiles()
            Builder.createSqlAccessGen()
            Builder.createSqlAccessSafe()
            DisplayProgress("Generated the SQL access classes of " & TableName, MessageHub.MessageLevel.Information, MessageHub.MessagePriority.Low)
        End Sub

        ''' <summary>
        ''' The DataAccess templates keep the record collection in the table access class, which
        ''' SearchAndReplace_TableAccessTemplate writes; there is no file of its own to write.
        ''' </summary>
        Private Sub SearchAndReplace_RecordCollectionTemplate()
        End Sub

        ''' <summary>
        ''' The DataAccess templates keep the shared helper methods in the table access base class,
        ''' which SearchAndReplace_TableAccessTemplate writes; there is no file of its own to write.
        ''' </summary>
        Private Sub SearchAndReplace_SharedHelperMethods()
        End Sub

        Private Sub SearchAndReplace_RecordTemplate()
            ' Virtual tables already got their record classes in
            ' SearchAndReplace_QueryRecordTemplate, so they return here to avoid writing them
            ' twice.
            If IsVirtualKind Then Return
            Builder.createRecordGen()
            Builder.createRecordSafe()
            DisplayProgress("Generated the record classes of " & TableName, MessageHub.MessageLevel.Information, MessageHub.MessagePriority.Low)
        End Sub

        ''' <summary>
        ''' Plain holder of one table's inputs. The constructor copies Table, Config, Options and
        ''' Query into the generator's fields of the same names, and TableName into Name.
        ''' </summary>
        Friend Class TableContext
            Friend TableName As String
            Friend Table As BaseClasses.Data.TableDefinition
            Friend Config As Schema.TableDefinition2
            Friend Options As TableDefinition2
            Friend Query As ComponentDefinitions.ComponentDefinitionTypes.QueryDefinition
        End Class
    End Class
End Namespace
