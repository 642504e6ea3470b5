' Carries a query definition as two arrays, one of where clauses and one of table aliases, whose
' XML attributes set how XmlSerializer writes each list.
Imports System.Xml.Serialization

Namespace Designer

<System.SerializableAttribute()> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class QueryDefinitionType
    
    Private whereClauseField() As WhereClauseType
    
    Private tableAliasesField() As AliasType
    
    ''' <summary>
    ''' Items are written as repeated WhereClause elements directly under the parent element, with
    ''' no wrapper element.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("WhereClause")> _
    Public Property WhereClause() As WhereClauseType()
        Get
            Return Me.whereClauseField
        End Get
        Set(ByVal value As WhereClauseType())
            Me.whereClauseField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Items go inside a TableAliases wrapper element as Alias elements. IsNullable False means a
    ''' Nothing item is left out rather than written as a nil element.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("Alias", IsNullable:=False)> _
    Public Property TableAliases() As AliasType()
        Get
            Return Me.tableAliasesField
        End Get
        Set(ByVal value As AliasType())
            Me.tableAliasesField = value
        End Set
    End Property
    
End Class
End Namespace
