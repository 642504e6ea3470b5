#Region " REMOVED FROM MAIN XSD DESIGNER SCHEMA "

Namespace Designer

    <System.Serializable(), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code"), _
     System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.42")> _
    Public Class WhereClauseType

        Public Property Position() As Integer
            Get
                Return Me.positionField
            End Get
            Set(ByVal value As Integer)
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

        Public Property [Operator]() As String
            Get
                Return Me.operatorField
            End Get
            Set(ByVal value As String)
                Me.operatorField = value
            End Set
        End Property

        Public Property Operand() As OperandType
            Get
                Return Me.operandField
            End Get
            Set(ByVal value As OperandType)
                Me.operandField = value
            End Set
        End Property

        Private positionField As Integer = 0
        Private tableAliasField As String = ""
        Private fieldField As String = ""
        Private operatorField As String = ""
        Private operandField As OperandType
    End Class

End Namespace
#End Region
