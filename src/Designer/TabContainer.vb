' Holds a tab container's name, an InsideControl string and an InsideItemTemplate flag as plain
' properties over private fields. The class is serializable and carries the attributes xsd puts on
' generated classes. The fields start as empty strings and False, so they read as Nothing only
' when a caller assigns Nothing.
Namespace Designer
  <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
   System.SerializableAttribute(), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code")> _
  Public Class TabContainer

    Private nameField As String = ""

    Private insideControlField As String = ""

    Private insideItemTemplateField As Boolean = False

    Public Property Name() As String
      Get
        Return Me.nameField
      End Get
      Set(ByVal value As String)
        Me.nameField = value
      End Set
    End Property

    Public Property InsideControl() As String
      Get
        Return Me.insideControlField
      End Get
      Set(ByVal value As String)
        Me.insideControlField = value
      End Set
    End Property

    Public Property InsideItemTemplate() As Boolean
      Get
        Return Me.insideItemTemplateField
      End Get
      Set(ByVal value As Boolean)
        Me.insideItemTemplateField = value
      End Set
    End Property
  End Class
End Namespace
