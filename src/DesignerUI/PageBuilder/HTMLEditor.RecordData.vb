Imports System
Imports System.Drawing
Imports System.Collections
Imports System.Windows.Forms
Imports System.Web.UI
Imports System.DirectoryServices
Imports System.Data.OleDb
Imports System.Management
Imports MSHTML
Imports GalvaVik.DesignerUI.PageBuilder.DesignBehavior
Imports GalvaVik.Designer.ComponentDefinitions
Imports CommentExtractor
Imports GalvaVik.IMLParser
Imports BaseClasses.Utils

Namespace DesignerUI.PageBuilder

	Partial Public Class HTMLEditor
		Inherits HTMLUpdator

#Region "Member variables"

#End Region

		''' <summary>Gets the data source of the record.</summary>
		''' <param name="recordName">Name of the record.</param>
		''' <param name="dataSource">(return value)The data source of the record.</param>
		''' <param name="dataSourceArg">(return value)The data source arg of the record.</param>
		Private Sub GetDataSource(ByVal recordName As String, ByRef dataSource As String, ByRef dataSourceArg As String)
			' Both outputs are cleared first, so a missing compositor or a missing attribute
			' leaves "" rather than the caller's old value.
			dataSource = ""
			dataSourceArg = ""
			If Not ComponentBinding.IsCompositorExisting(recordName) Then
				Exit Sub
			End If

			Dim cag As ComponentAttributeGroup = PagePropertiesPageUtils.GetCompositor(ComponentBinding, recordName)
			If cag.IsPassthroughAttributePresent("InternalUse:DataSource") Then
				dataSource = cag.GetPassthroughAttribute("InternalUse:DataSource", True)
			End If
			If cag.IsPassthroughAttributePresent("InternalUse:DataSourceArg") Then
				dataSourceArg = cag.GetPassthroughAttribute("InternalUse:DataSourceArg", True)
			End If
		End Sub

		''' <summary>Gets the sort order of the record.</summary>
		''' <param name="recordName">Name of the record.</param>
		''' <param name="defaultSortOrder">(return value)Default sort order.</param>
		''' <param name="secondarySortOrder">(return value)Seconary sort order.</param>
		Private Sub GetSortOrder(ByVal recordName As String, ByRef defaultSortOrder As String, ByRef secondarySortOrder As String)
			defaultSortOrder = ""
			secondarySortOrder = ""
			If Not ComponentBinding.IsCompositorExisting(recordName) Then
				Exit Sub
			End If

			Dim cag As ComponentAttributeGroup = PagePropertiesPageUtils.GetCompositor(ComponentBinding, recordName)
			If cag.IsPassthroughAttributePresent("DataReaderSortBy") Then
				defaultSortOrder = cag.GetPassthroughAttribute("DataReaderSortBy", True)
			End If
			If cag.IsPassthroughAttributePresent("DataReaderAlwaysSortBy") Then
				secondarySortOrder = cag.GetPassthroughAttribute("DataReaderAlwaysSortBy", True)
			End If
		End Sub

		''' <summary>Gets the name of the table.</summary>
		''' <param name="tagName">Name of the record.</param>
		''' <param name="tableName">(return value)Table name.</param>
		Private Sub GetTableName(ByVal tagName As String, ByRef tableName As String)
			tableName = ""
			If Not ComponentBinding.IsCompositorExisting(tagName) Then
				Exit Sub
			End If

			Dim cag As ComponentAttributeGroup = PagePropertiesPageUtils.GetCompositor(ComponentBinding, tagName)
			' The table is taken from the first match in this order: the "Table" attribute, the
			' "Table" passthrough, "InternalUse:Table", and then the default text.
			If cag.IsAttributePresent("Table") Then
				tableName = cag.GetAttribute("Table")
			ElseIf cag.IsPassthroughAttributePresent("Table") Then
				tableName = cag.GetPassthroughAttribute("Table", True)
			ElseIf cag.IsPassthroughAttributePresent("InternalUse:Table") Then
				tableName = cag.GetPassthroughAttribute("InternalUse:Table", True)
			ElseIf cag.IsPassthroughAttributePresent("Text") Then
				Dim val As String = cag.GetPassthroughAttribute("Text", True)
				' A default text such as "%ISD_DEFAULT%Orders%OrderID%" splits on "%" into "",
				' "ISD_DEFAULT", "Orders", "OrderID", "". Index 2 is the table and index 3 is the
				' field. With fewer than four parts, the name stays "".
				If val.StartsWith("%ISD_DEFAULT%") Then
					Dim arr As String() = val.Split(New Char() {"%"c})
					If arr.Length >= 4 Then
						tableName = arr(2)
					End If
				End If
			End If
		End Sub

		''' <summary>Gets the name of the field.</summary>
		''' <param name="tagName">Name of the record.</param>
		''' <param name="fieldName">(return value)Field name.</param>
		Private Sub GetFieldName(ByVal tagName As String, ByRef fieldName As String)
			fieldName = ""
			If Not ComponentBinding.IsCompositorExisting(tagName) Then
				Exit Sub
			End If

			Dim cag As ComponentAttributeGroup = PagePropertiesPageUtils.GetCompositor(ComponentBinding, tagName)
			' The field follows the same order of sources as the table in GetTableName.
			If cag.IsAttributePresent("Field") Then
				fieldName = cag.GetAttribute("Field")
			ElseIf cag.IsPassthroughAttributePresent("Field") Then
				fieldName = cag.GetPassthroughAttribute("Field", True)
			ElseIf cag.IsPassthroughAttributePresent("InternalUse:Field") Then
				fieldName = cag.GetPassthroughAttribute("InternalUse:Field", True)
			ElseIf cag.IsPassthroughAttributePresent("Text") Then
				Dim val As String = cag.GetPassthroughAttribute("Text", True)
				' This uses the same "%ISD_DEFAULT%" layout as GetTableName, with the field at
				' index 3.
				If val.StartsWith("%ISD_DEFAULT%") Then
					Dim arr As String() = val.Split(New Char() {"%"c})
					If arr.Length >= 4 Then
						fieldName = arr(3)
					End If
				End If
			End If
		End Sub

		''' <summary>Update the panel start id/tagid from the given member item.</summary>
		Private Sub UpdatePanelStartID(ByRef panelStartID As String, ByVal item As BaseItem, ByVal definitePanelStartTagID As String)
			'  this is the rule for updating the start id for the given item:
			'  given (item, definitePanelStartTagID)
			'  if definitePanelStartTagID		,item,		updated start ID
			'  non-blank						non-panel	definitePanelStartTagID
			'  non-blank						panel		definitePanelStartTagID
			'  blank							non-panel	either panel start or % after if there is one, else item.id
			'  blank							panel		panel start or item.id
			'
			' and, as a last check for sanity,
			' 	if updatedstartid doesn't exist any more (might have already been deleted)
			'   or if updatedstartid is beyond itemid on the html page (possibly as a result of undo delete)
			'	then use itemid as the start id

			panelStartID = _HTML.ID.Replace("0", "9") 'default value (which no one should actually use) but is less than any real stuff

			Dim tagid As String = item.ID

			If Not (definitePanelStartTagID = "") Then
				tagid = definitePanelStartTagID

				definitePanelStartTagID = ""

				' When a definite start ID is given, the panel and table checks below run on the
				' item stored under that ID. The ID must be a key in _lookupTable, or item becomes
				' Nothing and item.IsAPanel throws.
				item = CType(_lookupTable.Item(tagid), BaseItem)
			End If

			Dim itemIndex As Integer
			Dim lookupList As ArrayList = Me.LookupList()
			itemIndex = FindItemIndexInLookupList(lookupList, tagid)

			If Not item.IsAPanel Then
				Dim nearestTable As BaseItem = item.FindNearestTable()

				If Not (IsNothing(nearestTable)) Then
					Dim tableIndex As Integer = FindItemIndexInLookupList(lookupList, nearestTable.ID)

					' A non-panel item starts at its nearest enclosing table only when that table
					' comes before it in the lookup list. Otherwise the item's own ID stands.
					If itemIndex > tableIndex Then
						tagid = nearestTable.ID
					End If
				End If
			End If

			Dim panelStartIndex As Integer
			panelStartIndex = FindItemIndexInLookupList(lookupList, panelStartID)

			' A start ID that is not in the lookup list (index below zero) or that comes after the
			' item on the page falls back to tagid, so the start never lies past the item.
			If (panelStartIndex < 0) OrElse panelStartIndex > itemIndex Then
				panelStartID = tagid
			End If
		End Sub

		''' <summary>Gets the master dictionary of the page.</summary>
		Public Function GetMasterDictionary() As Hashtable
			Dim info As PageInfo = GetPageInfo()
			' This returns Nothing when the page has no page info, so callers must check before
			' using the result.
			If IsNothing(info) Then
				Return Nothing
			End If
			Return info.MasterDictionary
		End Function

	End Class

End Namespace
