Imports System.Xml

Namespace Designer.Schema

    ''' <summary>
    ''' One column of a table definition: a view on its Column element in the definition's XML.
    ''' </summary>
    Public Class ColumnDefinition

        Private ReadOnly _element As XmlElement
        Private ReadOnly _table As SchemaManagement.XmlTableDefinition

        Friend Sub New(ByVal element As XmlElement, ByVal table As SchemaManagement.XmlTableDefinition)
            _element = element
            _table = table
        End Sub

        ''' <summary>The column of the table definition with that internal name (no element when none has it).</summary>
        Friend Sub New(ByVal internalName As String, ByVal table As TableDefinition2)
            For Each column As ColumnDefinition In table.ColumnDefinitions
                If column.InternalName = internalName Then
                    _element = column.Element
                    _table = column.TableDef
                    Return
                End If
            Next
        End Sub

        Friend ReadOnly Property Element() As XmlElement
            Get
                Return _element
            End Get
        End Property

        Friend ReadOnly Property TableDef() As SchemaManagement.XmlTableDefinition
            Get
                Return _table
            End Get
        End Property

        Private Function GetTag(ByVal tag As Definition.columnTags) As String
            Return Definition.ReadColumnTag(_element, tag)
        End Function

        Friend ReadOnly Property InternalName() As String
            Get
                Return GetTag(Definition.columnTags.INTERNAL_NAME)
            End Get
        End Property

        Friend ReadOnly Property DisplayName() As String
            Get
                Return GetTag(Definition.columnTags.DISPLAY_NAME)
            End Get
        End Property

        Friend ReadOnly Property FieldName() As String
            Get
                Return GetTag(Definition.columnTags.DISPLAY_NAME)
            End Get
        End Property

        ''' <summary>The code name when one is set, else the column name.</summary>
        Friend ReadOnly Property UniqueName() As String
            Get
                Dim codeName As String = GetTag(Definition.columnTags.CODE_NAME)
                If codeName <> "" Then Return codeName
                Return DisplayName
            End Get
        End Property

        Friend ReadOnly Property Type() As String
            Get
                Return GetTag(Definition.columnTags.TYPE)
            End Get
        End Property

        ''' <summary>
        ''' The alias of the table the column comes from (set on a query's columns), else the
        ''' owning table's alias.
        ''' </summary>
        Friend ReadOnly Property TableAliasName() As String
            Get
                Dim aliasName As String = GetTag(Definition.columnTags.TABLE_ALIAS_NAME)
                If aliasName <> "" OrElse _table Is Nothing Then Return aliasName
                Return _table.TableAliasName
            End Get
        End Property

        Friend Property PrimaryKey() As Boolean
            Get
                Return GetTag(Definition.columnTags.PK).ToUpperInvariant() = "Y"
            End Get
            Set(ByVal value As Boolean)
                Definition.WriteColumnTag(_element, Definition.columnTags.PK, If(value, "Y", "N"))
            End Set
        End Property

        ''' <summary>
        ''' Whether the column's primary key setting comes from that source (the database, or
        ''' the user who set a key in the designer).
        ''' </summary>
        Default Friend Property Item(ByVal source As DefinitionDocument.DataSources) As Boolean
            Get
                Return _table.Definition.GetDataSource(Definition.columnTags.PK, InternalName) = source
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    If _element.Item(Definition.GetColumnTagName(Definition.columnTags.PK)) Is Nothing Then PrimaryKey = False
                    _table.Definition.SetDataSource(Definition.columnTags.PK, InternalName, source)
                ElseIf Item(source) Then
                    _element.Item(Definition.GetColumnTagName(Definition.columnTags.PK)).RemoveAttribute(DefinitionDocument.SourceAttribute)
                End If
            End Set
        End Property

        ''' <summary>The name of the column's first foreign key, "" when it has none.</summary>
        Friend ReadOnly Property ForeignKeyName() As String
            Get
                Dim fk As XmlElement = _element.Item(Definition.GetColumnTagName(Definition.columnTags.FK))
                If fk Is Nothing Then Return ""
                Return Definition.ReadColumnTag(fk, Definition.columnTags.FKNAME)
            End Get
        End Property

        ''' <summary>
        ''' The column's foreign keys of one kind. Virtual keys (named FKVIRTUAL_…, made for
        ''' queries) are left out unless includeVirtual is True.
        ''' </summary>
        Friend Function GetForeignKeys(ByVal includeVirtual As Boolean, ByVal keyType As SchemaManagement.ForeignKey.ForeignKeyType) As ArrayList
            Dim result As New ArrayList()
            For Each fk As XmlElement In _element.SelectNodes(Definition.GetColumnTagName(Definition.columnTags.FK))
                Dim key As SchemaManagement.ForeignKey = SchemaManagement.ForeignKey.FromElement(fk, Me)
                If key.KeyType = keyType AndAlso (includeVirtual OrElse Not key.IsVirtual) Then
                    result.Add(key)
                End If
            Next
            Return result
        End Function

        Friend Function GetForeignKeys(ByVal includeVirtual As Boolean, ByVal keyType As ColumnInfo.ForeignKeyType) As ArrayList
            Return GetForeignKeys(includeVirtual, CType(CInt(keyType), SchemaManagement.ForeignKey.ForeignKeyType))
        End Function

        ''' <summary>
        ''' Adds (or, for the same name, replaces) a foreign key from this column to
        ''' parentTable.parentColumn.
        ''' </summary>
        Friend Sub SetForeignKey(ByVal name As String, ByVal parentTable As String, ByVal parentOwner As String, _
                                 ByVal keyType As SchemaManagement.ForeignKey.ForeignKeyType, _
                                 ByVal parentColumn As String, ByVal parentDisplayColumn As String)
            Dim fkTag As String = Definition.GetColumnTagName(Definition.columnTags.FK)
            For Each existing As XmlElement In _element.SelectNodes(fkTag)
                If Definition.ReadColumnTag(existing, Definition.columnTags.FKNAME) = name Then
                    _element.RemoveChild(existing)
                End If
            Next
            Dim fk As XmlElement = _element.OwnerDocument.CreateElement(fkTag)
            _element.AppendChild(fk)
            Definition.WriteColumnTag(fk, Definition.columnTags.FKNAME, name)
            Definition.WriteColumnTag(fk, Definition.columnTags.FKTABLE, parentTable)
            Definition.WriteColumnTag(fk, Definition.columnTags.FKOWNER, parentOwner)
            Definition.WriteColumnTag(fk, Definition.columnTags.FKCOLUMN, parentColumn)
            Definition.WriteColumnTag(fk, Definition.columnTags.FKCOLUMN_DISPLAY, parentDisplayColumn)
            Definition.WriteColumnTag(fk, Definition.columnTags.FK_TYPE, keyType.ToString())
        End Sub

    End Class

    ''' <summary>A column of a table as the database reports it.</summary>
    Public Class ColumnInfo

        Public Enum ForeignKeyType
            Explicit
            Implicit
        End Enum

        Private ReadOnly _name As String

        Friend Sub New(ByVal name As String)
            _name = name
        End Sub

        Friend ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property

    End Class

End Namespace

Namespace Designer.SchemaManagement

    ''' <summary>A column of an XmlTableDefinition.</summary>
    Public Class ColumnDefinition
        Inherits Schema.ColumnDefinition

        Friend Sub New(ByVal element As XmlElement, ByVal table As XmlTableDefinition)
            MyBase.New(element, table)
        End Sub

    End Class

    ''' <summary>
    ''' A foreign key of a table definition: the child table's columns that point at the parent
    ''' table. Explicit keys come from the database; implicit ones are made in the designer.
    ''' </summary>
    Public Class ForeignKey

        Public Enum ForeignKeyType
            Explicit
            Implicit
        End Enum

        Private _name As String
        Private _keyType As ForeignKeyType
        Private _parentTable As String
        Private _parentOwner As String
        Private _childTable As XmlTableDefinition
        Private _columns As New ArrayList()

        Friend ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property

        Friend ReadOnly Property KeyType() As ForeignKeyType
            Get
                Return _keyType
            End Get
        End Property

        Friend ReadOnly Property IsVirtual() As Boolean
            Get
                Return _name IsNot Nothing AndAlso _name.ToUpperInvariant().StartsWith("FKVIRTUAL_")
            End Get
        End Property

        Friend ReadOnly Property ParentTable() As String
            Get
                Return _parentTable
            End Get
        End Property

        Friend ReadOnly Property ParentOwner() As String
            Get
                Return _parentOwner
            End Get
        End Property

        Friend ReadOnly Property ChildTable() As XmlTableDefinition
            Get
                Return _childTable
            End Get
        End Property

        Friend ReadOnly Property ChildTableName() As String
            Get
                If _childTable Is Nothing Then Return ""
                Return _childTable.TableName
            End Get
        End Property

        ''' <summary>The key's columns (ForeignKeyColumn), in the child table.</summary>
        Friend Property Columns() As ArrayList
            Get
                Return _columns
            End Get
            Set(ByVal value As ArrayList)
                _columns = value
            End Set
        End Property

        ''' <summary>Reads one foreignKey element of a column.</summary>
        Friend Shared Function FromElement(ByVal fk As XmlElement, ByVal column As Schema.ColumnDefinition) As ForeignKey
            Dim key As New ForeignKey()
            key._name = Definition.ReadColumnTag(fk, Definition.columnTags.FKNAME)
            key._parentTable = Definition.ReadColumnTag(fk, Definition.columnTags.FKTABLE)
            key._parentOwner = Definition.ReadColumnTag(fk, Definition.columnTags.FKOWNER)
            key._keyType = If(Definition.ReadColumnTag(fk, Definition.columnTags.FK_TYPE).ToUpperInvariant() = "IMPLICIT", _
                              ForeignKeyType.Implicit, ForeignKeyType.Explicit)
            key._childTable = column.TableDef
            key._columns.Add(New ForeignKeyColumn(column.DisplayName, Definition.ReadColumnTag(fk, Definition.columnTags.FKCOLUMN)))
            Return key
        End Function

    End Class

    ''' <summary>One column of a foreign key and the parent column it points at.</summary>
    Public Class ForeignKeyColumn

        Private ReadOnly _name As String
        Private ReadOnly _parentColumn As String

        Friend Sub New(ByVal name As String, ByVal parentColumn As String)
            _name = name
            _parentColumn = parentColumn
        End Sub

        Friend ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property

        Friend ReadOnly Property ParentColumn() As String
            Get
                Return _parentColumn
            End Get
        End Property

    End Class

End Namespace
