''' <summary>
''' Holds the state of one drag-and-drop operation in the page designer: the page, the source and
''' target panels, the dragged object and a hashtable of values. Each is kept in a Friend field with
''' a matching read-write property, so either can be used to set it. Tags is read-only through its
''' property, so m_Tags and tagLookup can be set only through their fields. FieldFilterKey and
''' DateFilterKey are shared string constants.
''' </summary>
Friend Class DragNDropState
	Friend m_Page As GalvaVik.Designer.PageDefinition
	Friend m_SourcePanel As GalvaVik.Designer.PanelControl
	Friend m_DragObject As GalvaVik.DesignerUI.IDragNDropObject
	Friend m_Values As Hashtable
	Friend m_TargetPanel As GalvaVik.Designer.PanelControl
	Friend m_Tags As Parser.Tag()
	Friend tagLookup As Hashtable
	Friend Const FieldFilterKey As String = "FieldFilter"
	Friend Const DateFilterKey As String = "DateFilter"

	Friend Property Page() As GalvaVik.Designer.PageDefinition
		Get
			Return m_Page
		End Get
		Set(ByVal value As GalvaVik.Designer.PageDefinition)
			m_Page = value
		End Set
	End Property

	Friend Property SourcePanel() As GalvaVik.Designer.PanelControl
		Get
			Return m_SourcePanel
		End Get
		Set(ByVal value As GalvaVik.Designer.PanelControl)
			m_SourcePanel = value
		End Set
	End Property

	Friend Property DragObject() As GalvaVik.DesignerUI.IDragNDropObject
		Get
			Return m_DragObject
		End Get
		Set(ByVal value As GalvaVik.DesignerUI.IDragNDropObject)
			m_DragObject = value
		End Set
	End Property

	Friend Property Values() As Hashtable
		Get
			Return m_Values
		End Get
		Set(ByVal value As Hashtable)
			m_Values = value
		End Set
	End Property

	Friend Property TargetPanel() As GalvaVik.Designer.PanelControl
		Get
			Return m_TargetPanel
		End Get
		Set(ByVal value As GalvaVik.Designer.PanelControl)
			m_TargetPanel = value
		End Set
	End Property

	Friend ReadOnly Property Tags() As Parser.Tag()
		Get
			Return m_Tags
		End Get
	End Property
End Class
