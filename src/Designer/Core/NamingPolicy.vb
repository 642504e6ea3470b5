Option Strict Off

Imports System.Management
Imports System.Text

Namespace Designer

    ''' <summary>
    ''' Names of the classes and files the designer generates for a table or a page.
    ''' For a table T (as an identifier, see NameFormatter.ToIdentifier): the record class is
    ''' TRecord, the table access class TTable, the SQL access class TSqlTable, the definition
    ''' class TDefinition; each generated base class carries the prefix "Base" (BaseTRecord, ...),
    ''' and the file of a class is the class name with the language's extension. For a page P the
    ''' code-behind class is P and its generated base class BaseP.
    ''' </summary>
    Friend NotInheritable Class NamingPolicy

        Private Sub New()
        End Sub

        Friend Const BasePrefix As String = "Base"

        Friend Shared Function GetClassName(ByVal name As String) As String
            Return NameFormatter.ToIdentifier(name)
        End Function

        Friend Shared Function GetRecordClassName(ByVal tableName As String) As String
            Return GetClassName(tableName) & "Record"
        End Function

        Friend Shared Function GetRecordBaseClassName(ByVal tableName As String) As String
            Return BasePrefix & GetRecordClassName(tableName)
        End Function

        Friend Shared Function GetTableAccessClassName(ByVal tableName As String) As String
            Return GetClassName(tableName) & "Table"
        End Function

        ''' <summary>The connection and the flag do not change the name.</summary>
        Friend Shared Function GetTableAccessClassName(ByVal tableName As String, ByVal connection As Object, ByVal qualified As Boolean) As String
            Return GetTableAccessClassName(tableName)
        End Function

        Friend Shared Function GetTableAccessBaseClassName(ByVal tableName As String) As String
            Return BasePrefix & GetTableAccessClassName(tableName)
        End Function

        ''' <summary>The connection and the flag do not change the name.</summary>
        Friend Shared Function GetTableSqlAccessClassName(ByVal tableName As String, Optional ByVal connection As Object = Nothing, Optional ByVal qualified As Boolean = False) As String
            Return GetClassName(tableName) & "SqlTable"
        End Function

        Friend Shared Function GetTableSqlAccessBaseClassName(ByVal tableName As String) As String
            Return BasePrefix & GetTableSqlAccessClassName(tableName)
        End Function

        Friend Shared Function GetTableAccessDefinitionClassName(ByVal tableName As String) As String
            Return GetClassName(tableName) & "Definition"
        End Function

        Friend Shared Function GetRecordClassFileName(ByVal tableName As String, ByVal language As CodeLanguage) As String
            Return NameFormatter.CodeFile(GetRecordClassName(tableName), language)
        End Function

        Friend Shared Function GetRecordBaseClassFileName(ByVal tableName As String, ByVal language As CodeLanguage) As String
            Return NameFormatter.CodeFile(GetRecordBaseClassName(tableName), language)
        End Function

        Friend Shared Function GetTableAccessClassFileName(ByVal tableName As String, ByVal language As CodeLanguage) As String
            Return NameFormatter.CodeFile(GetTableAccessClassName(tableName), language)
        End Function

        Friend Shared Function GetTableAccessBaseClassFileName(ByVal tableName As String, ByVal language As CodeLanguage) As String
            Return NameFormatter.CodeFile(GetTableAccessBaseClassName(tableName), language)
        End Function

        Friend Shared Function GetTableSqlAccessClassFileName(ByVal tableName As String, ByVal language As CodeLanguage) As String
            Return NameFormatter.CodeFile(GetTableSqlAccessClassName(tableName), language)
        End Function

        Friend Shared Function GetTableSqlAccessBaseClassFileName(ByVal tableName As String, ByVal language As CodeLanguage) As String
            Return NameFormatter.CodeFile(GetTableSqlAccessBaseClassName(tableName), language)
        End Function

        Friend Shared Function GetTableAccessDefinitionClassFileName(ByVal tableName As String, ByVal language As CodeLanguage) As String
            Return NameFormatter.CodeFile(GetTableAccessDefinitionClassName(tableName), language)
        End Function

        ''' <summary>The definition file of a table (XML, read by the table loaders): T.xml.</summary>
        Friend Shared Function GetTbfFileName(ByVal tableName As String) As String
            Return GetClassName(tableName) & ".xml"
        End Function

        ''' <summary>The code-behind class of a page or control the user may edit.</summary>
        Friend Shared Function GetSafeCodeBehindClassName(ByVal pageName As String) As String
            Return GetClassName(pageName)
        End Function

        ''' <summary>The generated base class of a page's code-behind.</summary>
        Friend Shared Function GetGenCodeBehindClassName(ByVal pageName As String) As String
            Return BasePrefix & GetSafeCodeBehindClassName(pageName)
        End Function

        ''' <summary>The class of a record or table control, named after the control.</summary>
        Friend Shared Function GetControlClassName(ByVal controlName As String) As String
            Return GetClassName(controlName)
        End Function

        Friend Shared Function GetBaseControlClassName(ByVal className As String) As String
            Return BasePrefix & className
        End Function

        ''' <summary>The id of a control made from a component's name.</summary>
        Friend Shared Function GetControlIdFromComponentName(ByVal componentName As String) As String
            Return GetClassName(componentName)
        End Function

        ''' <summary>The id of the record control repeated in a table control's item template.</summary>
        Friend Shared Function GetItemTemplateRecordControlId(ByVal controlName As String) As String
            Return GetControlIdFromComponentName(controlName)
        End Function

        ''' <summary>The identifier of a column (a BaseClasses.Data.BaseColumn): its name as an identifier.</summary>
        Friend Shared Function GetColumnIdentifier(ByVal column As Object) As String
            Return GetClassName(CStr(column.Name))
        End Function

    End Class

End Namespace
