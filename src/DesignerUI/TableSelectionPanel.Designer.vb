Imports GalvaVik.CSharpUtilities.CustomControls

Namespace DesignerUI
	Partial Class TableSelectionPanel
		Inherits System.Windows.Forms.UserControl

		'UserControl overrides dispose to clean up the component list.
		Protected Overrides Sub Dispose(ByVal disposing As Boolean)
			If disposing Then
				If Not (_components Is Nothing) Then
					_components.Dispose()
				End If
			End If
			MyBase.Dispose(disposing)
		End Sub

		' Required by the Windows Form Designer
		Private _components As System.ComponentModel.IContainer

		Friend WithEvents ServerTree As TreeView
		Friend WithEvents SelectedTablesTree As MultiSelectTreeView
		Friend WithEvents AvailableTablesTree As MultiSelectTreeView
		Friend WithEvents ShowSystemDatabasesBox As CheckBox
		Friend WithEvents SelectedTablesLabel As Label
		Friend WithEvents RemoveButton As System.Windows.Forms.Button
		Friend WithEvents AddButton As System.Windows.Forms.Button
		Friend WithEvents AvailableTablesLabel As Label
		Friend WithEvents DatabasesLabel As Label

	End Class
End Namespace
