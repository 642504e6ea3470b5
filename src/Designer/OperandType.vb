' Holds one operand as a pair of strings, its type and its value, exposed through read/write
' properties over two backing fields so the class can be serialized.
Namespace Designer
    ''' <summary>
    ''' Operand with its type and value.
    ''' </summary>
<System.Serializable(), System.Diagnostics.DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class OperandType

    ''' <summary>
    ''' Both fields start empty rather than Nothing, so reading an unset property returns an empty
    ''' string.
    ''' </summary>
    Private typeField As String = ""

    Private valueField As String = ""

    Public Property Type() As String
        Get
            Return Me.typeField
        End Get
        Set(ByVal value As String)
            Me.typeField = value
        End Set
    End Property

    Public Property Value() As String
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As String)
            Me.valueField = value
        End Set
    End Property

End Class
End Namespace
