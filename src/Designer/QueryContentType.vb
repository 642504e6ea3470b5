' Describes one side of a query's content as a type value plus prefix and suffix strings. These
' are exposed as properties over private fields in a Serializable class, and QueryType holds one
' instance for each of its left and right sides.
Imports System.Xml.Serialization

Namespace Designer


<System.SerializableAttribute()> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class QueryContentType
    
    ''' <summary>
    ''' A new instance reports QueryContentTypeType.Unknown, with an empty prefix and suffix, until
    ''' the properties are set.
    ''' </summary>
    Private typeField As QueryContentTypeType = QueryContentTypeType.Unknown
    
    Private prefixField As String = ""
    
    Private suffixField As String = ""
    
    Public Property Type() As QueryContentTypeType
        Get
            Return Me.typeField
        End Get
        Set(ByVal value As QueryContentTypeType)
            Me.typeField = value
        End Set
    End Property
    
    Public Property Prefix() As String
        Get
            Return Me.prefixField
        End Get
        Set(ByVal value As String)
            Me.prefixField = value
        End Set
    End Property
    
    Public Property Suffix() As String
        Get
            Return Me.suffixField
        End Get
        Set(ByVal value As String)
            Me.suffixField = value
        End Set
    End Property
    
End Class
End Namespace
