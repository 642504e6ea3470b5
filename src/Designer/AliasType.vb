' A serializable pair of strings, an alias name and the name of the table it stands for, exposed
' as two read/write properties.
Namespace Designer
  <System.Serializable(), _
   System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code")> _
  Public Class AliasType

#Region "Variables"
    ''' <summary>
    ''' Both fields start as empty strings, so the getters return "" rather than Nothing until a
    ''' caller assigns Nothing.
    ''' </summary>
    Private aliasNameField As String = ""

    Private tableNameField As String = ""
#End Region

#Region "Properties"
    Public Property AliasName() As String
      Get
        Return aliasNameField
      End Get
      Set(ByVal value As String)
        aliasNameField = value
      End Set
    End Property
    Public Property TableName() As String
      Get
        Return tableNameField
      End Get
      Set(ByVal value As String)
        tableNameField = value
      End Set
    End Property
#End Region
  End Class

End Namespace
