' Holds three designer-side helpers: a record that ties a schema column to its import flag, query
' panel, attribute group and hosting panel control; a process-wide registry of change handlers
' keyed by string; and a tab page that holds a field tree view bound to a page designer panel.
' Handlers live in one shared sorted list, so every caller sees the same entries, and a key can be
' registered only once until it is removed. The tab page gets its model through SetModel, which
' refreshes the page after storing it.
Namespace DesignerUI

	Friend Class ComponentInfo
		Friend Name2 As String
		Friend ComponentRef As GalvaVik.Designer.Schema.ColumnInfo
		Friend Imported As Boolean
		Friend Context As GalvaVik.DesignerUI.Editing.QueryPanel
		Friend AttributeGroup As GalvaVik.Designer.ComponentDefinitions.ComponentAttributeGroup
		Friend PanelHost As GalvaVik.Designer.PanelControl

		Friend Property Name() As String
			Get
				Return Name2
			End Get
			Set(ByVal value As String)
				Name2 = value
			End Set
		End Property

		Friend ReadOnly Property Reference() As GalvaVik.Designer.Schema.ColumnInfo
			Get
				Return ComponentRef
			End Get
		End Property

		''' <summary>
		''' Sets the column and the import flag in one call; Reference and IsImport are read-only,
		''' so apart from writing the fields directly this is how they change.
		''' </summary>
		Friend Sub Configure(ByVal columnRef As GalvaVik.Designer.Schema.ColumnInfo, ByVal isImported As Boolean)
			Me.ComponentRef = columnRef
			Me.Imported = isImported
		End Sub

		Friend ReadOnly Property IsImport() As Boolean
			Get
				Return Imported
			End Get
		End Property

		Friend Property ComboBox() As GalvaVik.DesignerUI.Editing.QueryPanel
			Get
				Return Context
			End Get
			Set(ByVal value As GalvaVik.DesignerUI.Editing.QueryPanel)
				Context = value
			End Set
		End Property

		Friend Property RegisteredAttributes() As GalvaVik.Designer.ComponentDefinitions.ComponentAttributeGroup
			Get
				Return AttributeGroup
			End Get
			Set(ByVal value As GalvaVik.Designer.ComponentDefinitions.ComponentAttributeGroup)
				AttributeGroup = value
			End Set
		End Property

		Friend Property Control() As GalvaVik.Designer.PanelControl
			Get
				Return PanelHost
			End Get
			Set(ByVal value As GalvaVik.Designer.PanelControl)
				PanelHost = value
			End Set
		End Property
	End Class

	Friend Class HandlerRegistry
		Friend Shared Initialized As Boolean = False
		Friend Shared Registry As New SortedList

		Friend Shared ReadOnly Property IsBound() As Boolean
			Get
				Return Initialized
			End Get
		End Property

		''' <summary>
		''' A key already present makes this throw, so a second Register with the same key fails
		''' instead of replacing the first handler.
		''' </summary>
		Friend Shared Sub Register(ByVal key As String, ByRef handler As RegistrationHandler)
			If Registry.ContainsKey(key) Then
				Throw New Exception("Something wrong on EntityChangeEventHandler!")
			End If
			Registry.Add(key, handler)
		End Sub

		''' <summary>
		''' Does nothing when the key is Nothing or not registered, so calling it twice for the same
		''' key is harmless.
		''' </summary>
		Friend Shared Sub Unregister(ByRef key As String)
			If (Not IsNothing(key)) AndAlso Registry.ContainsKey(key) Then
				Registry.Remove(key)
			End If
		End Sub

		Friend Event ControlEvent As EntityChangeHandler

		Public Delegate Sub RegistrationHandler(ByVal sender As Object, ByVal e As EntityChangeEventArgs, ByRef done As Threading.AutoResetEvent)
		Friend Delegate Sub EntityChangeHandler(ByVal sender As Object, ByVal e As EntityChangeEventArgs)
	End Class

	Friend Partial Class FieldsTabPage
		Inherits TabPage

		Friend WithEvents TreeFieldsControl As TreeView

		Friend CurrentModel As PageDesignerPanel

		Friend Sub New()
			MyBase.New()
			Me.NewResized()
		End Sub

		Friend ReadOnly Property Model() As PageDesignerPanel
			Get
				Return CurrentModel
			End Get
		End Property

		Friend Sub SetModel(ByVal model As PageDesignerPanel)
			' The model is stored first, so Model already returns the new panel when
			' UpdateTabPageCallBack runs.
			Me.CurrentModel = model
			UpdateTabPageCallBack()
		End Sub

		Private Sub HandleNodeDrag(ByVal trNode As TreeNode)
		End Sub

		Private Sub HandleResize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
			' Turning AutoScroll off and back on after each resize makes the page recompute its
			' scroll area for the new size.
			Me.AutoScroll = False
			Me.AutoScroll = True
		End Sub
	End Class

End Namespace
