' Pairs a left and a right QueryContentType with a foreign key name, all exposed as properties
' over private fields in a Serializable class.
Imports System.Xml.Serialization

Namespace Designer

<System.SerializableAttribute()> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class QueryType
    
    ''' <summary>
    ''' The two content fields have no initializer, so LeftQueryContent and RightQueryContent return
    ''' Nothing until assigned, and callers must check them before reading Type, Prefix or Suffix.
    ''' </summary>
    Private leftQueryContentField As QueryContentType
    
    Private rightQueryContentField As QueryContentType
    
    ''' <summary>
    ''' ForeignKeyName starts as an empty string, not Nothing.
    ''' </summary>
    Private foreignKeyNameField As String = ""
    
    Public Property LeftQueryContent() As QueryContentType
        Get
            Return Me.leftQueryContentField
        End Get
        Set(ByVal value As QueryContentType)
            Me.leftQueryContentField = value
        End Set
    End Property
    
    Public Property RightQueryContent() As QueryContentType
        Get
            Return Me.rightQueryContentField
        End Get
        Set(ByVal value As QueryContentType)
            Me.rightQueryContentField = value
        End Set
    End Property
    
    Public Property ForeignKeyName() As String
        Get
            Return Me.foreignKeyNameField
        End Get
        Set(ByVal value As String)
            Me.foreignKeyNameField = value
        End Set
    End Property
    
End Class
End Namespace
