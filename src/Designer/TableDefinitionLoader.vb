' Loads table definitions from XML definition files and caches them by table name, so repeated and
' foreign-key lookups share one instance. GetTableDefinition checks the cache first and otherwise
' loads from the project path. The load methods register each new, still empty definition before
' filling it. The nested XmlTableDefinitionLoader resolves foreign tables through the owning
' loader's GetTableDefinition, and for virtual tables it also works out which aliased table the
' query's FROM clause is based on.
Imports System.Collections
Imports System.Xml
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Utils
Imports GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes
Imports GalvaVik.Designer.V

Namespace Designer

  Public Class TableDefinitionLoader

    Friend Sub New()
    End Sub

#Region " TableDefinitions "

    ' a hash table to cache the loaded XML table definitions
    Friend Cache As New Hashtable

    ''' <summary>
    ''' The key is "TableDefinition:" followed by the upper-cased data-access path of the table's
    ''' definition file, so table names that differ only in case share an entry.
    ''' </summary>
    Private Function calculateTableDefinitionHashKey(ByVal tableName As String) As String
      Dim result As String = DesignerUtilities.GetDataAccessPath("", NameFormatter.GetCDFLocation(tableName))
      result = "TableDefinition:" + BaseClasses.Utils.StringUtils.InvariantUCase(result)
      Return result
    End Function

    Private Sub AddLoadedTableDefinition(ByVal tableName As String, ByVal tableDef As BaseClasses.Data.TableDefinition)
      Dim key As String = Me.calculateTableDefinitionHashKey(tableName)
      ' Hashtable.Add throws if the key already exists, so a table can be registered only once per
      ' loader.
      Me.Cache.Add(key, tableDef)
    End Sub

    Private Function GetLoadedTableDefinition(ByVal tableName As String) As BaseClasses.Data.TableDefinition
      Dim key As String = Me.calculateTableDefinitionHashKey(tableName)
      ' The Hashtable indexer gives Nothing for an absent key, which GetTableDefinition treats as
      ' a cache miss.
      Return CType(Me.Cache.Item(key), TableDefinition)
    End Function

    Friend Function GetTableDefinition(ByVal tableName As String) As BaseClasses.Data.TableDefinition
      Dim result As BaseClasses.Data.TableDefinition = Me.GetLoadedTableDefinition(tableName)
      If IsNothing(result) Then
        Dim templatePath As String = DesignerUtilities.GetProjectSubPath(tableName)
        ' Loading with isLoading True stores the definition in the cache before returning it.
        result = Me.LoadTableDefinition(templatePath, True)
      End If
      Return result
    End Function

    Friend Function LoadTableDefinition(ByVal cdfPathRelative As String, ByVal isLoading As Boolean) As BaseClasses.Data.TableDefinition
      Dim tName As String
      Dim result As BaseClasses.Data.TableDefinition
      Dim x As XmlTableDefinitionLoader = New XmlTableDefinitionLoader(cdfPathRelative, Me)
      tName = x.GetTableName
      result = New TableDefinition()
      If (isLoading) Then
        ' The empty definition is cached under the table name read from the XML before it is
        ' initialized. A foreign key that leads back to this table during initialization then gets
        ' this same instance instead of starting another load. With isLoading False the result is
        ' not cached.
        Me.AddLoadedTableDefinition(tName, result)
      End If
      x.InitializeTableDefinition(result)
      Return result
    End Function

    Friend Function LoadTableDefinitionWithForeignKeys(ByVal cdfPathRelative As String, ByVal isLoading As Boolean, Optional ByVal initializeForeignKeys As Boolean = False) As BaseClasses.Data.TableDefinition
      Dim tName As String
      Dim result As BaseClasses.Data.TableDefinition
      Dim x As XmlTableDefinitionLoader = New XmlTableDefinitionLoader(cdfPathRelative, Me)
      tName = x.GetTableName
      result = New TableDefinition()
      If (isLoading) Then
        ' Same ordering as LoadTableDefinition; initializeForeignKeys is passed on to the base
        ' initialization.
        Me.AddLoadedTableDefinition(tName, result)
      End If
      x.InitializeTableDefinition(result, initializeForeignKeys)
      Return result
    End Function

#End Region

    Private Class XmlTableDefinitionLoader
      Inherits BaseClasses.Data.XmlTableDefinition

      ''' <summary>
      ''' The owning loader, used by GetForeignTableDefinition so that every foreign table goes
      ''' through the same cache.
      ''' </summary>
      Friend Loader As TableDefinitionLoader

      Friend Sub New(ByVal tableDefinitionString As String, ByVal ownerLoader As TableDefinitionLoader)
        MyBase.New(tableDefinitionString)
        Me.Loader = ownerLoader
      End Sub

      Public Overrides Sub InitializeTableDefinition(ByVal tableDef As BaseClasses.Data.TableDefinition, ByVal initializeForeignKeys As Boolean)
        ' The base class fills the definition first; the steps below adjust what it produced.
        MyBase.InitializeTableDefinition(tableDef, initializeForeignKeys)
        Dim column As BaseClasses.Data.BaseColumn
        Dim queryElement As XmlElement
        Dim query As QueryDefinition
        Dim queryXml As String
        Dim aliases As SortedList
        Dim fieldName, tableAlias As String
        Dim whereClause As IDictionary
        Dim aliasedTableName As String
        Dim columnAliases As SortedList
        Dim columnTableAlias, columnTableName As String
        For Each column In tableDef.Columns
          ' Each column name is replaced by DesignerUtilities.ResolveDefaultValue, given the
          ' column's internal name, current name, physical table alias and the table type.
          column.Name = DesignerUtilities.ResolveDefaultValue(column.InternalName, column.Name, column.PhysicalTableAlias, CStr(tableDef.TableType))
        Next
        If tableDef.TableType = BaseClasses.Data.TableDefinition.TableTypes.Virtual Then
          queryElement = GetXMLQueryDefinition()
          If queryElement IsNot Nothing Then
            queryXml = queryElement.OuterXml
            query = QueryDefinitionParser.Parse(queryXml)
            If query IsNot Nothing AndAlso query.whereClauses.Count > 0 Then
              ' The first where clause's Field is expected to look like "[Alias].[Column]"; the
              ' alias is the text between the opening bracket and "].[", so "[O].[OrderID]" gives
              ' "O".
              whereClause = query.GetWhereClause(1)
              fieldName = CStr(whereClause("Field"))
              tableAlias = fieldName.Substring(1, fieldName.IndexOf("].[") - 1)
              aliases = CType(query.GetAllTableAliases(), SortedList)
              If aliases IsNot Nothing Then
                ' The alias is looked up in the query's alias list to get the real table name, and
                ' that table is loaded through the shared loader.
                aliasedTableName = CStr(aliases(tableAlias))
                tableDef.VirtualFromClauseTable = GetForeignTableDefinition(tableDef, aliasedTableName)
                tableDef.VirtualFromClauseTableAlias = tableAlias
              End If
            ElseIf query IsNot Nothing AndAlso query.whereClauses.Count = 0 Then
              ' Without where clauses, the physical table alias of the first column decides the
              ' FROM table instead.
              column = tableDef.Columns(0)
              columnTableAlias = column.PhysicalTableAlias
              columnAliases = CType(query.GetAllTableAliases(), SortedList)
              If columnAliases IsNot Nothing Then
                columnTableName = CStr(columnAliases(columnTableAlias))
                tableDef.VirtualFromClauseTable = GetForeignTableDefinition(tableDef, columnTableName)
                tableDef.VirtualFromClauseTableAlias = columnTableAlias
              End If
            End If
          End If
        End If
      End Sub

      Protected Overrides Function GetForeignTableDefinition(ByVal tableDef As BaseClasses.Data.TableDefinition, ByVal foreignTableName As String) As BaseClasses.Data.TableDefinition
        ' Routes every foreign-table request to the owning loader, so foreign tables are cached
        ' and shared with ordinary lookups.
        Return Me.Loader.GetTableDefinition(foreignTableName)
      End Function

    End Class

  End Class
End Namespace
