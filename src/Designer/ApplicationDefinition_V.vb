' Declares ItemComparer as an IComparer, and defines plain classes that XmlSerializer maps to and
' from a QueryDefinition XML document. QueryDefinitionType is the root and holds a description, a
' flat run of WhereClause elements, and a TableAliases list of Alias entries. Each WhereClauseType
' names a table alias, a field, an operator, an operand and a foreign key. OperandType pairs a
' value string with a type tag. Every property only reads or writes its backing field, so values
' pass through without checks or conversion.
Namespace Designer

    Partial Friend Class ItemComparer
        Implements IComparer

    End Class

End Namespace

#Region "Generated"
Namespace Designer.V.Generated

    ''' <summary>
    ''' Maps an alias name to a table name. A where clause refers to a table through this alias.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> Public Class AliasType
        Private aliasNameField As String
        Private tableNameField As String

        Public Property AliasName() As String
            Get
                Return Me.aliasNameField
            End Get
            Set(ByVal value As String)
                Me.aliasNameField = value
            End Set
        End Property

        Public Property TableName() As String
            Get
                Return Me.tableNameField
            End Get
            Set(ByVal value As String)
                Me.tableNameField = value
            End Set
        End Property
    End Class

    <System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> Public Class OperandType
        ''' <summary>
        ''' Defaults to the enum's zero value until it is set, so an operand that never gets a type
        ''' still serializes with that value.
        ''' </summary>
        Private typeField As OperandValueType
        Private valueField As String

        Public Property Type() As OperandValueType
            Get
                Return Me.typeField
            End Get
            Set(ByVal value As OperandValueType)
                Me.typeField = value
            End Set
        End Property

        ''' <summary>
        ''' The value is kept as text whatever Type says. Setting Type does not convert or check it.
        ''' </summary>
        Public Property Value() As String
            Get
                Return Me.valueField
            End Get
            Set(ByVal value As String)
                Me.valueField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Serializes as a root element named QueryDefinition in no XML namespace. IsNullable False
    ''' means a null root is not written as an xsi:nil element.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
     System.Xml.Serialization.XmlRootAttribute("QueryDefinition", Namespace:="", IsNullable:=False), _
     System.ComponentModel.DesignerCategoryAttribute("code")> Public Class QueryDefinitionType
        Private descriptionField As String
        Private whereClauseField() As WhereClauseType
        Private tableAliasesField() As AliasType

        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set(ByVal value As String)
                Me.descriptionField = value
            End Set
        End Property

        ''' <summary>
        ''' Because this is an XmlElement on an array, each clause is written as a sibling
        ''' WhereClause element straight under the root, with no wrapper element.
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
        ''' Unlike WhereClause, this array gets a TableAliases wrapper element holding one Alias
        ''' element per entry. With IsNullable False, null entries are not written with xsi:nil.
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

    <System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
     System.ComponentModel.DesignerCategoryAttribute("code")> Public Class WhereClauseType
        Private positionField As String
        Private tableAliasField As String
        Private fieldField As String
        Private operatorField As QueryOperatorType
        Private operandField As OperandType
        Private foreignKeyField As String

        ''' <summary>
        ''' The schema type is nonNegativeInteger, but the value is held as a string, so this setter
        ''' checks neither range nor format.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger")> _
        Public Property Position() As String
            Get
                Return Me.positionField
            End Get
            Set(ByVal value As String)
                Me.positionField = value
            End Set
        End Property

        Public Property TableAlias() As String
            Get
                Return Me.tableAliasField
            End Get
            Set(ByVal value As String)
                Me.tableAliasField = value
            End Set
        End Property

        Public Property Field() As String
            Get
                Return Me.fieldField
            End Get
            Set(ByVal value As String)
                Me.fieldField = value
            End Set
        End Property

        ''' <summary>
        ''' The name is bracketed because Operator is a Visual Basic keyword. The serialized element
        ''' name is still Operator.
        ''' </summary>
        Public Property [Operator]() As QueryOperatorType
            Get
                Return Me.operatorField
            End Get
            Set(ByVal value As QueryOperatorType)
                Me.operatorField = value
            End Set
        End Property

        ''' <summary>
        ''' Holds a reference to a nested object, which serializes as a child element. A null
        ''' operand leaves that element out.
        ''' </summary>
        Public Property Operand() As OperandType
            Get
                Return Me.operandField
            End Get
            Set(ByVal value As OperandType)
                Me.operandField = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as free text. Nothing here checks it against the aliases or fields.
        ''' </summary>
        Public Property ForeignKey() As String
            Get
                Return Me.foreignKeyField
            End Get
            Set(ByVal value As String)
                Me.foreignKeyField = value
            End Set
        End Property
    End Class

End Namespace
#End Region
