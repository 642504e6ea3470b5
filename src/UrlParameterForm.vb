' Dialog for a URL query parameter, with mode names for adding or editing a parameter or an
' expression. Its state lives in Friend fields, each except recordObjectCName behind a read-write
' property: container and control names, the QueryParameter, four ArrayLists, three flags and
' other designer objects. FindNode searches a markup tree depth-first for a node whose text equals
' the string exactly, trying first children before next siblings. Callers must pass fFound as
' False, or the search returns early. populateFullTree returns an empty list for a null root. Help
' opens the URLParameterProperties topic.
Partial Class UrlParameterForm
    Inherits System.Windows.Forms.Form

	Friend m_ContainerName As String
	Friend m_ControlName As String
	Friend Const AddMode As String = "Add"
	Friend Const EditMode As String = "Edit"
	Friend Const AddExpressionMode As String = "Add Expression"
	Friend Const EditExpressionMode As String = "Edit Expression"
	Friend m_UrlParameter As GalvaVik.Designer.QueryParameter
	Friend m_TreeControlArray As ArrayList
	Friend m_RunFromPageCompDef As Boolean
	Friend m_IsNextPagesDialog As Boolean
	Friend m_RunFromFindDialog As Boolean
	Friend m_TagBinder As GalvaVik.DesignerUI.TagBinderBase
	Friend m_CompDef As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition
	Friend recordObjectCName As String
	Friend m_Startup As GalvaVik.DesignerUI.DesignerStartup
	Friend m_RecordControlList As ArrayList
	Friend m_ForeignKeyList As ArrayList
	Friend m_FieldValueList As ArrayList

	Friend Property ContainerName() As String
		Get
			Return m_ContainerName
		End Get
		Set(ByVal value As String)
			m_ContainerName = value
		End Set
	End Property

	Friend Property ControlName() As String
		Get
			Return m_ControlName
		End Get
		Set(ByVal value As String)
			m_ControlName = value
		End Set
	End Property

	Friend Property UrlParameter() As GalvaVik.Designer.QueryParameter
		Get
			Return m_UrlParameter
		End Get
		Set(ByVal value As GalvaVik.Designer.QueryParameter)
			m_UrlParameter = value
		End Set
	End Property

	Friend Property TreeControlArray() As ArrayList
		Get
			Return m_TreeControlArray
		End Get
		Set(ByVal value As ArrayList)
			m_TreeControlArray = value
		End Set
	End Property

	Friend Property RunFromPageCompDef() As Boolean
		Get
			Return m_RunFromPageCompDef
		End Get
		Set(ByVal value As Boolean)
			m_RunFromPageCompDef = value
		End Set
	End Property

	Friend Property IsNextPagesDialog() As Boolean
		Get
			Return m_IsNextPagesDialog
		End Get
		Set(ByVal value As Boolean)
			m_IsNextPagesDialog = value
		End Set
	End Property

	Friend Property RunFromFindDialog() As Boolean
		Get
			Return m_RunFromFindDialog
		End Get
		Set(ByVal value As Boolean)
			m_RunFromFindDialog = value
		End Set
	End Property

	Friend Property TagBinder() As GalvaVik.DesignerUI.TagBinderBase
		Get
			Return m_TagBinder
		End Get
		Set(ByVal value As GalvaVik.DesignerUI.TagBinderBase)
			m_TagBinder = value
		End Set
	End Property

	Friend Property CompDef() As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition
		Get
			Return m_CompDef
		End Get
		Set(ByVal value As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition)
			m_CompDef = value
		End Set
	End Property

	Friend Property Startup() As GalvaVik.DesignerUI.DesignerStartup
		Get
			Return m_Startup
		End Get
		Set(ByVal value As GalvaVik.DesignerUI.DesignerStartup)
			m_Startup = value
		End Set
	End Property

	Private Function populateFullTree(ByVal rootNode As GalvaVik.DesignerUI.MarkupTreeNode) As ArrayList
		Dim returnList As New ArrayList(10)
		If Not rootNode Is Nothing Then
			recursivelyPopulateList(returnList, rootNode)
		End If
		Return returnList
	End Function

	Private Function FindNode(ByVal str As String, ByVal node As GalvaVik.DesignerUI.MarkupTreeNode, ByRef fFound As Boolean) As GalvaVik.DesignerUI.MarkupTreeNode
		If node Is Nothing Then
			Return Nothing
		End If
		If (Not node Is Nothing) Then
			If node.Text.Equals(str) Then
				fFound = True
				Return node
			End If
		End If
		Dim returnNode As GalvaVik.DesignerUI.MarkupTreeNode
		returnNode = FindNode(str, CType(node.FirstNode, GalvaVik.DesignerUI.MarkupTreeNode), fFound)
		If fFound Then
			Return returnNode
		End If
		Return FindNode(str, CType(node.NextNode, GalvaVik.DesignerUI.MarkupTreeNode), fFound)
	End Function

	Private Function ProcessConstant(ByVal s As String) As String
		Return GalvaVik.Designer.NameFormatter.ToIdentifier(s)
	End Function

	Friend Property RecordControlList() As ArrayList
		Get
			Return m_RecordControlList
		End Get
		Set(ByVal value As ArrayList)
			m_RecordControlList = value
		End Set
	End Property

	Friend Property ForeignKeyList() As ArrayList
		Get
			Return m_ForeignKeyList
		End Get
		Set(ByVal value As ArrayList)
			m_ForeignKeyList = value
		End Set
	End Property

	Friend Property FieldValueList() As ArrayList
		Get
			Return m_FieldValueList
		End Get
		Set(ByVal value As ArrayList)
			m_FieldValueList = value
		End Set
	End Property

#Region "Event handlers"
	Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
		GalvaVik.DesignerUI.HelpLauncher.ShowHelpTopic(Me, "URLParameterProperties")
	End Sub

#End Region

End Class
