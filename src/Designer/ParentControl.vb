' Holds a parent control's name and the name of its id field as two string properties over private
' fields, in a class marked Serializable.
Imports System.Xml.Serialization

Namespace Designer

<System.SerializableAttribute()> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class ParentControl
    
    ''' <summary>
    ''' Neither field has an initializer, so both properties return Nothing until they are set,
    ''' unlike the empty-string defaults in PanelHeader.
    ''' </summary>
    Private parentControlNameField As String
    
    Private parentIdFieldField As String
    
    Public Property ParentControlName() As String
        Get
            Return Me.parentControlNameField
        End Get
        Set(ByVal value As String)
            Me.parentControlNameField = value
        End Set
    End Property
    
    Public Property ParentIdField() As String
        Get
            Return Me.parentIdFieldField
        End Get
        Set(ByVal value As String)
            Me.parentIdFieldField = value
        End Set
    End Property
    
End Class
End Namespace
