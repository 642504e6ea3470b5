Imports System.IO
Imports System.Xml

Namespace Designer.SchemaManagement

    ''' <summary>
    ''' A table definition as the application keeps it: its XML (see Designer.Definition), read
    ''' from an XML string or a file, with the columns, keys and settings the wizards use.
    ''' </summary>
    Partial Public Class XmlTableDefinition

        Private Const EmptyDefinition As String = "<XMLDefinition Generator=""GalvaVik Designer"" Version=""1.3.9"" DocType=""TABLE"" Type=""GENERIC""><ColumnDefinition /></XMLDefinition>"
        Private Const QueryDefinitionTag As String = "QueryDefinition"

        Private _definition As Designer.Definition
        Private _filePath As String

        ''' <summary>An empty table definition (no columns, type GENERIC).</summary>
        Friend Sub New()
            _definition = New Designer.Definition(EmptyDefinition)
        End Sub

        ''' <summary>The definition's XML text, or the path of a file holding it.</summary>
        Friend Sub New(ByVal xmlOrPath As String)
            If xmlOrPath.TrimStart().StartsWith("<") Then
                _definition = New Designer.Definition(xmlOrPath)
            Else
                _filePath = xmlOrPath
                _definition = New Designer.Definition(File.ReadAllText(xmlOrPath))
            End If
        End Sub

        Friend ReadOnly Property Definition() As Designer.Definition
            Get
                Return _definition
            End Get
        End Property

        ''' <summary>The file the definition was read from; Nothing for one read from a string.</summary>
        Friend ReadOnly Property FilePath() As String
            Get
                Return _filePath
            End Get
        End Property

#Region "Table settings"

        Friend ReadOnly Property TableName() As String
            Get
                Return _definition.GetMiscValue("TableName")
            End Get
        End Property

        Friend ReadOnly Property Owner() As String
            Get
                Return _definition.GetMiscValue("Owner")
            End Get
        End Property

        ''' <summary>The alias the table goes by in queries; its name when none is set.</summary>
        Friend Property TableAliasName() As String
            Get
                Dim aliasName As String = _definition.GetMiscValue("TableAliasName")
                If aliasName = "" Then Return TableName
                Return aliasName
            End Get
            Set(ByVal value As String)
                _definition.SetMiscValue("TableAliasName", value)
            End Set
        End Property

        Friend ReadOnly Property Type() As Designer.Definition.TABLETYPES
            Get
                Return _definition.GetTableType()
            End Get
        End Property

        Friend Function GetTableType() As Designer.Definition.TABLETYPES
            Return _definition.GetTableType()
        End Function

        Friend ReadOnly Property Status() As String
            Get
                Return _definition.GetMiscValue("TableStatus")
            End Get
        End Property

        Friend Property ConnectionName() As String
            Get
                Return _definition.GetMiscValue("ConnectionName")
            End Get
            Set(ByVal value As String)
                _definition.SetMiscValue("ConnectionName", value)
            End Set
        End Property

        Friend Function GetConnectionName() As String
            Return ConnectionName
        End Function

        Friend Shared Function IsUserType(ByVal typeName As String) As Boolean
            Return Designer.Definition.isUserType(typeName)
        End Function

        Friend Function GetIsUserTable() As Boolean
            Return _definition.GetIsUserTable
        End Function

        Friend Function GetIsRoleTable() As Boolean
            Return _definition.GetIsRoleTable
        End Function

        Friend Property IsRoleTable() As Boolean
            Get
                Return _definition.GetIsRoleTable
            End Get
            Set(ByVal value As Boolean)
                _definition.SetIsRoleTable(value)
            End Set
        End Property

        Friend Property RoleRoleId() As String
            Get
                Return _definition.GetRoleRoleIDField
            End Get
            Set(ByVal value As String)
                _definition.SetRoleRoleIDField(value)
            End Set
        End Property

        ''' <summary>
        ''' Marks the table read-only (no creating, editing or deleting of records) or writable.
        ''' </summary>
        Friend Sub SetReadOnlyInformation(ByVal isReadOnly As Boolean)
            Dim flag As String = If(isReadOnly, "N", "Y")
            _definition.SetMiscValue("canCreateRecords", flag)
            _definition.SetMiscValue("canEditRecords", flag)
            _definition.SetMiscValue("canDeleteRecords", flag)
            _definition.SetMiscValue("canViewRecords", "Y")
        End Sub

        ''' <summary>The saved query of a virtual table (its XML), "" when there is none.</summary>
        Friend ReadOnly Property GetQueryDefinition() As String
            Get
                Dim query As XmlElement = _definition.XmlDocument.DocumentElement.Item(QueryDefinitionTag)
                If query Is Nothing Then Return ""
                Return query.OuterXml
            End Get
        End Property

        Friend Sub SetQueryDefinition(ByVal queryXml As String)
            Dim root As XmlElement = _definition.XmlDocument.DocumentElement
            Dim old As XmlElement = root.Item(QueryDefinitionTag)
            If old IsNot Nothing Then root.RemoveChild(old)
            If queryXml Is Nothing OrElse queryXml.Trim() = "" Then Return
            Dim fragment As New XmlDocument()
            fragment.LoadXml(queryXml)
            root.AppendChild(_definition.XmlDocument.ImportNode(fragment.DocumentElement, True))
        End Sub

        ''' <summary>Turns this definition into a new, empty virtual table (a saved query).</summary>
        Friend Sub CreateVirtualTable(ByVal tableName As String, ByVal version As String, ByVal connectionName As String, ByVal applicationName As String)
            _definition = New Designer.Definition(EmptyDefinition)
            _definition.SetTableType(Designer.Definition.TABLETYPES.VIRTUAL)
            _definition.SetMiscValue("AppShortName", applicationName)
            _definition.SetMiscValue("TableName", tableName)
            _definition.SetMiscValue("ConnectionName", connectionName)
            _definition.SetMiscValue("Version", version)
        End Sub

#End Region

#Region "Columns"

        Friend Function GetColumns() As ColumnDefinition()
            Dim result As New ArrayList()
            For Each node As XmlNode In _definition.ColumnDefinition.ChildNodes
                If TypeOf node Is XmlElement AndAlso node.Name = Designer.Definition.ColumnTag Then
                    result.Add(New ColumnDefinition(CType(node, XmlElement), Me))
                End If
            Next
            Return CType(result.ToArray(GetType(ColumnDefinition)), ColumnDefinition())
        End Function

        ''' <summary>
        ''' The column whose name, code name, name after its table's alias ("Orders.CustomerID", as
        ''' a query's fields go) or internal name is the given one (case ignored), or Nothing.
        ''' </summary>
        Friend Function GetColumnByAnyName(ByVal name As String) As ColumnDefinition
            If name Is Nothing Then Return Nothing
            For Each column As ColumnDefinition In GetColumns()
                If String.Equals(column.DisplayName, name, StringComparison.OrdinalIgnoreCase) OrElse _
                   String.Equals(column.UniqueName, name, StringComparison.OrdinalIgnoreCase) OrElse _
                   String.Equals(column.TableAliasName & "." & column.DisplayName, name, StringComparison.OrdinalIgnoreCase) OrElse _
                   String.Equals(column.InternalName, name, StringComparison.OrdinalIgnoreCase) Then
                    Return column
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>The column of that name coming from the table of that alias, or Nothing.</summary>
        Friend Function GetColumn(ByVal displayName As String, ByVal tableAlias As String) As ColumnDefinition
            For Each column As ColumnDefinition In GetColumns()
                If String.Equals(column.DisplayName, displayName, StringComparison.OrdinalIgnoreCase) AndAlso _
                   String.Equals(column.TableAliasName, tableAlias, StringComparison.OrdinalIgnoreCase) Then
                    Return column
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>The names of the primary key columns.</summary>
        Friend Function GetPrimaryColumns() As ArrayList
            Dim result As New ArrayList()
            For Each column As ColumnDefinition In GetColumns()
                If column.PrimaryKey Then result.Add(column.DisplayName)
            Next
            Return result
        End Function

        Friend Function HasPrimayKey() As Boolean
            Return GetPrimaryColumns().Count > 0
        End Function

        ''' <summary>
        ''' The table's foreign keys of one kind; the columns of a key that spans several columns
        ''' come together under its name.
        ''' </summary>
        Friend Function GetForeignKeys(ByVal includeVirtual As Boolean, ByVal keyType As ForeignKey.ForeignKeyType) As ArrayList
            Dim result As New ArrayList()
            Dim byName As New Hashtable(StringComparer.OrdinalIgnoreCase)
            For Each column As ColumnDefinition In GetColumns()
                For Each key As ForeignKey In column.GetForeignKeys(includeVirtual, keyType)
                    If byName.Contains(key.Name) Then
                        CType(byName(key.Name), ForeignKey).Columns.AddRange(key.Columns)
                    Else
                        byName.Add(key.Name, key)
                        result.Add(key)
                    End If
                Next
            Next
            Return result
        End Function

        Friend Sub DeleteColumn(ByVal column As ColumnDefinition)
            DeleteColumn(column.InternalName)
        End Sub

        Friend Sub DeleteColumn(ByVal internalName As String)
            For Each column As ColumnDefinition In GetColumns()
                If column.InternalName = internalName Then
                    column.Element.ParentNode.RemoveChild(column.Element)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Adds to this (virtual) table a copy of a column of another table, tagged with the
        ''' alias and the name of the table it comes from. A column whose name a column of this
        ''' table already goes by gets its table alias before it as code name (Orders_CustomerID).
        ''' </summary>
        Friend Function AddColumnAsVirtual(ByVal tableAlias As String, ByVal tableName As String, ByVal source As AliasColumnDefinition) As ColumnDefinition
            Dim nameTaken As Boolean = GetColumnByAnyName(source.UniqueName) IsNot Nothing
            Dim columns As XmlElement = _definition.ColumnDefinition
            Dim highest As Integer = -1
            For Each column As ColumnDefinition In GetColumns()
                Dim number As Integer
                If Integer.TryParse(column.Element.GetAttribute(Designer.Definition.ColumnNumAttributeName), number) AndAlso number > highest Then
                    highest = number
                End If
            Next
            Dim copy As XmlElement = CType(_definition.XmlDocument.ImportNode(source.Column.Element, True), XmlElement)
            For Each fk As XmlNode In copy.SelectNodes(Designer.Definition.GetColumnTagName(Designer.Definition.columnTags.FK))
                copy.RemoveChild(fk)
            Next
            copy.SetAttribute(Designer.Definition.GetColumnTagName(Designer.Definition.columnTags.INTERNAL_NAME), CStr(highest + 1))
            copy.SetAttribute(Designer.Definition.ColumnNumAttributeName, CStr(highest + 1))
            copy.SetAttribute("Priority", CStr(highest + 2))
            Designer.Definition.WriteColumnTag(copy, Designer.Definition.columnTags.PK, "N")
            Designer.Definition.WriteColumnTag(copy, Designer.Definition.columnTags.TABLE_ALIAS_NAME, tableAlias)
            Designer.Definition.WriteColumnTag(copy, Designer.Definition.columnTags.TABLE_CLASS_NAME, tableName)
            If nameTaken Then Designer.Definition.WriteColumnTag(copy, Designer.Definition.columnTags.CODE_NAME, tableAlias & "_" & source.UniqueName)
            columns.AppendChild(copy)
            Return New ColumnDefinition(copy, Me)
        End Function

#End Region

    End Class

End Namespace
